' Stand-in for Microsoft.VisualBasic.Compatibility (VB6 DirListBox and DriveListBox), which is
' not available here: only the members frmRead calls. DriveListBox lists the machine's drives
' ("c:" ... on Windows; on Linux the root "/", since frmRead keeps only the first two characters
' of a drive and mount points are reached as folders below it). DirListBox lists the folders
' above and below its Path; a double-click opens a folder, and every change of Path raises Change.
Imports System.IO

Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Public Class DriveListBox
        Inherits System.Windows.Forms.ComboBox

        Public Sub New()
            MyBase.New()
            Me.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            If Path.DirectorySeparatorChar = "\"c Then
                For Each d As DriveInfo In DriveInfo.GetDrives()
                    Me.Items.Add(d.Name.Substring(0, 2).ToLower())
                Next
            Else
                Me.Items.Add("/")
            End If
            ' Like VB6, the list starts on the drive of the current folder.
            Dim cur As String = Directory.GetCurrentDirectory()
            For i As Integer = 0 To Me.Items.Count - 1
                If cur.StartsWith(CStr(Me.Items(i)), StringComparison.OrdinalIgnoreCase) Then
                    Me.SelectedIndex = i
                    Exit For
                End If
            Next
            If Me.SelectedIndex < 0 AndAlso Me.Items.Count > 0 Then Me.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' The selected drive ("c:" or "/"). Setting it selects the drive the value starts with,
        ''' so "c:\" selects "c:"; a drive not in the list raises an error as in VB6.
        ''' </summary>
        Public Property Drive() As String
            Get
                If Me.SelectedIndex < 0 Then Return ""
                Return CStr(Me.Items(Me.SelectedIndex))
            End Get
            Set(ByVal value As String)
                For i As Integer = 0 To Me.Items.Count - 1
                    If value.StartsWith(CStr(Me.Items(i)), StringComparison.OrdinalIgnoreCase) Then
                        Me.SelectedIndex = i
                        Return
                    End If
                Next
                Throw New IOException("Device unavailable: " & value)
            End Set
        End Property
    End Class

    Public Class DirListBox
        Inherits System.Windows.Forms.ListBox

        ''' <summary>Raised whenever Path changes.</summary>
        Public Event Change As EventHandler

        Private m_Path As String
        ' Full folder of each list item, in list order.
        Private m_Folders As New System.Collections.Generic.List(Of String)

        Public Sub New()
            MyBase.New()
            m_Path = Directory.GetCurrentDirectory()
            FillList()
        End Sub

        ''' <summary>
        ''' The open folder. Setting it to a folder that does not exist raises an error, as in VB6,
        ''' and leaves the list as it was.
        ''' </summary>
        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                ' "c:" means the root of drive c here.
                If value.Length = 2 AndAlso value.EndsWith(":") Then value &= System.IO.Path.DirectorySeparatorChar
                Dim full As String = System.IO.Path.GetFullPath(value)
                If Not Directory.Exists(full) Then Throw New DirectoryNotFoundException("Path not found: " & value)
                If full.Length > 1 Then full = full.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                If full.EndsWith(":") Then full &= System.IO.Path.DirectorySeparatorChar
                m_Path = full
                FillList()
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        ' The folders from the root down to Path, then the sub-folders of Path, indented by depth.
        Private Sub FillList()
            Dim chain As New System.Collections.Generic.List(Of String)
            Dim d As DirectoryInfo = New DirectoryInfo(m_Path)
            While d IsNot Nothing
                chain.Insert(0, d.FullName)
                d = d.Parent
            End While

            Me.BeginUpdate()
            Me.Items.Clear()
            m_Folders.Clear()
            For i As Integer = 0 To chain.Count - 1
                Dim name As String = System.IO.Path.GetFileName(chain(i).TrimEnd(System.IO.Path.DirectorySeparatorChar))
                If name = "" Then name = chain(i)
                Me.Items.Add(New String(" "c, i * 2) & name)
                m_Folders.Add(chain(i))
            Next
            Me.SelectedIndex = Me.Items.Count - 1
            Try
                Dim subs() As String = Directory.GetDirectories(m_Path)
                Array.Sort(subs, StringComparer.OrdinalIgnoreCase)
                For Each s As String In subs
                    Me.Items.Add(New String(" "c, chain.Count * 2) & System.IO.Path.GetFileName(s))
                    m_Folders.Add(s)
                Next
            Catch ex As UnauthorizedAccessException
                ' A folder that cannot be read shows no sub-folders.
            End Try
            Me.EndUpdate()
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If Me.SelectedIndex >= 0 AndAlso Me.SelectedIndex < m_Folders.Count Then
                Me.Path = m_Folders(Me.SelectedIndex)
            End If
        End Sub
    End Class

End Namespace
