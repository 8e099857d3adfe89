Option Explicit On

Namespace General

    ''' <summary>
    ''' The ListView column sorter of the main window and the log browser. Sorter sets the column,
    ''' the direction and the kind of comparison and returns the comparer for ListViewItemSorter;
    ''' Item(column) tells whether that column is the one sorted, ascending, so a second click on
    ''' a column header reverses it.
    ''' </summary>
    Public Class Comparer
        Implements IComparer

        Public Enum SortType
            ByString = 0
            ByDecimal = 1
            ByDateTime = 2
        End Enum

        Public Enum SortOrder
            Ascending = 0
            Descending = 1
        End Enum

        ''' <summary>How the sorted column's texts are compared.</summary>
        Public ColType As SortType = SortType.ByString

        Private m_Column As Integer = 0
        Private m_Ascending As Boolean = False

        ''' <summary>True when the list is sorted on this column in ascending order.</summary>
        Default Public ReadOnly Property Item(ByVal column As Integer) As Boolean
            Get
                Return column = m_Column AndAlso m_Ascending
            End Get
        End Property

        Public Function Sorter(ByVal column As Integer, ByVal ascending As Boolean, Optional ByVal kind As SortType = SortType.ByString) As IComparer
            m_Column = column
            m_Ascending = ascending
            ColType = kind
            Return Me
        End Function

        Public Function Sorter(ByVal column As Integer, ByVal order As SortOrder, Optional ByVal kind As SortType = SortType.ByString) As IComparer
            Return Sorter(column, order = SortOrder.Ascending, kind)
        End Function

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim textX As String = ColumnText(x)
            Dim textY As String = ColumnText(y)
            Dim result As Integer
            Select Case ColType
                Case SortType.ByDecimal
                    If IsNumeric(textX) AndAlso IsNumeric(textY) Then
                        result = Decimal.Compare(CDec(textX), CDec(textY))
                    Else
                        result = String.Compare(textX, textY)
                    End If
                Case SortType.ByDateTime
                    If IsDate(textX) AndAlso IsDate(textY) Then
                        result = Date.Compare(CDate(textX), CDate(textY))
                    Else
                        result = String.Compare(textX, textY)
                    End If
                Case Else
                    result = String.Compare(textX, textY)
            End Select
            If Not m_Ascending Then
                result = -result
            End If
            Return result
        End Function

        Private Function ColumnText(ByVal item As Object) As String
            Dim lvi As ListViewItem = CType(item, ListViewItem)
            If m_Column < lvi.SubItems.Count Then
                Return lvi.SubItems(m_Column).Text
            End If
            Return ""
        End Function

    End Class

End Namespace
