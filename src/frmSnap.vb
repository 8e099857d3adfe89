Imports DockingE2.General

''' <summary>
''' The snapshot view (frmLog, double-click on a snapshot or leak record). frmLog sets the Log*
''' properties before Show; on Load the SNAPSHOT row (LogType 0) or LEAK row (LogType 1) whose
''' RELNO is LogID is read and each enabled sensor is shown as a box with its name, reading and
''' status, coloured by the status as in the history list (EventColor). A leak record has one
''' sensor and its mode (PEAK or BASE).
''' </summary>
Public Class frmSnap

    Private m_LogType As Integer
    Private m_LogID As Integer
    Private m_LogSerialNo As String
    Private m_LogSamID As String
    Private m_LogModel As String
    Private m_LogSamDate As Date

    Public Property LogType() As Integer
        Get
            Return m_LogType
        End Get
        Set(ByVal value As Integer)
            m_LogType = value
        End Set
    End Property

    Public Property LogID() As Integer
        Get
            Return m_LogID
        End Get
        Set(ByVal value As Integer)
            m_LogID = value
        End Set
    End Property

    Public Property LogSerialNo() As String
        Get
            Return m_LogSerialNo
        End Get
        Set(ByVal value As String)
            m_LogSerialNo = value
        End Set
    End Property

    Public Property LogSamID() As String
        Get
            Return m_LogSamID
        End Get
        Set(ByVal value As String)
            m_LogSamID = value
        End Set
    End Property

    Public Property LogModel() As String
        Get
            Return m_LogModel
        End Get
        Set(ByVal value As String)
            m_LogModel = value
        End Set
    End Property

    Public Property LogSamDate() As Date
        Get
            Return m_LogSamDate
        End Get
        Set(ByVal value As Date)
            m_LogSamDate = value
        End Set
    End Property

    Private Sub frmSnap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
        txtSerialNo.Text = LogSerialNo
        txtModel.Text = LogModel
        txtDateTime.Text = CStr(LogSamDate)
        lblMode.Text = ""

        Dim gasCount As Integer
        Dim sql As String = "SELECT USERID, STATIONID, DATES"
        If LogType = 1 Then
            gasCount = 1
            sql &= ", MODE"
        Else
            gasCount = MAX_SENSOR_CNT
            sql &= ", 0 AS MODE"
        End If
        For i As Integer = 1 To gasCount
            sql &= ", GAS" & i & "NAME, GAS" & i & "UNIT, GAS" & i & "POINT, GAS" & i & "ENABLE, GAS" & i & "VAL, GAS" & i & "STS"
        Next
        sql &= IIf(LogType = 1, " FROM LEAK", " FROM SNAPSHOT") & " WHERE RELNO = ?"

        Dim con As OleDbCon = Nothing
        Try
            con = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            Dim reader As System.Data.OleDb.OleDbDataReader = con.SelectSql(sql, LogID)
            If reader.Read() Then
                txtUserID.Text = Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(0)))
                txtStationID.Text = Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(1)))
                If Not reader.IsDBNull(2) Then txtDateTime.Text = CStr(reader.GetValue(2))
                If LogType = 1 Then lblMode.Text = Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(3)))

                For i As Integer = 1 To gasCount
                    Dim col As Integer = 4 + (i - 1) * 6
                    ' The leak record's one sensor is shown whether or not it is flagged enabled.
                    If LogType = 1 OrElse (Not reader.IsDBNull(col + 3) AndAlso CBool(reader.GetValue(col + 3))) Then
                        AddSensor(Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(col))), _
                                  Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(col + 1))), _
                                  CInt(g_ClsStringHandler.DBNull2Zero(reader.GetValue(col + 2))), _
                                  CSng(g_ClsStringHandler.DBNull2Zero(reader.GetValue(col + 4))), _
                                  CInt(g_ClsStringHandler.DBNull2Zero(reader.GetValue(col + 5))))
                    End If
                Next
            End If
            reader.Close()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            MessageBox.Show(g_ClsAppMessage.GetMessage("Message000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If con IsNot Nothing Then con.Disconnect()
        End Try
    End Sub

    ' One sensor box: name, reading with unit (marker values as their text) and the status, on the
    ' status colour.
    Private Sub AddSensor(ByVal name As String, ByVal unit As String, ByVal point As Integer, ByVal value As Single, ByVal status As Integer)
        Dim sts As Integer = g_ClsOther.SnapDataSts(status)
        Dim reading As String = g_ClsOther.GasValueAtFormat(value, point, -101, -101, -101, -101, "", False)
        If IsNumericComma(reading) Then reading &= " " & unit

        Dim lbl As New Label
        lbl.AutoSize = False
        lbl.Size = New Size(180, 80)
        lbl.BorderStyle = BorderStyle.FixedSingle
        lbl.TextAlign = ContentAlignment.MiddleCenter
        lbl.BackColor = g_ClsOther.EventColor(sts)
        lbl.Text = name & vbCrLf & reading
        If sts <> 0 Then lbl.Text &= vbCrLf & g_ClsOther.GasValueAtFormat(sts, 0, -101, -101, -101, -101, "", False)
        pnlSensor.Controls.Add(lbl)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
