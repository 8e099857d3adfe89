' Declares types nested in frmMain: a status enumeration running from -1 to 10, a four-member
' position enumeration, and two private data structures.
Option Explicit On
Option Strict On
Imports DockingE2.General
Imports System.Management
Imports DockingE2.Common

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'SDM Status
    Public Enum EnumStatus
        POWER_OFF = -1   '未接続  :Init
        RESET = 0        '初期化中:RESETシーケンス中
        STANDBY = 1
        POLLING_STOPPED = 2  'CDA未検出
        BUMP = 3    '校正中:Bump or BumpKnob(BumpCheck) or Concentricity (DEV)
        CALIBRATION = 4
        DOWNLOAD = 5
        CANCEL = 6
        CLEARLOG = 7
        DISCHARGE = 8
        ALARM_CHECK = 9
        AUTOCAL = 10
        ''' <summary>
        ''' BUMPTEST is only an alias for the value 3, so a status set to it cannot be told apart
        ''' from BUMP, and converting 3 to a name may give either name.
        ''' </summary>
        BUMPTEST = BUMP
    End Enum

    'Check sub structure
    Public Enum EnumSubStrPos
        ''' <summary>
        ''' With no explicit values, these members number 0 to 3 in declaration order.
        ''' </summary>
        MAGNET
        CHANGE
        LEVER
        COVER
    End Enum

    '退避
    Private Structure PrintAttr
        ''' <summary>
        ''' Pairs a width with the string format used alongside it.
        ''' </summary>
        Public Width As Single
        Public StrFormat As StringFormat
    End Structure

    Private Structure StructureSolenoidInfo
        Public name As String
        Public solenoidNo As Integer
        Public gasBitNum As Long
        Public open As Integer
        Public experation As DateTime
        Public concentration() As Single
    End Structure
End Class
