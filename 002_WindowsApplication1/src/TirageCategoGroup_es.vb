' Builds a table of category groups from the five grouping list boxes on the groupercategories
' form, with one group per row and one category per column. valider first moves any list holding a
' single category back into listcatego0, because one category alone is not a group. It then copies
' each remaining list into its own row and shifts the rows up so that the empty ones collect at
' the bottom. Finally, each category in listcatego0 gets its own single-cell row after the last
' group.
Option Compare Text
Module TirageCategoGroupées
    ''' <summary>
    ''' This is the result table that valider fills: rows are groups, and columns are the categories
    ''' in each group. Both indices run from 0 to 10.
    ''' </summary>
    Public groupecategories(10, 10) As String
    Public Sub valider()
        Dim colo As Integer
        Dim colon As Integer
        Dim dx As Integer
        Dim cou As Integer
        ' Clearing the table here means each call starts with every cell empty, so no rows are
        ' left over from an earlier call.
        ReDim groupecategories(10, 10)
        ' A list with exactly one item gives up that item to listcatego0, and the list is then
        ' emptied.
        If groupercategories.listcatego1.Items.Count = 1 Then Call groupercategories.listcatego0.Items.Add(groupercategories.listcatego1.Items(0)) : groupercategories.listcatego1.Items.Remove(groupercategories.listcatego1.Items(0))
        If groupercategories.listcatego2.Items.Count = 1 Then Call groupercategories.listcatego0.Items.Add(groupercategories.listcatego2.Items(0)) : groupercategories.listcatego2.Items.Remove(groupercategories.listcatego2.Items(0))
        If groupercategories.listcatego3.Items.Count = 1 Then Call groupercategories.listcatego0.Items.Add(groupercategories.listcatego3.Items(0)) : groupercategories.listcatego3.Items.Remove(groupercategories.listcatego3.Items(0))
        If groupercategories.listcatego4.Items.Count = 1 Then Call groupercategories.listcatego0.Items.Add(groupercategories.listcatego4.Items(0)) : groupercategories.listcatego4.Items.Remove(groupercategories.listcatego4.Items(0))
        If groupercategories.listcatego5.Items.Count = 1 Then Call groupercategories.listcatego0.Items.Add(groupercategories.listcatego5.Items(0)) : groupercategories.listcatego5.Items.Remove(groupercategories.listcatego5.Items(0))
        ' Lists 1 to 5 map to rows 0 to 4, and the items keep their list order.
        If groupercategories.listcatego1.Items.Count > 1 Then For colo = 0 To groupercategories.listcatego1.Items.Count - 1 : groupecategories(0, colo) = groupercategories.listcatego1.Items(colo) : Next
        If groupercategories.listcatego2.Items.Count > 1 Then For colo = 0 To groupercategories.listcatego2.Items.Count - 1 : groupecategories(1, colo) = groupercategories.listcatego2.Items(colo) : Next
        If groupercategories.listcatego3.Items.Count > 1 Then For colo = 0 To groupercategories.listcatego3.Items.Count - 1 : groupecategories(2, colo) = groupercategories.listcatego3.Items(colo) : Next
        If groupercategories.listcatego4.Items.Count > 1 Then For colo = 0 To groupercategories.listcatego4.Items.Count - 1 : groupecategories(3, colo) = groupercategories.listcatego4.Items(colo) : Next
        If groupercategories.listcatego5.Items.Count > 1 Then For colo = 0 To groupercategories.listcatego5.Items.Count - 1 : groupecategories(4, colo) = groupercategories.listcatego5.Items(colo) : Next
        ' Each pass pulls the row below up into any row whose first cell is empty. Ten passes are
        ' enough to close every gap. For example, if rows 0 and 2 are filled and row 1 is empty,
        ' row 2 moves up to row 1.
        For cou = 1 To 10
            For colo = 0 To 9
                If groupecategories(colo, 0) = Nothing Then
                    For colon = 0 To 9
                        groupecategories(colo, colon) = groupecategories(colo + 1, colon)
                        groupecategories(colo + 1, colon) = Nothing
                    Next
                    Application.DoEvents()
                End If
            Next
        Next
        ' The loop stops at the first empty row. If rows 0 to 9 are all filled, colo ends at 10,
        ' and the loop below does not run.
        For colo = 0 To 9
            If groupecategories(colo, 0) = Nothing Then Exit For
        Next
        If groupercategories.listcatego0.Items.Count = 0 Then Exit Sub
        If groupercategories.listcatego0.Items.Count > 0 Then
            dx = 0
            ' Each ungrouped category fills column 0 of the next free row. The loop stops once the
            ' list runs out or row 9 is filled.
            For cou = colo To 9
                groupecategories(cou, 0) = groupercategories.listcatego0.Items(dx)
                If dx >= groupercategories.listcatego0.Items.Count - 1 Then Exit For
                dx = dx + 1
            Next
        End If
    End Sub
End Module
