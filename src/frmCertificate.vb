' A Windows Forms form made of a large set of text boxes, with no logic in the shown code apart
' from construction and disposal. The boxes are grouped by a per-gas naming scheme for gases 1 to
' 6: zero fields with apply, before, after and result suffixes, span before, after and result
' fields, alarm fields, and 1st, 2nd and 3rd fields. A further group covers user, station, model,
' manufacturer and serial. Two private fields hold a calibration date and an integer form type.
' These fields start at their language defaults because the constructor only calls
' InitializeComponent.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCertificate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only InitializeComponent runs here, so after construction m_CalDate is still DateTime's
    ''' default value (midnight, 1 January of year 1) and m_fromType is zero until other code sets
    ''' them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws, so the form's own resources are still released in that case.
        Try
            ' Managed components are released only when disposing is True, which is the path taken
            ' by an explicit Dispose call; the finalizer path passes False and must not touch
            ' other managed objects. The Nothing check covers a form whose container was never
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form releases its own resources here, including its window handle, so this
            ' call has to stay in the Finally block.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared Friend WithEvents, which lets Handles clauses bind event handlers
    ''' to it and lets other code in the same assembly read or write its text directly.
    ''' </summary>
    Friend WithEvents txtGas1After As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1Before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4span_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3span_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2span_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1span_result As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The txtzero_ boxes carry the same apply, before, after and result suffixes as the per-gas
    ''' zero boxes below, but they have no gas number.
    ''' </summary>
    Friend WithEvents txtzero_result As System.Windows.Forms.TextBox
    Friend WithEvents txtzero_after As System.Windows.Forms.TextBox
    Friend WithEvents txtzero_before As System.Windows.Forms.TextBox
    Friend WithEvents txtzero_apply As System.Windows.Forms.TextBox
    Friend WithEvents txtGASzero As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4Zero As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3Zero As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2Zero As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1Zero As System.Windows.Forms.TextBox
    Friend WithEvents txtbuzzer_val As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4Zero_apply As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3Zero_apply As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2Zero_apply As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4Zero_before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3Zero_before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2Zero_before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1Zero_before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1Zero_apply As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4Zero_after As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3Zero_after As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2Zero_after As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4Zero_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3Zero_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2Zero_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1Zero_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1Zero_after As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Each gas from 1 to 6 has a _1st, _2nd and _3rd box; txt1st, txt2nd and txt3rd use the same
    ''' suffixes without a gas number.
    ''' </summary>
    Friend WithEvents txtGas4_1st As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3_1st As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2_1st As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1_1st As System.Windows.Forms.TextBox
    Friend WithEvents txt1st As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2_2nd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1_3rd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1_2nd As System.Windows.Forms.TextBox
    Friend WithEvents txt3rd As System.Windows.Forms.TextBox
    Friend WithEvents txt2nd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4_2nd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3_2nd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas4_3rd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3_3rd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2_3rd As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The alarm boxes follow the same pattern: one per numbered gas, plus txtGASalarm and txtAlarm
    ''' without a gas number.
    ''' </summary>
    Friend WithEvents txtGas4alarm As System.Windows.Forms.TextBox
    Friend WithEvents txtGas3alarm As System.Windows.Forms.TextBox
    Friend WithEvents txtGas2alarm As System.Windows.Forms.TextBox
    Friend WithEvents txtGas1alarm As System.Windows.Forms.TextBox
    Friend WithEvents txtGASalarm As System.Windows.Forms.TextBox
    Friend WithEvents txtAlarm As System.Windows.Forms.TextBox
    Friend WithEvents txtOverallResult_val As System.Windows.Forms.TextBox
    Friend WithEvents txtModel As System.Windows.Forms.TextBox
    Friend WithEvents txtManufacturer As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents txtStation As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Each identity box such as txtUser, txtStation, txtModel, txtManufacturer and txtSerial has a
    ''' counterpart with a _val suffix and the same stem.
    ''' </summary>
    Friend WithEvents txtUser_val As System.Windows.Forms.TextBox
    Friend WithEvents txtStation_val As System.Windows.Forms.TextBox
    Friend WithEvents txtModel_val As System.Windows.Forms.TextBox
    Friend WithEvents txtManufacturer_val As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial_val As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Gases 5 and 6 are declared here as a separate block with the same suffixes used for gases 1
    ''' to 4 above. Adding or renaming a suffix for one gas therefore means repeating the change for
    ''' all six.
    ''' </summary>
    Friend WithEvents txtGas6_1st As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5_1st As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6_2nd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5_2nd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6_3rd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5_3rd As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6alarm As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5alarm As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6 As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5 As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Range As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Range As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Cons As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Cons As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6After As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5After As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6span_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5span_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Zero As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Zero As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Zero_apply As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Zero_apply As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Zero_before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Zero_before As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Zero_after As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Zero_after As System.Windows.Forms.TextBox
    Friend WithEvents txtGas6Zero_result As System.Windows.Forms.TextBox
    Friend WithEvents txtGas5Zero_result As System.Windows.Forms.TextBox

    ''' <summary>
    ''' DateTime is a value type, so this field is never Nothing; code that reads it has to treat
    ''' the default value as "not set".
    ''' </summary>
    Private m_CalDate As DateTime
    ''' <summary>
    ''' This field is zero unless other code of the class assigns it, since nothing in the shown
    ''' code writes to it.
    ''' </summary>
    Private m_fromType As Integer
End Class
