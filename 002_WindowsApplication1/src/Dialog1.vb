Option Compare Text
''' <summary>
''' Lists each class group with its number of races. The hidden column 0 keeps the group index.
''' </summary>
Public Class Dialog1

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cancel_Button.Text = trans("Annuler")
        ' calcul le nombre de groupes
        Dim nbGroupes As Integer
        ' Group 0 is assumed to exist. The loop stops at the first group with an empty slot 0, or
        ' leaves nbGroupes at 10 when every group is filled.
        For nbGroupes = 1 To NM_GROUPES - 1
            If groupeClasses(nbGroupes, 0) = Nothing Then
                Exit For
            End If
        Next

        remplirdatagrid(nbGroupes) ' envoie le nb de groupes à la routine qui rempli le grid

    End Sub
    Public Sub remplirdatagrid(ByVal nbGroupes As Integer)
        Dim i, j As Integer
        Dim row As Object()
        DataGridView1.Rows.Clear() ' vidange du grid
        ' mise en place des colonnes      
        With DataGridView1
            .ColumnCount = 3
            .Columns(0).Name = trans("Num")
            .Columns(1).Name = trans("Classe")
            .Columns(1).Width = 150
            .Columns(2).Name = trans("NbMan")
            .Columns(2).Width = 80
            .Columns(0).Visible = False ' cache la colonne 0
        End With
        ' remplissage
        For i = 0 To nbGroupes - 1 ' on revient à la base 0
            ' on compte le nombre de manches pour ce groupe
            For j = 0 To NM_MANCHES - 1
                ' On exit, j is the index of the first empty race, or 20 when every race is
                ' filled.
                If pointageManche(0, j, i) = Nothing Then
                    Exit For
                End If
            Next

            ' All ten slots are joined, empty ones included. With races 0 to 2 recorded, j is 3
            ' and the grid shows 3.
            row = New Object() {i, groupeClasses(i, 0) & "  " & groupeClasses(i, 1) & "  " & groupeClasses(i, 2) _
                                & "  " & groupeClasses(i, 3) & "  " & groupeClasses(i, 4) _
                                & "  " & groupeClasses(i, 5) & "  " & groupeClasses(i, 6) _
                                & "  " & groupeClasses(i, 7) & "  " & groupeClasses(i, 8) _
                                & "  " & groupeClasses(i, 9), j} ' j vaut le nb de manches
            DataGridView1.Rows.Add(row)

        Next

        Application.DoEvents()

    End Sub

End Class
