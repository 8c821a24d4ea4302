' Shows a modal dialog that chooses how an import from a sheet of 100 is applied. Button1 plays
' the OK role and Cancel_Button the cancel role, and each handler sets DialogResult and closes the
' form. Load translates the captions and hides a third option.
Imports WindowsApplication1.declarations
Public Class Dialogimportationf100
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Button1 stands in for an OK button, so its click is what returns DialogResult.OK to the
    ''' caller.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Dialogimportationf100_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Cancel_Button.Text = trans("Annuler")
        RadioButton1.Text = trans("RemplManActImport")
        ' The sheet of 100 either replaces its passages (RadioButton1) or adds the list after them.
        RadioButton2.Text = trans("AjoutSuitePtgeMan")
        ' Hiding RadioButton3 leaves only two choices on this form.
        RadioButton3.Visible = False
        Me.Text = "WindPointage - " & trans("Import")
    End Sub
End Class
