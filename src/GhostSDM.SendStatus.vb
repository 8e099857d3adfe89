Partial Public Class GhostSDM
    Inherits BaseCradle

    ''' <summary>
    ''' Success code of SendCommand, compared before each reply check in MakeCmdStrAndSendCmdStr.
    ''' </summary>
    Private Const STB_OK As Integer = 0

End Class
