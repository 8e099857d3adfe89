' Stand-in for System.Management (WMI): only the classes and members DockingE2 calls
' (frmMain.BumpResultAndComCheck.vb GetCommPort, SDMBASE.CradleCheckAndNumbers.vb and GhostSDM.vb ConfirmCommPort).
' "SELECT * FROM Win32_USBControllerDevice" is answered from the registry: one row per instance key
' HKLM\SYSTEM\CurrentControlSet\Enum\USB\<vid&pid>\<instance> (the station stand-in, stubs/Station,
' writes VID_10C4&PID_EA60\<instance>\Device Parameters\PortName there). Other queries return no rows.
Imports Microsoft.Win32

Namespace Global.System.Management

    Public Class ManagementException
        Inherits SystemException

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ManagementBaseObject
        Implements IDisposable

        Protected m_Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ' The WMI property by name; an unknown name throws like WMI's "Not found".
        Default Public Property Item(ByVal propertyName As String) As Object
            Get
                If Not m_Properties.ContainsKey(propertyName) Then Throw New ManagementException("Not found")
                Return m_Properties(propertyName)
            End Get
            Set(ByVal value As Object)
                m_Properties(propertyName) = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject
    End Class

    Public Class ManagementObjectCollection
        Implements ICollection, IEnumerable, IDisposable

        Private m_Items As New List(Of ManagementBaseObject)

        Friend Sub Add(ByVal obj As ManagementBaseObject)
            m_Items.Add(obj)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICollection.Count
            Get
                Return m_Items.Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property

        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
            CType(m_Items, ICollection).CopyTo(array, index)
        End Sub

        Public Function GetEnumerator() As ManagementObjectEnumerator
            Return New ManagementObjectEnumerator(m_Items)
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Class ManagementObjectEnumerator
            Implements IEnumerator, IDisposable

            Private m_Items As List(Of ManagementBaseObject)
            Private m_Index As Integer = -1

            Friend Sub New(ByVal items As List(Of ManagementBaseObject))
                m_Items = items
            End Sub

            Public ReadOnly Property Current() As ManagementBaseObject
                Get
                    Return m_Items(m_Index)
                End Get
            End Property

            Private ReadOnly Property Current1() As Object Implements IEnumerator.Current
                Get
                    Return Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                m_Index += 1
                Return m_Index < m_Items.Count
            End Function

            Public Sub Reset() Implements IEnumerator.Reset
                m_Index = -1
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
        End Class
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private Const UsbEnumKey As String = "SYSTEM\CurrentControlSet\Enum\USB"
        Private m_Scope As String
        Private m_Query As String

        Public Sub New(ByVal scope As String, ByVal queryString As String)
            m_Scope = scope
            m_Query = queryString
        End Sub

        ' Serialises queries: under Mono two open RegistryKey objects on one key share a handler,
        ' and closing one makes the other read Nothing, so queries from two threads must not overlap.
        Private Shared s_Lock As New Object

        ' Runs the query. Win32_USBControllerDevice: one row per USB instance key (as Windows lists
        ' every device present; the callers read its PortName themselves). Dependent is the PnP entity
        ' path as Windows spells it, e.g.
        ' \\HOST\root\cimv2:Win32_PnPEntity.DeviceID="USB\\VID_10C4&PID_EA60\\STATION1"
        Public Function [Get]() As ManagementObjectCollection
            Dim result As New ManagementObjectCollection
            If m_Query Is Nothing OrElse m_Query.ToUpper().IndexOf("WIN32_USBCONTROLLERDEVICE") < 0 Then Return result

            SyncLock s_Lock
                Dim usb As RegistryKey = Registry.LocalMachine.OpenSubKey(UsbEnumKey)
                If usb Is Nothing Then Return result
                Try
                    For Each idName As String In usb.GetSubKeyNames()
                        Dim idKey As RegistryKey = usb.OpenSubKey(idName)
                        If idKey Is Nothing Then Continue For
                        For Each instName As String In idKey.GetSubKeyNames()
                            Dim row As New ManagementObject
                            row("Antecedent") = "\\" & Environment.MachineName & "\root\cimv2:Win32_USBController.DeviceID=""PCI\\VEN_0000&DEV_0000\\0"""
                            row("Dependent") = "\\" & Environment.MachineName & "\root\cimv2:Win32_PnPEntity.DeviceID=""USB\\" & idName.ToUpper() & "\\" & instName.ToUpper() & """"
                            result.Add(row)
                        Next
                        idKey.Close()
                    Next
                Finally
                    usb.Close()
                End Try
            End SyncLock
            Return result
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
