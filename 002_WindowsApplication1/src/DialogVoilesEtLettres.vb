''' <summary>
''' Modal dialog whose caller reads DialogResult: each button sets OK or Cancel and then closes the
''' form, and loading it replaces the cancel caption with the text trans returns for "Annuler".
''' </summary>
Public Class DialogVoilesEtLettres

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogVoilesEtLettres_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Cancel_Button.Text = trans("Annuler")
    End Sub
End Class
