''' <summary>
''' Keeps the cradles sorted by ascending SolenoidCount and looks them, or their attached devices,
''' up by port, serial number, model or ID. Add is the only shown method that inserts, and it keeps
''' the order. The lookups scan in list order and return the first match. Any exception inside a
''' lookup or removal is swallowed, so the caller gets Nothing or a partial result rather than an
''' error.
''' </summary>
Public Class Cradles
    Inherits CollectionBase
    Public Overloads Sub Add(ByVal Cradle As BaseCradle)
        ' The scan finds the first cradle with a larger SolenoidCount, so equal counts go after
        ' existing ones. For counts [2,4,4,8], adding 4 stops at index 3, before the 8. If no
        ' cradle is larger, or the list is empty, the For loop leaves intCounter at List.Count and
        ' the cradle is appended.
        Dim intCounter As Integer = 0
        For intCounter = 0 To List.Count - 1
            If DirectCast(List.Item(intCounter), BaseCradle).SolenoidCount > Cradle.SolenoidCount Then Exit For
        Next
        List.Insert(intCounter, Cradle)
        ' Confirm is set only after the cradle is in the list.
        Cradle.Confirm = True
    End Sub
    Public Sub Remove(ByVal idx As Integer)
        ' An index outside 0 to Count-1 is ignored without an error.
        If idx > Me.Count - 1 Or idx < 0 Then Exit Sub
        List.RemoveAt(idx)
    End Sub
    Default Public ReadOnly Property Item(ByVal idx As Integer) As BaseCradle
        Get
            ' There is no bounds check here, so a bad index throws, unlike Remove.
            Return DirectCast(List.Item(idx), BaseCradle)
        End Get
    End Property
    Public ReadOnly Property CradleByPort(ByVal port As String) As BaseCradle
        Get
            Try
                Dim Cradle As BaseCradle
                For Each Cradle In List
                    If Cradle.CommPort = port Then
                        Return Cradle
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property CradleBySerialNo(ByVal serialNo As String) As BaseCradle
        Get
            Try
                Dim Cradle As BaseCradle
                For Each Cradle In List
                    ' Matches on the value returned by SerialNumber.Read.
                    If Cradle.SerialNumber.Read = serialNo Then
                        Return Cradle
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property DeviceBySerialNo(ByVal serialNo As String, ByVal Model As String) As BaseDevice
        Get
            Try
                Dim Cradle As BaseCradle
                For Each Cradle In List
                    If Not Cradle.Device Is Nothing Then
                        ' Both serial number and model must match, and cradles with no device are
                        ' skipped.
                        If Cradle.Device.SerialNo = serialNo And Cradle.Device.Model = Model Then
                            Return Cradle.Device
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property cradleByDeviceSerialNo(ByVal serialNo As String) As BaseCradle
        Get
            Try
                Dim Cradle As BaseCradle
                For Each Cradle In List
                    If Not Cradle.Device Is Nothing Then
                        If Cradle.Device.SerialNo = serialNo Then
                            Return Cradle
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property DeviceByPort(ByVal port As String) As BaseDevice
        Get
            Try
                Dim Cradle As BaseCradle
                For Each Cradle In List
                    If Not Cradle.Device Is Nothing Then
                        If Cradle.Device.PortName = port Then
                            Return Cradle.Device
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property DeviceByID(ByVal id As String) As BaseDevice
        Get
            Try
                Dim Cradle As BaseCradle
                For Each Cradle In List
                    If Not Cradle.Device Is Nothing Then
                        If Cradle.Device.ID = id Then
                            Return Cradle.Device
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' This scans every cradle, so all devices with this ID are detached, not just the first. The
    ''' cradles themselves stay in the list.
    ''' </summary>
    Public Sub RemoveDeviceByID(ByVal id As Integer)
        Try
            Dim Cradle As BaseCradle
            For Each Cradle In List
                If Not Cradle.Device Is Nothing Then
                    If Cradle.Device.ID = id Then
                        Cradle.Device = Nothing
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return
    End Sub
    Public Sub RemoveByPort(ByVal port As String)
        Dim Cradle As BaseCradle
        Dim i As Integer
        Try
            ' The loop runs backwards so RemoveAt does not shift indices still to be visited. This
            ' lets every cradle on the port be removed in one pass.
            For i = List.Count - 1 To 0 Step -1
                Cradle = List(i)
                If Cradle.CommPort = port Then
                    ' The serial port is closed, and both links between cradle and device are
                    ' cleared, only when a device is attached.
                    If Not Cradle.Device Is Nothing Then
                        Cradle.SerialClose()
                        Cradle.Device.Cradle = Nothing
                        Cradle.Device = Nothing
                    End If
                    Cradle.Dispose(True)
                    ' If an exception occurs partway, earlier removals stay and the rest of the
                    ' list is not checked.
                    List.RemoveAt(i)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
