Imports WindowsApplication1.My.MyProject

''' <summary>
''' The competition file of identitecompet: save and open again from the command line, autosave with
''' no file named, and the .wp1/.wp2 text export read back through the form's buttons. Modal boxes are
''' answered by a UI timer pressing their default button.
''' </summary>
Public Class IdentiteCompetTests
    Implements IDisposable

    ''' <summary>
    ''' The folder name holds a space, which the command-line test relies on to split the path into
    ''' two arguments.
    ''' </summary>
    Private ReadOnly dossier As String = Path.Combine(Path.GetTempPath(), "compet test")
    Private ReadOnly journal As New GardeJournal
    ''' <summary>
    ''' Started in the constructor, so every modal box opened by any test is answered after about
    ''' 100 ms.
    ''' </summary>
    Private ReadOnly pilote As Timer

    Public Sub New()
        Directory.CreateDirectory(dossier)
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        laCompet = New competition With {.nom = "Coupe", .titre = "d'hiver", .ville = "Gruissan", .club = "CVG",
                                         .date1 = New Date(2026, 6, 4), .date2 = New Date(2026, 6, 5)}
        For i = 0 To 9
            ' Slot 1 holds "a0".."a9" and slot 2 "b0".."b9", so their class fields (3) are "a3"
            ' and "b3", the two classes of group 0.
            inscrits(i, 1) = "a" & i
            inscrits(i, 2) = "b" & i
        Next
        groupeClasses(0, 0) = "a3"
        groupeClasses(0, 1) = "b3"
        ' Race 0 of group 0: entrant 2 crosses first, then entrant 1.
        pointageManche(0, 0, 0) = "2"
        pointageManche(1, 0, 0) = "1"
        ' A rule other than the default, so reopening must restore it rather than leave it at 0.
        optRegleChar = 2
        ' Name without extension; saving writes coupe.wpf next to it, the name the reopen test
        ' loads.
        DetailNomFichier = Path.Combine(dossier, "coupe")
        pilote = New Timer With {.Interval = 100}
        AddHandler pilote.Tick, Sub()
                                    ' Copied with ToArray because pressing a button closes the
                                    ' form and changes OpenForms while it is being enumerated.
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
                                        f.AcceptButton.PerformClick() ' Open in the file dialog, OK in a message box
                                    Next
                                End Sub
        pilote.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer goes first so no tick fires during cleanup; the globals are reset to their
        ' defaults for the next test.
        pilote.Dispose()
        DetailNomFichier = ""
        optRegleChar = 0
        laCompet = Nothing
        Directory.Delete(dossier, True)
        journal.Dispose()
    End Sub

    Private Shared Function Texte(tableau As Array) As String
        ' Flattens every element in storage order, Nothing giving an empty piece, so empty cells
        ' take part in the comparison too.
        Return String.Join("|", tableau.Cast(Of String)())
    End Function

    <Fact>
    Public Sub SauverPuisRouvrirDepuisLaLigneDeCommande()
        Forms.identitecompet.sauvegarde()
        Dim avant = {Texte(inscrits), Texte(groupeClasses), Texte(pointageManche)}
        Dim compet = laCompet
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        pointageManche(5, 3, 2) = "9" ' past the saved range: cleared by the opening
        laCompet = Nothing
        optRegleChar = 0
        DetailNomFichier = ""

        ' principal.chargefichier joins the arguments (here split at the folder's space) with a space after each
        Forms.identitecompet.chargerfichier(String.Join(" ", Path.Combine(dossier, "coupe.wpf").Split(" "c)) & " ")

        ' The whole of all three arrays must be restored, including the cleared cell set beyond
        ' the saved range.
        Assert.Equal(avant, {Texte(inscrits), Texte(groupeClasses), Texte(pointageManche)})
        Assert.Equal(compet, laCompet)
        ' The date parts come from date1 of the loaded competition.
        Assert.Equal({Path.Combine(dossier, "coupe"), "coupe", "2026/06/04"}, {DetailNomFichier, NomFichierSeul, an & "/" & mois & "/" & jour})
        Assert.Equal(2, optRegleChar)
        Assert.Equal(2, nbInscrits)
    End Sub

    <Fact>
    Public Sub AutosaveSansFichierNEcritRien()
        DetailNomFichier = ""
        ' With no file name, the save would target ".wpf" in the working folder.
        Forms.identitecompet.sauvegarde()
        Assert.False(File.Exists(".wpf"))
        ' categories stays Nothing because nothing was saved or filled in.
        Assert.Null(laCompet.categories)
    End Sub

    <Fact>
    Public Sub ExportTexteWp1Wp2PuisImport()
        ' A second group (entrant 3) and a second race in each group
        For i = 0 To 9
            ' Third entrant, class "c3", the class of group 1.
            inscrits(i, 3) = "c" & i
        Next
        groupeClasses(1, 0) = "c3"
        ' Race 1 of group 0 is 1 then 2; group 1 has entrant 3 alone in races 0 and 1.
        pointageManche(0, 1, 0) = "1"
        pointageManche(1, 1, 0) = "2"
        pointageManche(0, 0, 1) = "3"
        pointageManche(0, 1, 1) = "3"
        Dim avant = {Texte(inscrits), Texte(groupeClasses), Texte(pointageManche)}
        Forms.identitecompet.Show()
        ' Writes DetailNomFichier.wp1 (entrants) and .wp2 (races), the names read back below.
        Forms.identitecompet.ButtonExporter.PerformClick()
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        For i = 0 To 9
            inscrits(i, 12) = "z" & i ' an entrant the file doesn't hold goes
        Next
        ' The pilote accepts the Open dialog with this preset name.
        Forms.identitecompet.OpenFileDialog2.FileName = DetailNomFichier & ".wp1"
        Forms.identitecompet.ButtonImporterInscrits.PerformClick()
        Forms.identitecompet.OpenFileDialog2.FileName = DetailNomFichier & ".wp2"
        Forms.identitecompet.ButtonImporterManches.PerformClick()
        Forms.identitecompet.Close()

        Assert.Equal(avant, {Texte(inscrits), Texte(groupeClasses), Texte(pointageManche)})
        For Each fichier In {DetailNomFichier & ".wp1", DetailNomFichier & ".wp2"}
            ' Opening with FileShare.None fails if any handle on the file is still open, which is
            ' what this checks.
            File.Open(fichier, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose() ' closed by the import
        Next
    End Sub

    <Fact>
    Public Sub UnFichierQuiPorteUnAutreTypeQuUneCompetitionEstRefuse()
        Dim fichier = Path.Combine(dossier, "autre.wpf")
        Using flux = File.Create(fichier)
            ' A SOAP-serialised array with a Uri in fourth place instead of a competition.
            Call New Runtime.Serialization.Formatters.Soap.SoapFormatter().Serialize(flux, New Object() {inscrits, Nothing, groupeClasses, New Uri("http://localhost/")})
        End Using
        Forms.identitecompet.chargerfichier(fichier)
        ' The load is rejected, so the competition set up in the constructor stays in place.
        Assert.Equal("Coupe", laCompet.nom)
    End Sub
End Class
