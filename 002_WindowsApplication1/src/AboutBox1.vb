Option Compare Text

Public NotInheritable Class AboutBox1

    Private Sub AboutBox1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Définir le titre de cette boîte de dialogue à partir des informations d'assembly.
        Me.Text = String.Format(trans("AProposDe") & " {0}", My.Application.Info.Title)
        ' Initialiser tout le texte affiché dans la boîte de dialogue À propos.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        ' The translation joins the format string, so braces in it make String.Format throw.
        Me.LabelVersion.Text = String.Format(trans("Version") & " {0}", My.Application.Info.Version)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        ' The translated description replaces the designer text.
        Me.TextBoxDescription.Text = trans("GestionCompetCharVoile")

    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
