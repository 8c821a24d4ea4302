''' <summary>
''' Asked by the draw when the one class of the group holds several categories: one draw for all
''' of them (RadioButton1) or draws by grouped categories (RadioButton2, then groupercategories).
''' </summary>
Public Class Dialogtirageausortcategories

    Private Sub Dialogtirageausortcategories_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Cancel_Button.Text = trans("Annuler")
        Label1.Text = trans("CesCatCourentEns")
        RadioButton1.Text = trans("UnSeulTirageTotCat")
        RadioButton2.Text = trans("UnTirageParGroupCat")
        Me.Text = trans("UnSeulDepOuPlusCat")
        ' listCategories is filled by Inscriptions.recenserCategories before the dialog opens.
        Dim i As Integer
        Label2.Text = listCategories(0, 0)
        For i = 1 To listCategories.GetUpperBound(0)
            If listCategories(i, 0) = Nothing Then Exit For
            Label2.Text = Label2.Text & " - " & listCategories(i, 0)
        Next
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
