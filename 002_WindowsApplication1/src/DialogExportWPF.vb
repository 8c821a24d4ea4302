''' <summary>
''' Opened by resultatsWPF.CreerWPF while the globals hold only the pilots shown in the results:
''' names the new competition file in WP-data by setting DetailNomFichier (without .wpf, which
''' sauvertout adds) and lets the name and title of laCompet be changed. CreerWPF saves on OK, then
''' puts every global back. NomFichierSeul stays that of the open competition.
''' </summary>
Public Class DialogExportWPF

    Private Sub DialogExportWPF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = trans("CreerFicWPPilotAff") & " - WindPointage"
        Label1.Text = trans("CreerFicWPPilotAff")
        Label2.Text = trans("Fichier:")
        Label3.Text = trans("NomCompet")
        Label4.Text = trans("Titre")
        Cancel_Button.Text = trans("Annuler")
        ' groupeClasses holds, in group 0, the classes shown in the results.
        TextBox1.Text = Trim(NomFichierSeul & " " & listeClasses(0))
        TextBox2.Text = laCompet.nom
        TextBox3.Text = laCompet.titre
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Trim(TextBox1.Text) = "" Then
            Beep()
            Exit Sub
        End If
        DetailNomFichier = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\" & Trim(TextBox1.Text)
        laCompet.nom = TextBox2.Text
        laCompet.titre = TextBox3.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
