Namespace My.Resources

    ''' <summary>The message catalogue (DockingE2.General.AppMessage) under the My.Resources name that the designers use.</summary>
    Friend Class General_AppMessage
        Inherits Global.DockingE2.General_AppMessage
    End Class

End Namespace
