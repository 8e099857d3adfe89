Partial Public Class NineK
    Inherits BaseDevice

    ''' <summary>
    ''' Each of these overrides hands the connection straight to the matching Write method and adds
    ''' no checks, transaction or error handling.
    ''' </summary>
    Public Overrides Sub InsertLastCalHist(ByVal logOleDB As General.OleDbCon)
        WriteLastCalHist(logOleDB)
    End Sub

    Public Overrides Sub UpdatePortCal(ByVal logOleDB As General.OleDbCon)
        WritePortCal(logOleDB)
    End Sub

    Public Overrides Sub UpdatePortBump(ByVal logOleDB As General.OleDbCon)
        WritePortBump(logOleDB)
    End Sub

End Class
