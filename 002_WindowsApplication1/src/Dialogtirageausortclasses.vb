''' <summary>
''' Dialog offering two radio choices about the group's classes; its title, label and radio captions
''' come from trans, Label2 lists the classes in the groupeClasses row that nGroupe selects, and OK
''' closes it with DialogResult.OK.
''' </summary>
Public Class Dialogtirageausortclasses

    ''' <summary>
    ''' Captions are assigned on every load, so they use whatever trans returns each time the dialog
    ''' opens.
    ''' </summary>
    Private Sub Dialogtirageausort_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Cancel_Button.Text = trans("Annuler")
        Label1.Text = trans("CesClaCourentEns")
        RadioButton1.Text = trans("UnSeulTirageTotCla")
        RadioButton2.Text = trans("UnTirageParCla")
        Me.Text = trans("UnSeulDepOuPlus")
        ' nGroupe must select a row of groupeClasses before showing; columns 0 to 9 are joined with " - ".
        Label2.Text = groupeClasses(nGroupe, 0) & " - " & groupeClasses(nGroupe, 1) & " - " & groupeClasses(nGroupe, 2) & " - " & groupeClasses(nGroupe, 3) & " - " & groupeClasses(nGroupe, 4) & " - " & groupeClasses(nGroupe, 5) & " - " & groupeClasses(nGroupe, 6) & " - " & groupeClasses(nGroupe, 7) & " - " & groupeClasses(nGroupe, 8) & " - " & groupeClasses(nGroupe, 9)
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        ' OK is set before Close so ShowDialog returns OK; a modal form closed this way stays
        ' undisposed, so the checked radio button can still be read afterwards.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
