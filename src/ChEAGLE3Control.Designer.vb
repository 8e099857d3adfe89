<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChEAGLE3Control
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChEAGLE3Control))
        Me.grpCh = New System.Windows.Forms.GroupBox()
        Me.cmbLK = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Alarm00 = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rdoL_H = New System.Windows.Forms.RadioButton()
        Me.rdoL_LL = New System.Windows.Forms.RadioButton()
        Me.rdoH_HH = New System.Windows.Forms.RadioButton()
        Me.pnlWarning = New System.Windows.Forms.Panel()
        Me.rdo1stHi = New System.Windows.Forms.RadioButton()
        Me.txtWarning = New System.Windows.Forms.TextBox()
        Me.rdo1stLo = New System.Windows.Forms.RadioButton()
        Me.lbl1st = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblTWA = New System.Windows.Forms.Label()
        Me.rdoTWAHi = New System.Windows.Forms.RadioButton()
        Me.txtTWA = New System.Windows.Forms.TextBox()
        Me.rdoTWALo = New System.Windows.Forms.RadioButton()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rdoSTELHi = New System.Windows.Forms.RadioButton()
        Me.lblSTEL = New System.Windows.Forms.Label()
        Me.txtSTEL = New System.Windows.Forms.TextBox()
        Me.rdoSTELLo = New System.Windows.Forms.RadioButton()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rdo2ndHi = New System.Windows.Forms.RadioButton()
        Me.txtAlarm = New System.Windows.Forms.TextBox()
        Me.lbl2nd = New System.Windows.Forms.Label()
        Me.rdo2ndLo = New System.Windows.Forms.RadioButton()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Alarm01 = New System.Windows.Forms.TabPage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.rdoL_HLEL = New System.Windows.Forms.RadioButton()
        Me.rdoL_LLLEL = New System.Windows.Forms.RadioButton()
        Me.rdoH_HHLEL = New System.Windows.Forms.RadioButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.rdo1stHiLEL = New System.Windows.Forms.RadioButton()
        Me.txtWarningLEL = New System.Windows.Forms.TextBox()
        Me.rdo1stLoLEL = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rdoTWAHiLEL = New System.Windows.Forms.RadioButton()
        Me.txtTWALEL = New System.Windows.Forms.TextBox()
        Me.rdoTWALoLEL = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.rdoSTELHiLEL = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSTELLEL = New System.Windows.Forms.TextBox()
        Me.rdoSTELLoLEL = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.rdo2ndHiLEL = New System.Windows.Forms.RadioButton()
        Me.txtAlarmLEL = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.rdo2ndLoLEL = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Alarm02 = New System.Windows.Forms.TabPage()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.rdoL_Hvol = New System.Windows.Forms.RadioButton()
        Me.rdoL_LLvol = New System.Windows.Forms.RadioButton()
        Me.rdoH_HHvol = New System.Windows.Forms.RadioButton()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.rdo1stHivol = New System.Windows.Forms.RadioButton()
        Me.txtWarningvol = New System.Windows.Forms.TextBox()
        Me.rdo1stLovol = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rdoTWAHivol = New System.Windows.Forms.RadioButton()
        Me.txtTWAvol = New System.Windows.Forms.TextBox()
        Me.rdoTWALovol = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.rdoSTELHivol = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtSTELvol = New System.Windows.Forms.TextBox()
        Me.rdoSTELLovol = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.rdo2ndHivol = New System.Windows.Forms.RadioButton()
        Me.txtAlarmvol = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.rdo2ndLovol = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Calibration00 = New System.Windows.Forms.TabPage()
        Me.chkAltGas = New System.Windows.Forms.CheckBox()
        Me.grpLo = New System.Windows.Forms.GroupBox()
        Me.lblSpanLo = New System.Windows.Forms.Label()
        Me.rdoSpanLo_unitHi = New System.Windows.Forms.RadioButton()
        Me.cmbLoCylinder = New System.Windows.Forms.ComboBox()
        Me.rdoSpanLo_unitLo = New System.Windows.Forms.RadioButton()
        Me.txtLoCalConc = New System.Windows.Forms.TextBox()
        Me.Label120 = New System.Windows.Forms.Label()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.grpHi = New System.Windows.Forms.GroupBox()
        Me.lblSpanHi = New System.Windows.Forms.Label()
        Me.rdoSpanHi_unitHi = New System.Windows.Forms.RadioButton()
        Me.cmbHiCylinder = New System.Windows.Forms.ComboBox()
        Me.txtHiCalConc = New System.Windows.Forms.TextBox()
        Me.rdoSpanHi_unitLo = New System.Windows.Forms.RadioButton()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.CPcalibration = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblCP = New System.Windows.Forms.Label()
        Me.rdoCP_unitHi = New System.Windows.Forms.RadioButton()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.txtCP = New System.Windows.Forms.TextBox()
        Me.rdoCP_unitLo = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Calibration01 = New System.Windows.Forms.TabPage()
        Me.chkAltGasLEL = New System.Windows.Forms.CheckBox()
        Me.grpLoLEL = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.rdoSpanLo_unitHiLEL = New System.Windows.Forms.RadioButton()
        Me.cmbLoCylinderLEL = New System.Windows.Forms.ComboBox()
        Me.rdoSpanLo_unitLoLEL = New System.Windows.Forms.RadioButton()
        Me.txtLoCalConcLEL = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.grpHiLEL = New System.Windows.Forms.GroupBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.rdoSpanHi_unitHiLEL = New System.Windows.Forms.RadioButton()
        Me.cmbHiCylinderLEL = New System.Windows.Forms.ComboBox()
        Me.txtHiCalConcLEL = New System.Windows.Forms.TextBox()
        Me.rdoSpanHi_unitLoLEL = New System.Windows.Forms.RadioButton()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Calibration02 = New System.Windows.Forms.TabPage()
        Me.chkAltGasvol = New System.Windows.Forms.CheckBox()
        Me.grpLovol = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.rdoSpanLo_unitHivol = New System.Windows.Forms.RadioButton()
        Me.cmbLoCylindervol = New System.Windows.Forms.ComboBox()
        Me.rdoSpanLo_unitLovol = New System.Windows.Forms.RadioButton()
        Me.txtLoCalConcvol = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.grpHivol = New System.Windows.Forms.GroupBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.rdoSpanHi_unitHivol = New System.Windows.Forms.RadioButton()
        Me.cmbHiCylindervol = New System.Windows.Forms.ComboBox()
        Me.txtHiCalConcvol = New System.Windows.Forms.TextBox()
        Me.rdoSpanHi_unitLovol = New System.Windows.Forms.RadioButton()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtType = New System.Windows.Forms.TextBox()
        Me.chkSuppress = New System.Windows.Forms.CheckBox()
        Me.chkFollower = New System.Windows.Forms.CheckBox()
        Me.grpCh.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Alarm00.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlWarning.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Alarm01.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Alarm02.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Calibration00.SuspendLayout()
        Me.grpLo.SuspendLayout()
        Me.grpHi.SuspendLayout()
        Me.CPcalibration.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Calibration01.SuspendLayout()
        Me.grpLoLEL.SuspendLayout()
        Me.grpHiLEL.SuspendLayout()
        Me.Calibration02.SuspendLayout()
        Me.grpLovol.SuspendLayout()
        Me.grpHivol.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCh
        '
        Me.grpCh.Controls.Add(Me.cmbLK)
        Me.grpCh.Controls.Add(Me.TabControl1)
        Me.grpCh.Controls.Add(Me.txtType)
        Me.grpCh.Controls.Add(Me.chkSuppress)
        Me.grpCh.Controls.Add(Me.chkFollower)
        resources.ApplyResources(Me.grpCh, "grpCh")
        Me.grpCh.Name = "grpCh"
        Me.grpCh.TabStop = False
        '
        'cmbLK
        '
        Me.cmbLK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK.FormattingEnabled = True
        resources.ApplyResources(Me.cmbLK, "cmbLK")
        Me.cmbLK.Name = "cmbLK"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Alarm00)
        Me.TabControl1.Controls.Add(Me.Alarm01)
        Me.TabControl1.Controls.Add(Me.Alarm02)
        Me.TabControl1.Controls.Add(Me.Calibration00)
        Me.TabControl1.Controls.Add(Me.CPcalibration)
        Me.TabControl1.Controls.Add(Me.Calibration01)
        Me.TabControl1.Controls.Add(Me.Calibration02)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'Alarm00
        '
        Me.Alarm00.Controls.Add(Me.Panel4)
        Me.Alarm00.Controls.Add(Me.pnlWarning)
        Me.Alarm00.Controls.Add(Me.Panel3)
        Me.Alarm00.Controls.Add(Me.Panel2)
        Me.Alarm00.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.Alarm00, "Alarm00")
        Me.Alarm00.Name = "Alarm00"
        Me.Alarm00.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.rdoL_H)
        Me.Panel4.Controls.Add(Me.rdoL_LL)
        Me.Panel4.Controls.Add(Me.rdoH_HH)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'rdoL_H
        '
        resources.ApplyResources(Me.rdoL_H, "rdoL_H")
        Me.rdoL_H.Name = "rdoL_H"
        Me.rdoL_H.TabStop = True
        Me.rdoL_H.UseVisualStyleBackColor = True
        '
        'rdoL_LL
        '
        resources.ApplyResources(Me.rdoL_LL, "rdoL_LL")
        Me.rdoL_LL.Name = "rdoL_LL"
        Me.rdoL_LL.TabStop = True
        Me.rdoL_LL.UseVisualStyleBackColor = True
        '
        'rdoH_HH
        '
        resources.ApplyResources(Me.rdoH_HH, "rdoH_HH")
        Me.rdoH_HH.Name = "rdoH_HH"
        Me.rdoH_HH.TabStop = True
        Me.rdoH_HH.UseVisualStyleBackColor = True
        '
        'pnlWarning
        '
        Me.pnlWarning.Controls.Add(Me.rdo1stHi)
        Me.pnlWarning.Controls.Add(Me.txtWarning)
        Me.pnlWarning.Controls.Add(Me.rdo1stLo)
        Me.pnlWarning.Controls.Add(Me.lbl1st)
        Me.pnlWarning.Controls.Add(Me.Label28)
        resources.ApplyResources(Me.pnlWarning, "pnlWarning")
        Me.pnlWarning.Name = "pnlWarning"
        '
        'rdo1stHi
        '
        resources.ApplyResources(Me.rdo1stHi, "rdo1stHi")
        Me.rdo1stHi.Name = "rdo1stHi"
        Me.rdo1stHi.TabStop = True
        Me.rdo1stHi.UseVisualStyleBackColor = True
        '
        'txtWarning
        '
        resources.ApplyResources(Me.txtWarning, "txtWarning")
        Me.txtWarning.Name = "txtWarning"
        '
        'rdo1stLo
        '
        resources.ApplyResources(Me.rdo1stLo, "rdo1stLo")
        Me.rdo1stLo.Name = "rdo1stLo"
        Me.rdo1stLo.TabStop = True
        Me.rdo1stLo.UseVisualStyleBackColor = True
        '
        'lbl1st
        '
        resources.ApplyResources(Me.lbl1st, "lbl1st")
        Me.lbl1st.Name = "lbl1st"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblTWA)
        Me.Panel3.Controls.Add(Me.rdoTWAHi)
        Me.Panel3.Controls.Add(Me.txtTWA)
        Me.Panel3.Controls.Add(Me.rdoTWALo)
        Me.Panel3.Controls.Add(Me.Label35)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'lblTWA
        '
        resources.ApplyResources(Me.lblTWA, "lblTWA")
        Me.lblTWA.Name = "lblTWA"
        '
        'rdoTWAHi
        '
        resources.ApplyResources(Me.rdoTWAHi, "rdoTWAHi")
        Me.rdoTWAHi.Name = "rdoTWAHi"
        Me.rdoTWAHi.TabStop = True
        Me.rdoTWAHi.UseVisualStyleBackColor = True
        '
        'txtTWA
        '
        resources.ApplyResources(Me.txtTWA, "txtTWA")
        Me.txtTWA.Name = "txtTWA"
        '
        'rdoTWALo
        '
        resources.ApplyResources(Me.rdoTWALo, "rdoTWALo")
        Me.rdoTWALo.Name = "rdoTWALo"
        Me.rdoTWALo.TabStop = True
        Me.rdoTWALo.UseVisualStyleBackColor = True
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdoSTELHi)
        Me.Panel2.Controls.Add(Me.lblSTEL)
        Me.Panel2.Controls.Add(Me.txtSTEL)
        Me.Panel2.Controls.Add(Me.rdoSTELLo)
        Me.Panel2.Controls.Add(Me.Label32)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'rdoSTELHi
        '
        resources.ApplyResources(Me.rdoSTELHi, "rdoSTELHi")
        Me.rdoSTELHi.Name = "rdoSTELHi"
        Me.rdoSTELHi.TabStop = True
        Me.rdoSTELHi.UseVisualStyleBackColor = True
        '
        'lblSTEL
        '
        resources.ApplyResources(Me.lblSTEL, "lblSTEL")
        Me.lblSTEL.Name = "lblSTEL"
        '
        'txtSTEL
        '
        resources.ApplyResources(Me.txtSTEL, "txtSTEL")
        Me.txtSTEL.Name = "txtSTEL"
        '
        'rdoSTELLo
        '
        resources.ApplyResources(Me.rdoSTELLo, "rdoSTELLo")
        Me.rdoSTELLo.Name = "rdoSTELLo"
        Me.rdoSTELLo.TabStop = True
        Me.rdoSTELLo.UseVisualStyleBackColor = True
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rdo2ndHi)
        Me.Panel1.Controls.Add(Me.txtAlarm)
        Me.Panel1.Controls.Add(Me.lbl2nd)
        Me.Panel1.Controls.Add(Me.rdo2ndLo)
        Me.Panel1.Controls.Add(Me.Label30)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'rdo2ndHi
        '
        resources.ApplyResources(Me.rdo2ndHi, "rdo2ndHi")
        Me.rdo2ndHi.Name = "rdo2ndHi"
        Me.rdo2ndHi.TabStop = True
        Me.rdo2ndHi.UseVisualStyleBackColor = True
        '
        'txtAlarm
        '
        resources.ApplyResources(Me.txtAlarm, "txtAlarm")
        Me.txtAlarm.Name = "txtAlarm"
        '
        'lbl2nd
        '
        resources.ApplyResources(Me.lbl2nd, "lbl2nd")
        Me.lbl2nd.Name = "lbl2nd"
        '
        'rdo2ndLo
        '
        resources.ApplyResources(Me.rdo2ndLo, "rdo2ndLo")
        Me.rdo2ndLo.Name = "rdo2ndLo"
        Me.rdo2ndLo.TabStop = True
        Me.rdo2ndLo.UseVisualStyleBackColor = True
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Alarm01
        '
        Me.Alarm01.Controls.Add(Me.Panel5)
        Me.Alarm01.Controls.Add(Me.Panel6)
        Me.Alarm01.Controls.Add(Me.Panel7)
        Me.Alarm01.Controls.Add(Me.Panel8)
        Me.Alarm01.Controls.Add(Me.Panel9)
        resources.ApplyResources(Me.Alarm01, "Alarm01")
        Me.Alarm01.Name = "Alarm01"
        Me.Alarm01.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.rdoL_HLEL)
        Me.Panel5.Controls.Add(Me.rdoL_LLLEL)
        Me.Panel5.Controls.Add(Me.rdoH_HHLEL)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'rdoL_HLEL
        '
        resources.ApplyResources(Me.rdoL_HLEL, "rdoL_HLEL")
        Me.rdoL_HLEL.Name = "rdoL_HLEL"
        Me.rdoL_HLEL.TabStop = True
        Me.rdoL_HLEL.UseVisualStyleBackColor = True
        '
        'rdoL_LLLEL
        '
        resources.ApplyResources(Me.rdoL_LLLEL, "rdoL_LLLEL")
        Me.rdoL_LLLEL.Name = "rdoL_LLLEL"
        Me.rdoL_LLLEL.TabStop = True
        Me.rdoL_LLLEL.UseVisualStyleBackColor = True
        '
        'rdoH_HHLEL
        '
        resources.ApplyResources(Me.rdoH_HHLEL, "rdoH_HHLEL")
        Me.rdoH_HHLEL.Name = "rdoH_HHLEL"
        Me.rdoH_HHLEL.TabStop = True
        Me.rdoH_HHLEL.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.rdo1stHiLEL)
        Me.Panel6.Controls.Add(Me.txtWarningLEL)
        Me.Panel6.Controls.Add(Me.rdo1stLoLEL)
        Me.Panel6.Controls.Add(Me.Label1)
        Me.Panel6.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        '
        'rdo1stHiLEL
        '
        resources.ApplyResources(Me.rdo1stHiLEL, "rdo1stHiLEL")
        Me.rdo1stHiLEL.Name = "rdo1stHiLEL"
        Me.rdo1stHiLEL.TabStop = True
        Me.rdo1stHiLEL.UseVisualStyleBackColor = True
        '
        'txtWarningLEL
        '
        resources.ApplyResources(Me.txtWarningLEL, "txtWarningLEL")
        Me.txtWarningLEL.Name = "txtWarningLEL"
        '
        'rdo1stLoLEL
        '
        resources.ApplyResources(Me.rdo1stLoLEL, "rdo1stLoLEL")
        Me.rdo1stLoLEL.Name = "rdo1stLoLEL"
        Me.rdo1stLoLEL.TabStop = True
        Me.rdo1stLoLEL.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label5)
        Me.Panel7.Controls.Add(Me.rdoTWAHiLEL)
        Me.Panel7.Controls.Add(Me.txtTWALEL)
        Me.Panel7.Controls.Add(Me.rdoTWALoLEL)
        Me.Panel7.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.Name = "Panel7"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'rdoTWAHiLEL
        '
        resources.ApplyResources(Me.rdoTWAHiLEL, "rdoTWAHiLEL")
        Me.rdoTWAHiLEL.Name = "rdoTWAHiLEL"
        Me.rdoTWAHiLEL.TabStop = True
        Me.rdoTWAHiLEL.UseVisualStyleBackColor = True
        '
        'txtTWALEL
        '
        resources.ApplyResources(Me.txtTWALEL, "txtTWALEL")
        Me.txtTWALEL.Name = "txtTWALEL"
        '
        'rdoTWALoLEL
        '
        resources.ApplyResources(Me.rdoTWALoLEL, "rdoTWALoLEL")
        Me.rdoTWALoLEL.Name = "rdoTWALoLEL"
        Me.rdoTWALoLEL.TabStop = True
        Me.rdoTWALoLEL.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.rdoSTELHiLEL)
        Me.Panel8.Controls.Add(Me.Label7)
        Me.Panel8.Controls.Add(Me.txtSTELLEL)
        Me.Panel8.Controls.Add(Me.rdoSTELLoLEL)
        Me.Panel8.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.Name = "Panel8"
        '
        'rdoSTELHiLEL
        '
        resources.ApplyResources(Me.rdoSTELHiLEL, "rdoSTELHiLEL")
        Me.rdoSTELHiLEL.Name = "rdoSTELHiLEL"
        Me.rdoSTELHiLEL.TabStop = True
        Me.rdoSTELHiLEL.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtSTELLEL
        '
        resources.ApplyResources(Me.txtSTELLEL, "txtSTELLEL")
        Me.txtSTELLEL.Name = "txtSTELLEL"
        '
        'rdoSTELLoLEL
        '
        resources.ApplyResources(Me.rdoSTELLoLEL, "rdoSTELLoLEL")
        Me.rdoSTELLoLEL.Name = "rdoSTELLoLEL"
        Me.rdoSTELLoLEL.TabStop = True
        Me.rdoSTELLoLEL.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.rdo2ndHiLEL)
        Me.Panel9.Controls.Add(Me.txtAlarmLEL)
        Me.Panel9.Controls.Add(Me.Label9)
        Me.Panel9.Controls.Add(Me.rdo2ndLoLEL)
        Me.Panel9.Controls.Add(Me.Label10)
        resources.ApplyResources(Me.Panel9, "Panel9")
        Me.Panel9.Name = "Panel9"
        '
        'rdo2ndHiLEL
        '
        resources.ApplyResources(Me.rdo2ndHiLEL, "rdo2ndHiLEL")
        Me.rdo2ndHiLEL.Name = "rdo2ndHiLEL"
        Me.rdo2ndHiLEL.TabStop = True
        Me.rdo2ndHiLEL.UseVisualStyleBackColor = True
        '
        'txtAlarmLEL
        '
        resources.ApplyResources(Me.txtAlarmLEL, "txtAlarmLEL")
        Me.txtAlarmLEL.Name = "txtAlarmLEL"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'rdo2ndLoLEL
        '
        resources.ApplyResources(Me.rdo2ndLoLEL, "rdo2ndLoLEL")
        Me.rdo2ndLoLEL.Name = "rdo2ndLoLEL"
        Me.rdo2ndLoLEL.TabStop = True
        Me.rdo2ndLoLEL.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Alarm02
        '
        Me.Alarm02.Controls.Add(Me.Panel10)
        Me.Alarm02.Controls.Add(Me.Panel11)
        Me.Alarm02.Controls.Add(Me.Panel12)
        Me.Alarm02.Controls.Add(Me.Panel13)
        Me.Alarm02.Controls.Add(Me.Panel14)
        resources.ApplyResources(Me.Alarm02, "Alarm02")
        Me.Alarm02.Name = "Alarm02"
        Me.Alarm02.UseVisualStyleBackColor = True
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.rdoL_Hvol)
        Me.Panel10.Controls.Add(Me.rdoL_LLvol)
        Me.Panel10.Controls.Add(Me.rdoH_HHvol)
        resources.ApplyResources(Me.Panel10, "Panel10")
        Me.Panel10.Name = "Panel10"
        '
        'rdoL_Hvol
        '
        resources.ApplyResources(Me.rdoL_Hvol, "rdoL_Hvol")
        Me.rdoL_Hvol.Name = "rdoL_Hvol"
        Me.rdoL_Hvol.TabStop = True
        Me.rdoL_Hvol.UseVisualStyleBackColor = True
        '
        'rdoL_LLvol
        '
        resources.ApplyResources(Me.rdoL_LLvol, "rdoL_LLvol")
        Me.rdoL_LLvol.Name = "rdoL_LLvol"
        Me.rdoL_LLvol.TabStop = True
        Me.rdoL_LLvol.UseVisualStyleBackColor = True
        '
        'rdoH_HHvol
        '
        resources.ApplyResources(Me.rdoH_HHvol, "rdoH_HHvol")
        Me.rdoH_HHvol.Name = "rdoH_HHvol"
        Me.rdoH_HHvol.TabStop = True
        Me.rdoH_HHvol.UseVisualStyleBackColor = True
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.rdo1stHivol)
        Me.Panel11.Controls.Add(Me.txtWarningvol)
        Me.Panel11.Controls.Add(Me.rdo1stLovol)
        Me.Panel11.Controls.Add(Me.Label11)
        Me.Panel11.Controls.Add(Me.Label12)
        resources.ApplyResources(Me.Panel11, "Panel11")
        Me.Panel11.Name = "Panel11"
        '
        'rdo1stHivol
        '
        resources.ApplyResources(Me.rdo1stHivol, "rdo1stHivol")
        Me.rdo1stHivol.Name = "rdo1stHivol"
        Me.rdo1stHivol.TabStop = True
        Me.rdo1stHivol.UseVisualStyleBackColor = True
        '
        'txtWarningvol
        '
        resources.ApplyResources(Me.txtWarningvol, "txtWarningvol")
        Me.txtWarningvol.Name = "txtWarningvol"
        '
        'rdo1stLovol
        '
        resources.ApplyResources(Me.rdo1stLovol, "rdo1stLovol")
        Me.rdo1stLovol.Name = "rdo1stLovol"
        Me.rdo1stLovol.TabStop = True
        Me.rdo1stLovol.UseVisualStyleBackColor = True
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.Label13)
        Me.Panel12.Controls.Add(Me.rdoTWAHivol)
        Me.Panel12.Controls.Add(Me.txtTWAvol)
        Me.Panel12.Controls.Add(Me.rdoTWALovol)
        Me.Panel12.Controls.Add(Me.Label14)
        resources.ApplyResources(Me.Panel12, "Panel12")
        Me.Panel12.Name = "Panel12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'rdoTWAHivol
        '
        resources.ApplyResources(Me.rdoTWAHivol, "rdoTWAHivol")
        Me.rdoTWAHivol.Name = "rdoTWAHivol"
        Me.rdoTWAHivol.TabStop = True
        Me.rdoTWAHivol.UseVisualStyleBackColor = True
        '
        'txtTWAvol
        '
        resources.ApplyResources(Me.txtTWAvol, "txtTWAvol")
        Me.txtTWAvol.Name = "txtTWAvol"
        '
        'rdoTWALovol
        '
        resources.ApplyResources(Me.rdoTWALovol, "rdoTWALovol")
        Me.rdoTWALovol.Name = "rdoTWALovol"
        Me.rdoTWALovol.TabStop = True
        Me.rdoTWALovol.UseVisualStyleBackColor = True
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.rdoSTELHivol)
        Me.Panel13.Controls.Add(Me.Label15)
        Me.Panel13.Controls.Add(Me.txtSTELvol)
        Me.Panel13.Controls.Add(Me.rdoSTELLovol)
        Me.Panel13.Controls.Add(Me.Label16)
        resources.ApplyResources(Me.Panel13, "Panel13")
        Me.Panel13.Name = "Panel13"
        '
        'rdoSTELHivol
        '
        resources.ApplyResources(Me.rdoSTELHivol, "rdoSTELHivol")
        Me.rdoSTELHivol.Name = "rdoSTELHivol"
        Me.rdoSTELHivol.TabStop = True
        Me.rdoSTELHivol.UseVisualStyleBackColor = True
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'txtSTELvol
        '
        resources.ApplyResources(Me.txtSTELvol, "txtSTELvol")
        Me.txtSTELvol.Name = "txtSTELvol"
        '
        'rdoSTELLovol
        '
        resources.ApplyResources(Me.rdoSTELLovol, "rdoSTELLovol")
        Me.rdoSTELLovol.Name = "rdoSTELLovol"
        Me.rdoSTELLovol.TabStop = True
        Me.rdoSTELLovol.UseVisualStyleBackColor = True
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.rdo2ndHivol)
        Me.Panel14.Controls.Add(Me.txtAlarmvol)
        Me.Panel14.Controls.Add(Me.Label17)
        Me.Panel14.Controls.Add(Me.rdo2ndLovol)
        Me.Panel14.Controls.Add(Me.Label18)
        resources.ApplyResources(Me.Panel14, "Panel14")
        Me.Panel14.Name = "Panel14"
        '
        'rdo2ndHivol
        '
        resources.ApplyResources(Me.rdo2ndHivol, "rdo2ndHivol")
        Me.rdo2ndHivol.Name = "rdo2ndHivol"
        Me.rdo2ndHivol.TabStop = True
        Me.rdo2ndHivol.UseVisualStyleBackColor = True
        '
        'txtAlarmvol
        '
        resources.ApplyResources(Me.txtAlarmvol, "txtAlarmvol")
        Me.txtAlarmvol.Name = "txtAlarmvol"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'rdo2ndLovol
        '
        resources.ApplyResources(Me.rdo2ndLovol, "rdo2ndLovol")
        Me.rdo2ndLovol.Name = "rdo2ndLovol"
        Me.rdo2ndLovol.TabStop = True
        Me.rdo2ndLovol.UseVisualStyleBackColor = True
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Calibration00
        '
        Me.Calibration00.Controls.Add(Me.chkAltGas)
        Me.Calibration00.Controls.Add(Me.grpLo)
        Me.Calibration00.Controls.Add(Me.grpHi)
        resources.ApplyResources(Me.Calibration00, "Calibration00")
        Me.Calibration00.Name = "Calibration00"
        Me.Calibration00.UseVisualStyleBackColor = True
        '
        'chkAltGas
        '
        resources.ApplyResources(Me.chkAltGas, "chkAltGas")
        Me.chkAltGas.Name = "chkAltGas"
        Me.chkAltGas.UseVisualStyleBackColor = True
        '
        'grpLo
        '
        Me.grpLo.Controls.Add(Me.lblSpanLo)
        Me.grpLo.Controls.Add(Me.rdoSpanLo_unitHi)
        Me.grpLo.Controls.Add(Me.cmbLoCylinder)
        Me.grpLo.Controls.Add(Me.rdoSpanLo_unitLo)
        Me.grpLo.Controls.Add(Me.txtLoCalConc)
        Me.grpLo.Controls.Add(Me.Label120)
        Me.grpLo.Controls.Add(Me.Label114)
        resources.ApplyResources(Me.grpLo, "grpLo")
        Me.grpLo.Name = "grpLo"
        Me.grpLo.TabStop = False
        '
        'lblSpanLo
        '
        resources.ApplyResources(Me.lblSpanLo, "lblSpanLo")
        Me.lblSpanLo.Name = "lblSpanLo"
        '
        'rdoSpanLo_unitHi
        '
        resources.ApplyResources(Me.rdoSpanLo_unitHi, "rdoSpanLo_unitHi")
        Me.rdoSpanLo_unitHi.Name = "rdoSpanLo_unitHi"
        Me.rdoSpanLo_unitHi.TabStop = True
        Me.rdoSpanLo_unitHi.UseVisualStyleBackColor = True
        '
        'cmbLoCylinder
        '
        Me.cmbLoCylinder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoCylinder.FormattingEnabled = True
        resources.ApplyResources(Me.cmbLoCylinder, "cmbLoCylinder")
        Me.cmbLoCylinder.Name = "cmbLoCylinder"
        '
        'rdoSpanLo_unitLo
        '
        resources.ApplyResources(Me.rdoSpanLo_unitLo, "rdoSpanLo_unitLo")
        Me.rdoSpanLo_unitLo.Name = "rdoSpanLo_unitLo"
        Me.rdoSpanLo_unitLo.TabStop = True
        Me.rdoSpanLo_unitLo.UseVisualStyleBackColor = True
        '
        'txtLoCalConc
        '
        resources.ApplyResources(Me.txtLoCalConc, "txtLoCalConc")
        Me.txtLoCalConc.Name = "txtLoCalConc"
        '
        'Label120
        '
        resources.ApplyResources(Me.Label120, "Label120")
        Me.Label120.Name = "Label120"
        '
        'Label114
        '
        resources.ApplyResources(Me.Label114, "Label114")
        Me.Label114.Name = "Label114"
        '
        'grpHi
        '
        Me.grpHi.Controls.Add(Me.lblSpanHi)
        Me.grpHi.Controls.Add(Me.rdoSpanHi_unitHi)
        Me.grpHi.Controls.Add(Me.cmbHiCylinder)
        Me.grpHi.Controls.Add(Me.txtHiCalConc)
        Me.grpHi.Controls.Add(Me.rdoSpanHi_unitLo)
        Me.grpHi.Controls.Add(Me.Label37)
        Me.grpHi.Controls.Add(Me.Label36)
        resources.ApplyResources(Me.grpHi, "grpHi")
        Me.grpHi.Name = "grpHi"
        Me.grpHi.TabStop = False
        '
        'lblSpanHi
        '
        resources.ApplyResources(Me.lblSpanHi, "lblSpanHi")
        Me.lblSpanHi.Name = "lblSpanHi"
        '
        'rdoSpanHi_unitHi
        '
        resources.ApplyResources(Me.rdoSpanHi_unitHi, "rdoSpanHi_unitHi")
        Me.rdoSpanHi_unitHi.Name = "rdoSpanHi_unitHi"
        Me.rdoSpanHi_unitHi.TabStop = True
        Me.rdoSpanHi_unitHi.UseVisualStyleBackColor = True
        '
        'cmbHiCylinder
        '
        Me.cmbHiCylinder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHiCylinder.FormattingEnabled = True
        resources.ApplyResources(Me.cmbHiCylinder, "cmbHiCylinder")
        Me.cmbHiCylinder.Name = "cmbHiCylinder"
        '
        'txtHiCalConc
        '
        resources.ApplyResources(Me.txtHiCalConc, "txtHiCalConc")
        Me.txtHiCalConc.Name = "txtHiCalConc"
        '
        'rdoSpanHi_unitLo
        '
        resources.ApplyResources(Me.rdoSpanHi_unitLo, "rdoSpanHi_unitLo")
        Me.rdoSpanHi_unitLo.Name = "rdoSpanHi_unitLo"
        Me.rdoSpanHi_unitLo.TabStop = True
        Me.rdoSpanHi_unitLo.UseVisualStyleBackColor = True
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'CPcalibration
        '
        Me.CPcalibration.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.CPcalibration, "CPcalibration")
        Me.CPcalibration.Name = "CPcalibration"
        Me.CPcalibration.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCP)
        Me.GroupBox1.Controls.Add(Me.rdoCP_unitHi)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.txtCP)
        Me.GroupBox1.Controls.Add(Me.rdoCP_unitLo)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblCP
        '
        resources.ApplyResources(Me.lblCP, "lblCP")
        Me.lblCP.Name = "lblCP"
        '
        'rdoCP_unitHi
        '
        resources.ApplyResources(Me.rdoCP_unitHi, "rdoCP_unitHi")
        Me.rdoCP_unitHi.Name = "rdoCP_unitHi"
        Me.rdoCP_unitHi.TabStop = True
        Me.rdoCP_unitHi.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        '
        'txtCP
        '
        resources.ApplyResources(Me.txtCP, "txtCP")
        Me.txtCP.Name = "txtCP"
        '
        'rdoCP_unitLo
        '
        resources.ApplyResources(Me.rdoCP_unitLo, "rdoCP_unitLo")
        Me.rdoCP_unitLo.Name = "rdoCP_unitLo"
        Me.rdoCP_unitLo.TabStop = True
        Me.rdoCP_unitLo.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Calibration01
        '
        Me.Calibration01.Controls.Add(Me.chkAltGasLEL)
        Me.Calibration01.Controls.Add(Me.grpLoLEL)
        Me.Calibration01.Controls.Add(Me.grpHiLEL)
        resources.ApplyResources(Me.Calibration01, "Calibration01")
        Me.Calibration01.Name = "Calibration01"
        Me.Calibration01.UseVisualStyleBackColor = True
        '
        'chkAltGasLEL
        '
        resources.ApplyResources(Me.chkAltGasLEL, "chkAltGasLEL")
        Me.chkAltGasLEL.Name = "chkAltGasLEL"
        Me.chkAltGasLEL.UseVisualStyleBackColor = True
        '
        'grpLoLEL
        '
        Me.grpLoLEL.Controls.Add(Me.Label19)
        Me.grpLoLEL.Controls.Add(Me.rdoSpanLo_unitHiLEL)
        Me.grpLoLEL.Controls.Add(Me.cmbLoCylinderLEL)
        Me.grpLoLEL.Controls.Add(Me.rdoSpanLo_unitLoLEL)
        Me.grpLoLEL.Controls.Add(Me.txtLoCalConcLEL)
        Me.grpLoLEL.Controls.Add(Me.Label20)
        Me.grpLoLEL.Controls.Add(Me.Label21)
        resources.ApplyResources(Me.grpLoLEL, "grpLoLEL")
        Me.grpLoLEL.Name = "grpLoLEL"
        Me.grpLoLEL.TabStop = False
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'rdoSpanLo_unitHiLEL
        '
        resources.ApplyResources(Me.rdoSpanLo_unitHiLEL, "rdoSpanLo_unitHiLEL")
        Me.rdoSpanLo_unitHiLEL.Name = "rdoSpanLo_unitHiLEL"
        Me.rdoSpanLo_unitHiLEL.TabStop = True
        Me.rdoSpanLo_unitHiLEL.UseVisualStyleBackColor = True
        '
        'cmbLoCylinderLEL
        '
        Me.cmbLoCylinderLEL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoCylinderLEL.FormattingEnabled = True
        resources.ApplyResources(Me.cmbLoCylinderLEL, "cmbLoCylinderLEL")
        Me.cmbLoCylinderLEL.Name = "cmbLoCylinderLEL"
        '
        'rdoSpanLo_unitLoLEL
        '
        resources.ApplyResources(Me.rdoSpanLo_unitLoLEL, "rdoSpanLo_unitLoLEL")
        Me.rdoSpanLo_unitLoLEL.Name = "rdoSpanLo_unitLoLEL"
        Me.rdoSpanLo_unitLoLEL.TabStop = True
        Me.rdoSpanLo_unitLoLEL.UseVisualStyleBackColor = True
        '
        'txtLoCalConcLEL
        '
        resources.ApplyResources(Me.txtLoCalConcLEL, "txtLoCalConcLEL")
        Me.txtLoCalConcLEL.Name = "txtLoCalConcLEL"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'grpHiLEL
        '
        Me.grpHiLEL.Controls.Add(Me.Label22)
        Me.grpHiLEL.Controls.Add(Me.rdoSpanHi_unitHiLEL)
        Me.grpHiLEL.Controls.Add(Me.cmbHiCylinderLEL)
        Me.grpHiLEL.Controls.Add(Me.txtHiCalConcLEL)
        Me.grpHiLEL.Controls.Add(Me.rdoSpanHi_unitLoLEL)
        Me.grpHiLEL.Controls.Add(Me.Label23)
        Me.grpHiLEL.Controls.Add(Me.Label24)
        resources.ApplyResources(Me.grpHiLEL, "grpHiLEL")
        Me.grpHiLEL.Name = "grpHiLEL"
        Me.grpHiLEL.TabStop = False
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'rdoSpanHi_unitHiLEL
        '
        resources.ApplyResources(Me.rdoSpanHi_unitHiLEL, "rdoSpanHi_unitHiLEL")
        Me.rdoSpanHi_unitHiLEL.Name = "rdoSpanHi_unitHiLEL"
        Me.rdoSpanHi_unitHiLEL.TabStop = True
        Me.rdoSpanHi_unitHiLEL.UseVisualStyleBackColor = True
        '
        'cmbHiCylinderLEL
        '
        Me.cmbHiCylinderLEL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHiCylinderLEL.FormattingEnabled = True
        resources.ApplyResources(Me.cmbHiCylinderLEL, "cmbHiCylinderLEL")
        Me.cmbHiCylinderLEL.Name = "cmbHiCylinderLEL"
        '
        'txtHiCalConcLEL
        '
        resources.ApplyResources(Me.txtHiCalConcLEL, "txtHiCalConcLEL")
        Me.txtHiCalConcLEL.Name = "txtHiCalConcLEL"
        '
        'rdoSpanHi_unitLoLEL
        '
        resources.ApplyResources(Me.rdoSpanHi_unitLoLEL, "rdoSpanHi_unitLoLEL")
        Me.rdoSpanHi_unitLoLEL.Name = "rdoSpanHi_unitLoLEL"
        Me.rdoSpanHi_unitLoLEL.TabStop = True
        Me.rdoSpanHi_unitLoLEL.UseVisualStyleBackColor = True
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Calibration02
        '
        Me.Calibration02.Controls.Add(Me.chkAltGasvol)
        Me.Calibration02.Controls.Add(Me.grpLovol)
        Me.Calibration02.Controls.Add(Me.grpHivol)
        resources.ApplyResources(Me.Calibration02, "Calibration02")
        Me.Calibration02.Name = "Calibration02"
        Me.Calibration02.UseVisualStyleBackColor = True
        '
        'chkAltGasvol
        '
        resources.ApplyResources(Me.chkAltGasvol, "chkAltGasvol")
        Me.chkAltGasvol.Name = "chkAltGasvol"
        Me.chkAltGasvol.UseVisualStyleBackColor = True
        '
        'grpLovol
        '
        Me.grpLovol.Controls.Add(Me.Label25)
        Me.grpLovol.Controls.Add(Me.rdoSpanLo_unitHivol)
        Me.grpLovol.Controls.Add(Me.cmbLoCylindervol)
        Me.grpLovol.Controls.Add(Me.rdoSpanLo_unitLovol)
        Me.grpLovol.Controls.Add(Me.txtLoCalConcvol)
        Me.grpLovol.Controls.Add(Me.Label26)
        Me.grpLovol.Controls.Add(Me.Label27)
        resources.ApplyResources(Me.grpLovol, "grpLovol")
        Me.grpLovol.Name = "grpLovol"
        Me.grpLovol.TabStop = False
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'rdoSpanLo_unitHivol
        '
        resources.ApplyResources(Me.rdoSpanLo_unitHivol, "rdoSpanLo_unitHivol")
        Me.rdoSpanLo_unitHivol.Name = "rdoSpanLo_unitHivol"
        Me.rdoSpanLo_unitHivol.TabStop = True
        Me.rdoSpanLo_unitHivol.UseVisualStyleBackColor = True
        '
        'cmbLoCylindervol
        '
        Me.cmbLoCylindervol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoCylindervol.FormattingEnabled = True
        resources.ApplyResources(Me.cmbLoCylindervol, "cmbLoCylindervol")
        Me.cmbLoCylindervol.Name = "cmbLoCylindervol"
        '
        'rdoSpanLo_unitLovol
        '
        resources.ApplyResources(Me.rdoSpanLo_unitLovol, "rdoSpanLo_unitLovol")
        Me.rdoSpanLo_unitLovol.Name = "rdoSpanLo_unitLovol"
        Me.rdoSpanLo_unitLovol.TabStop = True
        Me.rdoSpanLo_unitLovol.UseVisualStyleBackColor = True
        '
        'txtLoCalConcvol
        '
        resources.ApplyResources(Me.txtLoCalConcvol, "txtLoCalConcvol")
        Me.txtLoCalConcvol.Name = "txtLoCalConcvol"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'grpHivol
        '
        Me.grpHivol.Controls.Add(Me.Label29)
        Me.grpHivol.Controls.Add(Me.rdoSpanHi_unitHivol)
        Me.grpHivol.Controls.Add(Me.cmbHiCylindervol)
        Me.grpHivol.Controls.Add(Me.txtHiCalConcvol)
        Me.grpHivol.Controls.Add(Me.rdoSpanHi_unitLovol)
        Me.grpHivol.Controls.Add(Me.Label31)
        Me.grpHivol.Controls.Add(Me.Label33)
        resources.ApplyResources(Me.grpHivol, "grpHivol")
        Me.grpHivol.Name = "grpHivol"
        Me.grpHivol.TabStop = False
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'rdoSpanHi_unitHivol
        '
        resources.ApplyResources(Me.rdoSpanHi_unitHivol, "rdoSpanHi_unitHivol")
        Me.rdoSpanHi_unitHivol.Name = "rdoSpanHi_unitHivol"
        Me.rdoSpanHi_unitHivol.TabStop = True
        Me.rdoSpanHi_unitHivol.UseVisualStyleBackColor = True
        '
        'cmbHiCylindervol
        '
        Me.cmbHiCylindervol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHiCylindervol.FormattingEnabled = True
        resources.ApplyResources(Me.cmbHiCylindervol, "cmbHiCylindervol")
        Me.cmbHiCylindervol.Name = "cmbHiCylindervol"
        '
        'txtHiCalConcvol
        '
        resources.ApplyResources(Me.txtHiCalConcvol, "txtHiCalConcvol")
        Me.txtHiCalConcvol.Name = "txtHiCalConcvol"
        '
        'rdoSpanHi_unitLovol
        '
        resources.ApplyResources(Me.rdoSpanHi_unitLovol, "rdoSpanHi_unitLovol")
        Me.rdoSpanHi_unitLovol.Name = "rdoSpanHi_unitLovol"
        Me.rdoSpanHi_unitLovol.TabStop = True
        Me.rdoSpanHi_unitLovol.UseVisualStyleBackColor = True
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'txtType
        '
        resources.ApplyResources(Me.txtType, "txtType")
        Me.txtType.Name = "txtType"
        Me.txtType.ReadOnly = True
        '
        'chkSuppress
        '
        resources.ApplyResources(Me.chkSuppress, "chkSuppress")
        Me.chkSuppress.Name = "chkSuppress"
        Me.chkSuppress.UseVisualStyleBackColor = True
        '
        'chkFollower
        '
        resources.ApplyResources(Me.chkFollower, "chkFollower")
        Me.chkFollower.Name = "chkFollower"
        Me.chkFollower.UseVisualStyleBackColor = True
        '
        'ChEAGLE3Control
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpCh)
        Me.Name = "ChControl"
        Me.grpCh.ResumeLayout(False)
        Me.grpCh.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Alarm00.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlWarning.ResumeLayout(False)
        Me.pnlWarning.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Alarm01.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Alarm02.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Calibration00.ResumeLayout(False)
        Me.Calibration00.PerformLayout()
        Me.grpLo.ResumeLayout(False)
        Me.grpLo.PerformLayout()
        Me.grpHi.ResumeLayout(False)
        Me.grpHi.PerformLayout()
        Me.CPcalibration.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Calibration01.ResumeLayout(False)
        Me.Calibration01.PerformLayout()
        Me.grpLoLEL.ResumeLayout(False)
        Me.grpLoLEL.PerformLayout()
        Me.grpHiLEL.ResumeLayout(False)
        Me.grpHiLEL.PerformLayout()
        Me.Calibration02.ResumeLayout(False)
        Me.Calibration02.PerformLayout()
        Me.grpLovol.ResumeLayout(False)
        Me.grpLovol.PerformLayout()
        Me.grpHivol.ResumeLayout(False)
        Me.grpHivol.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpCh As System.Windows.Forms.GroupBox
    Friend WithEvents cmbHiCylinder As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtWarning As System.Windows.Forms.TextBox
    Friend WithEvents txtTWA As System.Windows.Forms.TextBox
    Friend WithEvents txtSTEL As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtAlarm As System.Windows.Forms.TextBox
    Friend WithEvents txtHiCalConc As System.Windows.Forms.TextBox
    Friend WithEvents cmbLoCylinder As System.Windows.Forms.ComboBox
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents Label120 As System.Windows.Forms.Label
    Friend WithEvents txtLoCalConc As System.Windows.Forms.TextBox
    Friend WithEvents chkSuppress As System.Windows.Forms.CheckBox
    Friend WithEvents chkFollower As System.Windows.Forms.CheckBox
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents pnlWarning As System.Windows.Forms.Panel
    Friend WithEvents rdo1stHi As System.Windows.Forms.RadioButton
    Friend WithEvents rdo1stLo As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents rdoTWAHi As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTWALo As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rdoSTELHi As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSTELLo As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rdo2ndHi As System.Windows.Forms.RadioButton
    Friend WithEvents rdo2ndLo As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSpanHi_unitHi As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSpanHi_unitLo As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSpanLo_unitHi As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSpanLo_unitLo As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Alarm00 As System.Windows.Forms.TabPage
    Friend WithEvents Calibration00 As System.Windows.Forms.TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rdoL_H As System.Windows.Forms.RadioButton
    Friend WithEvents rdoL_LL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoH_HH As System.Windows.Forms.RadioButton
    Friend WithEvents grpLo As System.Windows.Forms.GroupBox
    Friend WithEvents grpHi As System.Windows.Forms.GroupBox
    Friend WithEvents cmbLK As System.Windows.Forms.ComboBox
    Friend WithEvents chkAltGas As System.Windows.Forms.CheckBox
    Friend WithEvents lblTWA As System.Windows.Forms.Label
    Friend WithEvents lblSTEL As System.Windows.Forms.Label
    Friend WithEvents lbl2nd As System.Windows.Forms.Label
    Friend WithEvents lbl1st As System.Windows.Forms.Label
    Friend WithEvents lblSpanLo As System.Windows.Forms.Label
    Friend WithEvents lblSpanHi As System.Windows.Forms.Label
    Friend WithEvents CPcalibration As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCP As System.Windows.Forms.Label
    Friend WithEvents rdoCP_unitHi As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtCP As System.Windows.Forms.TextBox
    Friend WithEvents rdoCP_unitLo As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Alarm01 As System.Windows.Forms.TabPage
    Friend WithEvents Alarm02 As System.Windows.Forms.TabPage
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents rdoL_HLEL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoL_LLLEL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoH_HHLEL As System.Windows.Forms.RadioButton
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents rdo1stHiLEL As System.Windows.Forms.RadioButton
    Friend WithEvents txtWarningLEL As System.Windows.Forms.TextBox
    Friend WithEvents rdo1stLoLEL As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rdoTWAHiLEL As System.Windows.Forms.RadioButton
    Friend WithEvents txtTWALEL As System.Windows.Forms.TextBox
    Friend WithEvents rdoTWALoLEL As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents rdoSTELHiLEL As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSTELLEL As System.Windows.Forms.TextBox
    Friend WithEvents rdoSTELLoLEL As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents rdo2ndHiLEL As System.Windows.Forms.RadioButton
    Friend WithEvents txtAlarmLEL As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rdo2ndLoLEL As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents rdoL_Hvol As System.Windows.Forms.RadioButton
    Friend WithEvents rdoL_LLvol As System.Windows.Forms.RadioButton
    Friend WithEvents rdoH_HHvol As System.Windows.Forms.RadioButton
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents rdo1stHivol As System.Windows.Forms.RadioButton
    Friend WithEvents txtWarningvol As System.Windows.Forms.TextBox
    Friend WithEvents rdo1stLovol As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents rdoTWAHivol As System.Windows.Forms.RadioButton
    Friend WithEvents txtTWAvol As System.Windows.Forms.TextBox
    Friend WithEvents rdoTWALovol As System.Windows.Forms.RadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents rdoSTELHivol As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtSTELvol As System.Windows.Forms.TextBox
    Friend WithEvents rdoSTELLovol As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents rdo2ndHivol As System.Windows.Forms.RadioButton
    Friend WithEvents txtAlarmvol As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents rdo2ndLovol As System.Windows.Forms.RadioButton
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Calibration01 As System.Windows.Forms.TabPage
    Friend WithEvents Calibration02 As System.Windows.Forms.TabPage
    Friend WithEvents chkAltGasLEL As System.Windows.Forms.CheckBox
    Friend WithEvents grpLoLEL As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents rdoSpanLo_unitHiLEL As System.Windows.Forms.RadioButton
    Friend WithEvents cmbLoCylinderLEL As System.Windows.Forms.ComboBox
    Friend WithEvents rdoSpanLo_unitLoLEL As System.Windows.Forms.RadioButton
    Friend WithEvents txtLoCalConcLEL As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents grpHiLEL As System.Windows.Forms.GroupBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents rdoSpanHi_unitHiLEL As System.Windows.Forms.RadioButton
    Friend WithEvents cmbHiCylinderLEL As System.Windows.Forms.ComboBox
    Friend WithEvents txtHiCalConcLEL As System.Windows.Forms.TextBox
    Friend WithEvents rdoSpanHi_unitLoLEL As System.Windows.Forms.RadioButton
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents chkAltGasvol As System.Windows.Forms.CheckBox
    Friend WithEvents grpLovol As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents rdoSpanLo_unitHivol As System.Windows.Forms.RadioButton
    Friend WithEvents cmbLoCylindervol As System.Windows.Forms.ComboBox
    Friend WithEvents rdoSpanLo_unitLovol As System.Windows.Forms.RadioButton
    Friend WithEvents txtLoCalConcvol As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents grpHivol As System.Windows.Forms.GroupBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents rdoSpanHi_unitHivol As System.Windows.Forms.RadioButton
    Friend WithEvents cmbHiCylindervol As System.Windows.Forms.ComboBox
    Friend WithEvents txtHiCalConcvol As System.Windows.Forms.TextBox
    Friend WithEvents rdoSpanHi_unitLovol As System.Windows.Forms.RadioButton
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label

End Class
