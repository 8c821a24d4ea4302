' Shows a modal import dialog that asks which round, 1 to 10, the imported data should fill. The
' OK and Cancel handlers only set DialogResult and close the form, so the calling code learns the
' outcome from DialogResult and from the radio buttons. The Load handler fills every visible
' caption through trans.
Imports WindowsApplication1.declarations
Public Class Dialogimportation2

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult before Close is what lets the ShowDialog call return OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialogimportation2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Cancel_Button.Text = trans("Annuler")
        Label1.Text = trans("QuelleManRempl")
        Label2.Text = trans("parManImport")
        ' Only the word is translated, and the round number is appended as a literal, so each
        ' button's number stays fixed in every language.
        RadioButton1.Text = trans("manche") & " 1"
        RadioButton2.Text = trans("manche") & " 2"
        RadioButton3.Text = trans("manche") & " 3"
        RadioButton4.Text = trans("manche") & " 4"
        RadioButton5.Text = trans("manche") & " 5"
        RadioButton6.Text = trans("manche") & " 6"
        RadioButton7.Text = trans("manche") & " 7"
        RadioButton8.Text = trans("manche") & " 8"
        RadioButton9.Text = trans("manche") & " 9"
        RadioButton10.Text = trans("manche") & " 10"
        ' The product prefix stays untranslated, and only the action part of the title goes
        ' through trans.
        Me.Text = "WindPointage - " & trans("Import")
    End Sub
End Class
