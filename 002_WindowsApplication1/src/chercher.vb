' Rebuilds the Inscriptions grid as a filtered list of entrants. It sets up eight columns, with
' the first one (holding inscrits column 0) hidden, turns six form fields into prefix patterns,
' adds each entrant whose columns 1 to 6 all match, and shades alternate rows.
Option Compare Text
Module chercher
    Public Sub rechercher()
        Inscriptions.DataGridView1.Rows.Clear()

        With Inscriptions.DataGridView1
            .ColumnCount = 8
            .Columns(0).Name = trans("NumEnr")
            .Columns(1).Name = trans("Nom")
            .Columns(1).Width = 150
            .Columns(2).Name = trans("Prenom")
            .Columns(3).Name = trans("Classe")
            .Columns(3).Width = 80
            .Columns(4).Name = trans("Categorie")
            .Columns(4).Width = 80
            .Columns(5).Name = trans("Num")
            .Columns(5).Width = 60
            .Columns(6).Name = trans("Club")
            .Columns(6).Width = 180
            .Columns(7).Name = trans("PlacesDepart")
            .Columns(7).Width = 90
            .Columns(0).Visible = False
        End With
        Inscriptions.DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter

        Dim nbInscrits, [type], entree, Categ, Club, Passage As String
        With Inscriptions
            ' Appending * makes each field a case-insensitive prefix pattern under Option Compare
            ' Text; an empty field becomes * and matches anything, while typed ?, # or [ ] keep
            ' their Like meaning.
            nbInscrits = .TextBox1.Text + "*"
            entree = .TextBox2.Text + "*"
            [type] = .ComboBox4.Text + "*"
            Categ = .ComboBox1.Text + "*"
            Club = .TextBox3.Text + "*"
            Passage = .ComboBox3.Text + "*"
        End With

        ' Qualified with declarations because the local nbInscrits above shadows the module count.
        For i = 1 To declarations.nbInscrits
            If inscrits(1, i) Like nbInscrits And inscrits(2, i) Like entree And inscrits(3, i) Like [type] And inscrits(4, i) Like Categ And inscrits(5, i) Like Club And inscrits(6, i) Like Passage Then
                ' Grid column 7 receives inscrits column 8; column 7 is not shown.
                Dim row1 As Object() = New Object() {inscrits(0, i), inscrits(1, i), inscrits(2, i), inscrits(3, i), inscrits(4, i), inscrits(5, i), inscrits(6, i), inscrits(8, i)}
                Dim ligne As New DataGridViewRow : ligne.CreateCells(Inscriptions.DataGridView1, row1) : Inscriptions.DataGridView1.Rows.Add(ligne)
            End If
        Next
        Application.DoEvents()

        Dim longueur As Integer = Inscriptions.DataGridView1.RowCount - 1
        ' Even rows (0, 2, 4, and so on) get Azure in columns 1 to 7; the hidden column 0 is
        ' skipped.
        For v = 0 To longueur
            If v Mod 2 = 0 Then
                For j = 1 To 7
                    Inscriptions.DataGridView1.Item(j, v).Style.BackColor = Color.Azure
                Next
            End If
        Next
        Application.DoEvents()
    End Sub
End Module
