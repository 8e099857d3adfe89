<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetwork
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.lstAddress = New System.Windows.Forms.ListBox()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblFound = New System.Windows.Forms.Label()
        Me.lvwFound = New System.Windows.Forms.ListView()
        Me.chdIP = New System.Windows.Forms.ColumnHeader()
        Me.chdSerialNo = New System.Windows.Forms.ColumnHeader()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(12, 12)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(400, 20)
        Me.lblAddress.TabIndex = 0
        Me.lblAddress.Text = "Registered station addresses (* stands for 0 to 254, e.g. 192.168.1.*)"
        '
        'lstAddress
        '
        Me.lstAddress.IntegralHeight = False
        Me.lstAddress.Location = New System.Drawing.Point(12, 34)
        Me.lstAddress.Name = "lstAddress"
        Me.lstAddress.Size = New System.Drawing.Size(260, 120)
        Me.lstAddress.TabIndex = 1
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(12, 160)
        Me.txtAddress.MaxLength = 15
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(260, 20)
        Me.txtAddress.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(280, 158)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(90, 24)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(280, 34)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(90, 24)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(12, 192)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(120, 28)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lblFound
        '
        Me.lblFound.Location = New System.Drawing.Point(140, 197)
        Me.lblFound.Name = "lblFound"
        Me.lblFound.Size = New System.Drawing.Size(230, 20)
        Me.lblFound.TabIndex = 6
        Me.lblFound.Text = ""
        '
        'lvwFound
        '
        Me.lvwFound.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwFound.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdIP, Me.chdSerialNo})
        Me.lvwFound.FullRowSelect = True
        Me.lvwFound.GridLines = True
        Me.lvwFound.HideSelection = False
        Me.lvwFound.Location = New System.Drawing.Point(12, 228)
        Me.lvwFound.Name = "lvwFound"
        Me.lvwFound.Size = New System.Drawing.Size(358, 150)
        Me.lvwFound.TabIndex = 7
        Me.lvwFound.UseCompatibleStateImageBehavior = False
        Me.lvwFound.View = System.Windows.Forms.View.Details
        '
        'chdIP
        '
        Me.chdIP.Text = "IP address"
        Me.chdIP.Width = 170
        '
        'chdSerialNo
        '
        Me.chdSerialNo.Text = "Serial No."
        Me.chdSerialNo.Width = 170
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(280, 388)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 28)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmNetwork
        '
        Me.AcceptButton = Me.btnAdd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(382, 428)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stations on the network"
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.lstAddress)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.lblFound)
        Me.Controls.Add(Me.lvwFound)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmNetwork"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents lstAddress As System.Windows.Forms.ListBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblFound As System.Windows.Forms.Label
    Friend WithEvents lvwFound As System.Windows.Forms.ListView
    Friend WithEvents chdIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
