Option Compare Text
''' <summary>
''' Penalty points of each entrant, inscrits(C_PENAL, i): one whole number, empty meaning 0, which
''' classementgeneral.totaliserlespoints adds to the total. Column 0 keeps the entrant's row in
''' inscrits; only the penalty column can be edited.
''' </summary>
Public Class penalisation
    Private chargement As Boolean

    Private Sub penalisation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = trans("Penalites") & " - WindPointage"
        Button1.Text = trans("Continuer")
        remplirdatagrid()
    End Sub

    Public Sub remplirdatagrid()
        Dim i As Integer
        chargement = True
        DataGridView1.Rows.Clear()
        With DataGridView1
            .ColumnCount = 6
            .Columns(0).Visible = False
            .Columns(1).Name = trans("Num")
            .Columns(2).Name = trans("Nom")
            .Columns(2).Width = 140
            .Columns(3).Name = trans("Prenom")
            .Columns(3).Width = 110
            .Columns(4).Name = trans("Classe")
            .Columns(5).Name = trans("Penal.")
            For i = 1 To 4
                .Columns(i).ReadOnly = True
            Next
        End With
        For i = 1 To NM_INSCRITS
            If inscrits(C_NOM, i) <> "" Then
                DataGridView1.Rows.Add(New Object() {i, inscrits(C_NUM_CHAR, i), inscrits(C_NOM, i), inscrits(C_PRENOM, i), inscrits(C_CLASSE, i), inscrits(C_PENAL, i)})
            End If
        Next
        chargement = False
    End Sub

    ''' <summary>
    ''' The total adds the penalty as an Integer: anything else but an empty cell is refused and
    ''' the cell stays in edit.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        Dim n As Integer
        If e.ColumnIndex <> 5 Then Exit Sub
        Dim valeur As String = Trim(CStr(e.FormattedValue))
        If valeur <> "" AndAlso Not Integer.TryParse(valeur, n) Then
            Beep()
            e.Cancel = True
        End If
    End Sub

    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If chargement Or e.ColumnIndex <> 5 Or e.RowIndex < 0 Then Exit Sub
        Dim i As Integer = CInt(DataGridView1.Item(0, e.RowIndex).Value)
        Dim valeur As String = Trim(CStr(DataGridView1.Item(5, e.RowIndex).Value))
        If valeur = inscrits(C_PENAL, i) Then Exit Sub
        inscrits(C_PENAL, i) = valeur
        LogMessages(Now & " " & trans("Penalites") & " " & inscrits(C_NUM_CHAR, i) & " " & inscrits(C_NOM, i) & " " & inscrits(C_PRENOM, i) & trans(":") & " " & valeur)
        identitecompet.sauvegarde()
    End Sub
End Class
