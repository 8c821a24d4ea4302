''' <summary>
''' Asks in which class of the current group a non-registered sail number is entered. The choice
''' goes to listesinscrits.classenoninscrit, which the caller reads whatever the result, so the
''' first class stands chosen from the start and the box has no Cancel.
''' </summary>
Public Class Dialognoninscrit

    Private Sub Dialognoninscrit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Label1.Text = trans("ChoixClassNonInscr")
        Text = trans("ChoixClass")
        ListBox1.Items.Clear()
        For i = 0 To NM_CLASSES - 1
            If groupeClasses(nGroupe, i) = Nothing Then Exit For
            ListBox1.Items.Add(groupeClasses(nGroupe, i))
        Next
        ListBox1.SelectedIndex = 0
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedIndex > -1 Then classenoninscrit = CStr(ListBox1.SelectedItem)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, ListBox1.DoubleClick
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
