Option Compare Text
Imports System.Windows.Forms
Public Class Dialogchoixclasse

    Private Sub dialogchoixclasse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, nbGroupes As Integer
        Cancel_Button.Text = trans("Annuler")
        Label1.Text = trans("CliqLin")
        Text = trans("ChoixClass")
        ListBox1.Items.Clear()
        ' Same group count as Dialog1: 3 when groups 0 to 2 are filled.
        For nbGroupes = 1 To NM_GROUPES - 1
            If groupeClasses(nbGroupes, 0) = Nothing Then
                Exit For
            End If
        Next

        For i = 0 To nbGroupes - 1 ' on part du principe que listeClasses commence à 0 et non à 1 ( rappel nbGoupes est incrémenté en trop)
            ListBox1.Items.Add(listeClasses(i)) ' insère le nom du groupe de cle numéro "i" liste d'énumération: exemple PAV4 . CEA7 . Trio-Padinent 
        Next

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedIndex = -1 Then
            Beep()
            Exit Sub
        End If
        ' Items were added in order from group 0, so the list index equals the group index.
        ' Choosing a line closes the dialog with OK, because there is no OK button.
        nGroupe = ListBox1.SelectedIndex
        categorieAClasser = trans("ToutesCateg")
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

End Class
