''' <summary>
''' How clsSort compares a column: as text, or as the dates the lists show.
''' </summary>
Public Enum CompType
    csString = 1
    csDate = 2
End Enum

''' <summary>
''' Sorts ListView items by the text of one column. AltSort sorts the other way. Kept with a
''' form's settings by clsSR, so it is serializable.
''' </summary>
<Serializable()> Public Class clsSort : Implements IComparer
    Public Column As Integer
    Public SortType As CompType = CompType.csString
    Public AltSort As Boolean

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim sX As String = CellText(x), sY As String = CellText(y)
        Dim iRes As Integer
        Dim dX, dY As Date
        If SortType = CompType.csDate Then
            Dim bX As Boolean = Date.TryParseExact(sX, sTFmt & " " & sDFmt, Nothing, Globalization.DateTimeStyles.None, dX)
            Dim bY As Boolean = Date.TryParseExact(sY, sTFmt & " " & sDFmt, Nothing, Globalization.DateTimeStyles.None, dY)
            ' A text such as "On Demand" or "Never" sorts after the dates.
            If bX And bY Then
                iRes = Date.Compare(dX, dY)
            ElseIf bX Or bY Then
                iRes = IIf(bX, -1, 1)
            Else
                iRes = String.Compare(sX, sY, True)
            End If
        Else
            iRes = String.Compare(sX, sY, True)
        End If
        Return IIf(AltSort, -iRes, iRes)
    End Function

    Private Function CellText(ByVal itm As ListViewItem) As String
        If Column < itm.SubItems.Count Then Return itm.SubItems(Column).Text
        Return ""
    End Function
End Class
