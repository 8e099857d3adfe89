Option Explicit On

Namespace General

    ''' <summary>
    ''' The message and string catalogue: the texts of the resources "DockingE2.General.AppMessage"
    ''' in the UI culture, looked up by key (MessageNNN, StringNNN, ...).
    ''' </summary>
    Public Class AppMessage

        ''' <summary>The log-list mode a message is written with.</summary>
        Public Enum EnumMessageType
            ERR = 1
        End Enum

        Public Function GetMessage(ByVal key As String) As String
            Return General_AppMessage.ResourceManager.GetString(key, General_AppMessage.Culture)
        End Function

    End Class

End Namespace
