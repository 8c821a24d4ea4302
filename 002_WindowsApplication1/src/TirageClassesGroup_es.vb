' Builds the GroupeClassDepart table of class groups from the list boxes on the
' groupertirageclasses form, where list box 0 holds classes that belong to no group and list boxes
' 1 to 5 hold the groups. valider first sends any class left alone in a group back to list 0, then
' copies each group of two or more classes into its own row. Next it closes the gaps left by empty
' groups so the filled rows come first. Finally it gives each class from list 0 a row of its own
' after the last group. Option Compare Text makes the module's string comparisons
' case-insensitive.
Option Compare Text

Module TirageClassesGroupées

    ''' <summary>
    ''' The row index is a group and the column index is a class within that group; both run from 0
    ''' to 10. A row whose column 0 is Nothing counts as an empty group.
    ''' </summary>
    Public GroupeClassDepart(10, 10) As String

    Sub valider()

        Dim x, y, z, w As Integer

        'tout d'abord on oublie le tableau des groupes
        ReDim GroupeClassDepart(10, 10)

        'ensuite, on repousse à gauche mes classes qui sont seules dans leur groupe respectif
        If groupertirageclasses.listgroupeclassdepart1.Items.Count = 1 Then
            ' A group of one is not kept as a group: its class joins the isolated classes in list
            ' 0, so it is later placed in a row by itself.
            groupertirageclasses.listgroupeclassdepart0.Items.Add(groupertirageclasses.listgroupeclassdepart1.Items(0))
            groupertirageclasses.listgroupeclassdepart1.Items.Remove(groupertirageclasses.listgroupeclassdepart1.Items(0))
        End If
        If groupertirageclasses.listgroupeclassdepart2.Items.Count = 1 Then
            groupertirageclasses.listgroupeclassdepart0.Items.Add(groupertirageclasses.listgroupeclassdepart2.Items(0))
            groupertirageclasses.listgroupeclassdepart2.Items.Remove(groupertirageclasses.listgroupeclassdepart2.Items(0))
        End If
        If groupertirageclasses.listgroupeclassdepart3.Items.Count = 1 Then
            groupertirageclasses.listgroupeclassdepart0.Items.Add(groupertirageclasses.listgroupeclassdepart3.Items(0))
            groupertirageclasses.listgroupeclassdepart3.Items.Remove(groupertirageclasses.listgroupeclassdepart3.Items(0))
        End If
        If groupertirageclasses.listgroupeclassdepart4.Items.Count = 1 Then
            groupertirageclasses.listgroupeclassdepart0.Items.Add(groupertirageclasses.listgroupeclassdepart4.Items(0))
            groupertirageclasses.listgroupeclassdepart4.Items.Remove(groupertirageclasses.listgroupeclassdepart4.Items(0))
        End If
        If groupertirageclasses.listgroupeclassdepart5.Items.Count = 1 Then
            groupertirageclasses.listgroupeclassdepart0.Items.Add(groupertirageclasses.listgroupeclassdepart5.Items(0))
            groupertirageclasses.listgroupeclassdepart5.Items.Remove(groupertirageclasses.listgroupeclassdepart5.Items(0))
        End If

        'Alimente GroupeClassDepart()
        If groupertirageclasses.listgroupeclassdepart1.Items.Count > 1 Then
            ' Only groups of two or more are copied, list box n going to row n-1 with one class
            ' per column. After the moves above, each of these lists holds either no item or at
            ' least two.
            For x = 0 To groupertirageclasses.listgroupeclassdepart1.Items.Count - 1
                GroupeClassDepart(0, x) = groupertirageclasses.listgroupeclassdepart1.Items(x)
            Next x
        End If
        If groupertirageclasses.listgroupeclassdepart2.Items.Count > 1 Then
            For x = 0 To groupertirageclasses.listgroupeclassdepart2.Items.Count - 1
                GroupeClassDepart(1, x) = groupertirageclasses.listgroupeclassdepart2.Items(x)
            Next x
        End If
        If groupertirageclasses.listgroupeclassdepart3.Items.Count > 1 Then
            For x = 0 To groupertirageclasses.listgroupeclassdepart3.Items.Count - 1
                GroupeClassDepart(2, x) = groupertirageclasses.listgroupeclassdepart3.Items(x)
            Next x
        End If
        If groupertirageclasses.listgroupeclassdepart4.Items.Count > 1 Then
            For x = 0 To groupertirageclasses.listgroupeclassdepart4.Items.Count - 1
                GroupeClassDepart(3, x) = groupertirageclasses.listgroupeclassdepart4.Items(x)
            Next x
        End If
        If groupertirageclasses.listgroupeclassdepart5.Items.Count > 1 Then
            For x = 0 To groupertirageclasses.listgroupeclassdepart5.Items.Count - 1
                GroupeClassDepart(4, x) = groupertirageclasses.listgroupeclassdepart5.Items(x)
            Next x
        End If

        'remonte les groupes 
        For z = 1 To 4
            ' Each pass pulls the next row up into every empty row, so a filled row climbs one
            ' place per pass, and four passes lift row 4 to row 0. Example: rows 0 and 3 filled;
            ' pass 1 moves row 3 to row 2, and pass 2 moves it to row 1.
            For w = 0 To 9
                If GroupeClassDepart(w, 0) = Nothing Then
                    'on remonte toutes les cases du tableau
                    For y = 0 To 9
                        ' w+1 is at most 10, the last row of the table, which is never filled, so
                        ' the last shift only copies an empty row.
                        GroupeClassDepart(w, y) = GroupeClassDepart(w + 1, y)
                        GroupeClassDepart(w + 1, y) = Nothing
                    Next y
                    Application.DoEvents()
                End If
            Next w
        Next z

        'trouve le premier groupe vide = numéro de ligne
        For w = 0 To 9
            ' If every row from 0 to 9 is filled, w ends at 10, and the placing loop below does
            ' not run.
            If GroupeClassDepart(w, 0) = Nothing Then Exit For
        Next w

        'si listgroupeclassdepart0 est vide, on a finit car aucune classe n'est isolée
        If groupertirageclasses.listgroupeclassdepart0.Items.Count = 0 Then Exit Sub

        'sinon on ajoute les classes isolées dans dernier groupe

        If groupertirageclasses.listgroupeclassdepart0.Items.Count > 0 Then
            ' Each isolated class gets its own row, using column 0 only, starting at the first
            ' empty row w. Here z indexes list 0, and the loop stops after its last item or after
            ' row 9. Example: groups fill rows 0 and 1 and list 0 holds three classes, so they go
            ' to rows 2, 3 and 4. The items are not removed from list 0.
            z = 0
            For y = w To 9
                GroupeClassDepart(y, 0) = groupertirageclasses.listgroupeclassdepart0.Items(z)
                If z >= groupertirageclasses.listgroupeclassdepart0.Items.Count - 1 Then Exit For
                z = z + 1
            Next y
        End If

    End Sub
End Module
