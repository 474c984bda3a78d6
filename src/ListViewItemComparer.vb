Option Strict Off
Option Explicit On

''' <summary>
''' Orders ListViewItems by the text of SubItems(Column), read as ColumnModes(Column) says
''' (a string when the column has no mode), in Order.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Public Enum ComparerMode
        [String] = 0
        [Integer] = 1
        DateTime = 2
    End Enum

    Public Column As Integer = 0
    Public Order As SortOrder = SortOrder.Ascending
    Public ColumnModes() As ComparerMode

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' SortOrder.None makes every pair compare equal, so the sort gets no ordering from this
        ' comparer.
        If Order = SortOrder.None Then Return 0
        Dim strX As String = CType(x, ListViewItem).SubItems(Column).Text
        Dim strY As String = CType(y, ListViewItem).SubItems(Column).Text
        Dim mode As ComparerMode = ComparerMode.String
        ' A column past the end of ColumnModes, or no ColumnModes at all, is compared as text.
        If ColumnModes IsNot Nothing AndAlso Column < ColumnModes.Length Then mode = ColumnModes(Column)

        Dim intResult As Integer
        Select Case mode
            Case ComparerMode.Integer
                ' Val reads only a leading number, so "12abc" counts as 12 and "abc" as 0.
                intResult = Val(strX).CompareTo(Val(strY))
            Case ComparerMode.DateTime
                ' CDate throws when either text is not a date, empty text included.
                intResult = Date.Compare(CDate(strX), CDate(strY))
            Case Else
                intResult = String.Compare(strX, strY)
        End Select
        ' Negating the result reverses every comparison, so Descending needs no separate branch.
        If Order = SortOrder.Descending Then intResult = -intResult
        Return intResult
    End Function
End Class
