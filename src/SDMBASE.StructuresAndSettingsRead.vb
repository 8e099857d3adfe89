Partial Public Class SDMBASE
    Inherits BaseCradle

    ''' <summary>
    ''' Groups a sensor-order string with per-gas records. In New, m_cz.Gas is redimensioned to
    ''' upper bound 11, giving twelve entries at indices 0 to 11, while the cylinder loops in
    ''' ReadCradle2 count 1 to 12, so any code mapping a cylinder number onto this array must
    ''' subtract one.
    ''' </summary>
    Structure CZdata
        Dim SensorOrder As String
        ''' <summary>
        ''' Declared without bounds, so the array is Nothing in a fresh structure until it is
        ''' ReDim'd; indexing it before then throws NullReferenceException.
        ''' </summary>
        Dim Gas() As StructureCZgas
    End Structure

    Public Structure StructureCZgas
        Dim Gasname As String
        ''' <summary>
        ''' Kept as text here, whereas strCylinderGas holds concentration as a Single, so moving a
        ''' value between the two structures needs a parse or a format step.
        ''' </summary>
        Dim concentration As String
        ''' <summary>
        ''' UnitCase in this class turns a station unit padded to four characters into one spelling,
        ''' e.g. "PPM " trims to "PPM", matches "ppm" ignoring case and returns "ppm"; text matching
        ''' none of the five known units comes back trimmed but with its case unchanged.
        ''' </summary>
        Dim unit As String
        Dim point As Integer
        ''' <summary>
        ''' Whole-number position and cylinder number, unlike the text fields above, so they default
        ''' to 0 rather than Nothing.
        ''' </summary>
        Dim cylinderNo As Integer
    End Structure

    ''' <summary>
    ''' Numeric form of one cylinder gas: concentration is a Single and allowance an Integer, so
    ''' both default to 0 while the two strings default to Nothing.
    ''' </summary>
    Public Structure strCylinderGas
        Dim GasName As String
        Dim concentration As Single
        Dim unit As String
        Dim allowance As Integer
    End Structure

    Structure StructureCylinder
        Dim CylinderName As String
        Dim PNo As String
        Dim SNo As String
        ''' <summary>
        ''' Held as a Date value rather than as text; an unset structure carries Date's default, not
        ''' an empty string.
        ''' </summary>
        Dim YYYMMDD As Date
        ''' <summary>
        ''' Two independent flags; a new StructureCylinder has both False.
        ''' </summary>
        Dim valid As Boolean
        Dim RealGas As Boolean
        ''' <summary>
        ''' These six settings are Bytes, so each holds only 0 to 255; converting a larger number
        ''' with CByte throws OverflowException instead of wrapping.
        ''' </summary>
        Dim AirFlush As Byte
        Dim AirPurge As Byte
        Dim BumpGasSuction As Byte
        Dim CalGasSuction As Byte
        Dim GasRetentionSuction As Byte
        Dim GasResidenceTime As Byte
        ''' <summary>
        ''' SH is a Boolean switch, while its two limits are strings, so range comparisons need the
        ''' limits parsed first.
        ''' </summary>
        Dim SH As Boolean
        Dim SHupperlimit As String
        Dim SHunderlimit As String
    End Structure

    ''' <summary>
    ''' Links a cylinder number to a solenoid number and a pattern string; both numbers default to 0
    ''' and the pattern to Nothing.
    ''' </summary>
    Structure StructureOrder
        Dim CylinderNo As Integer
        Dim GASsolenoid As Integer
        Dim solenoidPtn As String
    End Structure

    ''' <summary>
    ''' Three notice settings share the nested StructureRead shape, each an on/off switch plus a
    ''' count of remaining days.
    ''' </summary>
    Public Structure IWnotice
        Dim Bump As StructureRead
        Dim Calibration As StructureRead
        Dim Cylinder As StructureRead

        Structure StructureRead
            Dim OnOff As Boolean
            Dim RemainingDays As Integer
        End Structure
    End Structure

    ''' <summary>
    ''' Each value is an index: the Cylinder default property passes it straight to solenoidSts, so
    ''' 0 to 3 and 7 select buttons and 4 to 6 select the three inlet valves. Renumbering a member
    ''' changes which flag every caller reads.
    ''' </summary>
    Friend Enum solenoid_sts
        btnPower = 0
        btnCopy = 1
        btnEdit = 2
        btnCal = 3
        Solenoid1 = 4
        Solenoid2 = 5
        Solenoid3 = 6
        btnBump = 7
    End Enum

    ''' <summary>
    ''' The eight fields follow the same order as solenoid_sts, from btnPower at 0 to btnBump at 7,
    ''' so the enum and this structure must be changed together.
    ''' </summary>
    Private Structure st_solenoidSTS
        Dim btnPower As Boolean
        Dim btnCopy As Boolean
        Dim btnEdit As Boolean
        Dim btnCal As Boolean
        Dim Solenoid1 As Boolean
        Dim Solenoid2 As Boolean
        Dim Solenoid3 As Boolean
        Dim btnBump As Boolean
    End Structure

#Region " Read cradle information "
    ''' <summary>
    ''' Runs every settings and status read in a fixed order and stores nothing itself. Each step's
    ''' code goes into ret: 0 goes on, -9 raises an error that the Catch below logs, which skips
    ''' every later read, and any other non-zero code builds the failure message and carries on. For
    ''' example, a timeout of -1 from PumpVoltageRead still lets ADValueRead run, but -9 there means
    ''' DateTimeRead and everything after it never run. Nothing is rethrown, so the caller cannot
    ''' tell a complete pass from a cut-short one.
    ''' </summary>
    Friend Sub ReadCradle2()
        ' Starts at 0, so a check that runs before any read has assigned ret sees success.
        Dim ret As Integer = 0
        ' Each failure overwrites this text; it only leaves the Sub inside the raised error, where
        ' the Catch records it.
        Dim errMessage As String = ""

        Try
            Dim ncylinder As Integer
            Dim j As Integer

            ' The first call, so a -9 here skips the entire sequence.
            ret = FlowValueThresholdRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    ' vbObjectError + 513 is the first number past the range Visual Basic reserves
                    ' for its own errors; Err.Raise throws at once, control jumps to the Catch,
                    ' and the message becomes the exception's Message.
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = PumpVoltageRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = ADValueRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If
            ret = DateTimeRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = FlowZeroRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = FlowBaseRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = TroubleStatusRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = SolenoidTypeRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = SolenoidStatusRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            AlarmCheckThresholdRead()

            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = AutoTypeRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If


            ret = AutoTimeRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If
            ret = AutoWeeklyRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = BumpSettingRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If
            ret = DownloadCycleRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = AutoDownloadRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = AdsorbedGasRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If
            ret = AutoPowerOffTimeRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = PassPowerOffTimeRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = ManualDownloadRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = PasswordSetRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If
            ret = CalSettingRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If


            ' The four network reads run one after another, so a -9 from IPaddressRead also skips
            ' the subnet, gateway and DHCP reads.
            ret = IPaddressRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = SubnetmuskRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = DefaultGatewayRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = DHCPRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ' MailFromToRead is called twice, first with False and then with True, and each result
            ' is checked on its own, so a -9 from the False call means the True call is never
            ' made.
            ret = MailFromToRead(False)
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = MailFromToRead(True)
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = MailSettingRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = NetTimeSettingRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ' Reads cylinders 1 to 12 in turn; a -9 from cylinder n skips cylinders n+1 to 12 and
            ' every read after the loop.
            For ncylinder = 1 To 12
                ret = CylinderRead(ncylinder)
                If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                    errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                    If ret = -9 Then
                        Err.Raise(vbObjectError + 513, , errMessage)
                    End If
                End If
            Next

            ' Cylinder is the outer loop and j the inner, giving 72 calls in the order (1,1) to
            ' (1,6), then (2,1), and so on. A -9 at (3,4) stops at that point, so (3,5) onward,
            ' all later cylinders and the reads below never run.
            For ncylinder = 1 To 12
                For j = 1 To 6
                    ret = CylinderGasRead(ncylinder, j)
                    If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                        errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                        If ret = -9 Then
                            Err.Raise(vbObjectError + 513, , errMessage)
                        End If
                    End If
                Next
            Next

            ' Reached only if no earlier step returned -9, which holds for every read from here to
            ' the end as well.
            ret = LanguageRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = EnableChineseRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = TemperHumidRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = PhotoSensorCountRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ret = contrastRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ' Only four inlets are read here, against twelve cylinders above, and the loop reuses
            ' ncylinder as the inlet number.
            For ncylinder = 1 To 4
                ret = InletRead(ncylinder)
                If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                    errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                    If ret = -9 Then
                        Err.Raise(vbObjectError + 513, , errMessage)
                    End If
                End If
            Next

            ret = noticeDaysRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ' Runs only after all cylinder and gas reads finished without -9.
            ret = CylinderOrderRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

            ' The last read; when it returns, the Sub ends without reporting a result, whatever
            ' codes came before.
            ret = DateFormatRead()
            If ret <> 0 Then '「CPU number: Cradle xxxx Data transfer failure」
                errMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Address, "", "")
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , errMessage)
                End If
            End If

        Catch ex As Exception
            ' Records the message and stack trace and swallows the exception, so both the raised
            ' transfer failures and any unexpected exception from a read end here and ReadCradle2
            ' returns normally.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.NewLine + ex.StackTrace)
        End Try

    End Sub
#End Region

End Class
