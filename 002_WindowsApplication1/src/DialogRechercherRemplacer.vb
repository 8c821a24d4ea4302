''' <summary>
''' Search and replace on one column of inscrits (3 class, 4 category, 6 club): the user picks a
''' value in the list and types its replacement; every entrant holding it is changed, each with its
''' own "remplace" undo record in the layout modifierlacellule writes.
''' </summary>
Public Class DialogRechercherRemplacer
    Private colonne As Integer

    ''' <summary>
    ''' Fills the list with the distinct values of column col among entrants 1 to 250.
    ''' </summary>
    Public Sub RemplirListe(ByVal col As Integer)
        Dim i As Integer
        colonne = col
        ListBox1.Items.Clear()
        TextBox1.Clear()
        For i = 1 To 250
            If inscrits(col, i) <> "" AndAlso Not ListBox1.Items.Contains(inscrits(col, i)) Then ListBox1.Items.Add(inscrits(col, i))
        Next
    End Sub

    Private Sub DialogRechercherRemplacer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cancel_Button.Text = trans("Annuler")
        Label1.Text = trans("CliqLin")
        Label2.Text = trans("Remplacer") & " " & trans("par")
        Me.Text = trans("RechRemplCol")
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ListBox1.SelectedIndex = -1 Or TextBox1.Text = "" Then
            Beep()
            Exit Sub
        End If
        Remplacer(CStr(ListBox1.SelectedItem), TextBox1.Text)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Remplacer(ByVal ancien As String, ByVal nouveau As String)
        Dim i, j, lign As Integer
        Dim anciennes As New List(Of String)
        Dim Ndatagrid As String = ""

        SeparateurLog()
        LogMessages(Now & " " & trans("RechRemplCol") & " : " & trans("laDonnee") & " " & ancien & " " & trans("devient") & " " & nouveau)
        For i = 1 To 250
            If inscrits(colonne, i) = ancien Then
                ' Row i before the change: its number then columns 1 to 8, as the undo reads them.
                Dim ligne As String = CStr(i)
                For j = 1 To 8
                    ligne = ligne & ";" & inscrits(j, i)
                Next
                anciennes.Add(ligne)
                inscrits(colonne, i) = nouveau
                LogEnRetrait(inscrits(1, i) & " " & inscrits(2, i) & " " & inscrits(5, i))
            End If
        Next
        ' A class keeps its place in the groups under its new name.
        If colonne = 3 Then
            For i = 0 To NM_GROUPES
                For j = 0 To NM_CLASSES
                    If groupeClasses(i, j) = ancien Then groupeClasses(i, j) = nouveau
                Next
            Next
        End If

        identitecompet.sauvegarde()
        Inscriptions.actualiserBoxes()
        Inscriptions.regenereDatagridView1()

        ' The undo rebuilds the grid from this list, so it is taken from the refreshed grid.
        For lign = 0 To Inscriptions.DataGridView1.RowCount - 1
            Ndatagrid = Ndatagrid & "," & CStr(Inscriptions.DataGridView1.Item(0, lign).Value)
        Next
        Ndatagrid = Ndatagrid.TrimStart(",")
        For Each ligne As String In anciennes
            HistoriqueAnnulInscriptions("remplace;" & colonne & ";" & nouveau & ";" & ligne & ";" & Ndatagrid & ";" & colonne & ";0")
        Next
    End Sub

End Class
