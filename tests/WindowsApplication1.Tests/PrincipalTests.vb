Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' The main window as the program starts it: built and loaded with the shipped language files in
''' ~/WP-data (what was there is put back), the first-run install when .wpf has no association, and
''' the buttons grise() enables. A UI timer notes and answers every message box.
''' </summary>
Public Class PrincipalTests
    Implements IDisposable

    ''' <summary>
    ''' The repository root, found by walking up from the test binaries to the first folder that
    ''' holds 002_WindowsApplication1; the two language files are copied from its WP-data folder.
    ''' </summary>
    Private ReadOnly depot As String = Racine(AppDomain.CurrentDomain.BaseDirectory)
    Private ReadOnly dossier As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "WP-data")
    ''' <summary>
    ''' The first two are copied in for each test. The other two are left for the program to write.
    ''' Dispose restores or deletes all four.
    ''' </summary>
    Private ReadOnly fichiers As String() = {"messages.txt", "lg.txt", "logmessages.wpt", "desktop.ini"}
    ''' <summary>
    ''' Holds the bytes of each listed file that existed before the test, keyed by name. Dispose
    ''' writes these back and deletes any listed file that has no entry here.
    ''' </summary>
    Private ReadOnly anciens As New Dictionary(Of String, Byte())
    ''' <summary>
    ''' The text of each box the timer answered, in order. An entry is Nothing when the modal form
    ''' has no msgbox_text field.
    ''' </summary>
    Private ReadOnly boites As New List(Of String)
    ''' <summary>
    ''' This timer ticks on the UI thread, and a modal box runs its own message loop, so boxes
    ''' raised inside fenetre.Show are still answered every 50 ms.
    ''' </summary>
    Private ReadOnly pilote As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Field initializers run before the constructor body, so the window is built before the files
    ''' are copied and the shared arrays cleared. Its Load runs only on Show, which sees them.
    ''' </summary>
    Private ReadOnly fenetre As New principal()

    Public Sub New()
        Directory.CreateDirectory(dossier)
        ' The snapshot is taken before the copy below overwrites anything.
        For Each f In fichiers.Where(Function(x) File.Exists(Path.Combine(dossier, x)))
            anciens(f) = File.ReadAllBytes(Path.Combine(dossier, f))
        Next
        For Each f In fichiers.Take(2)
            File.Copy(Path.Combine(depot, "002_WindowsApplication1", "WP-data", f), Path.Combine(dossier, f), True)
        Next
        ' The competition lives in shared module fields that outlive each test instance. Leftover
        ' entrants or races would enable extra buttons in Actifs.
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        laCompet = New competition
        AddHandler pilote.Tick, Sub()
                                    ' ToArray snapshots the forms, because setting DialogResult
                                    ' closes a form and changes OpenForms while it is being
                                    ' walked. Modal and Visible keep only dialogs that are
                                    ' currently shown.
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
                                        boites.Add(TexteDeLaBoite(f))
                                        f.DialogResult = DialogResult.OK
                                    Next
                                End Sub
        pilote.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer goes first, so it stops ticking before the window it watches is disposed.
        pilote.Dispose()
        fenetre.Dispose()
        For Each f In fichiers
            ' File.Delete raises no error when the file is missing, so a file the program never
            ' created is simply skipped.
            If anciens.ContainsKey(f) Then File.WriteAllBytes(Path.Combine(dossier, f), anciens(f)) Else File.Delete(Path.Combine(dossier, f))
        Next
    End Sub

    ' The names of the main window's enabled buttons, sorted.
    Private Function Actifs() As String
        ' Only buttons placed directly on the form are counted. The ordinal sort fixes the order,
        ' since 'o' is less than 'u'. For example, "BoutonQuitter" sorts before "Button16".
        Return String.Join(" ", fenetre.Controls.OfType(Of Button)().Where(Function(b) b.Enabled).Select(Function(b) b.Name).OrderBy(Function(n) n, StringComparer.Ordinal))
    End Function

    <Fact>
    Public Sub LaFenetreSeChargeEnFrancaisAvecLesSeulsBoutonsDUneCompetitionVide()
        ' Registry.SetValue creates the key if it is missing. With .wpf already mapped to WP_race,
        ' loading the window skips the first-run install.
        Registry.SetValue("HKEY_CLASSES_ROOT\.wpf", "", "WP_race") ' installed: no first-run install
        fenetre.Show()

        Assert.Equal("BoutonFicWP BoutonQuitter Button16", Actifs())
        Assert.Equal({"Menu principal - WindPointage", "Quitter"}, {fenetre.Text, fenetre.BoutonQuitter.Text})
        Assert.Equal(2, fenetre.ToolStripComboBoxLangue.Items.Count)
        Assert.Equal(Global.WindowsApplication1.My.Settings.LanceAutoApp, fenetre.LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.Checked)
        Assert.True(fenetre.Timer1.Enabled)
        ' no box about the language files (the test host's own arguments, read as a file to open, get one)
        Assert.Empty(boites.Where(Function(b) b.Contains(".txt")))
    End Sub

    <Fact>
    Public Sub SansAssociationWpfLaPremiereInstallationEcritLesAssociationsEtLesRaccourcis()
        ' Records the earlier default values of both WP_race keys and the desktop folder and
        ' shortcuts that were absent. The finally block then puts back or removes only what this
        ' test changed.
        Dim commande = "HKEY_CLASSES_ROOT\WP_race\shell\open\command"
        Dim cles = {commande, "HKEY_CLASSES_ROOT\WP_race\DefaultIcon"}
        Dim avant = cles.Select(Function(c) Registry.GetValue(c, "", Nothing)).ToArray()
        Dim bureau = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim bureauCree = Not Directory.Exists(bureau)
        Dim raccourcis = {"WP-data.lnk", "WindPointage.lnk"}.Select(Function(r) Path.Combine(bureau, r)).Where(Function(r) Not File.Exists(r)).ToArray()
        Directory.CreateDirectory(bureau)
        ' With False, no error is raised if .wpf is absent. Removing the key makes Show run the
        ' first-run install.
        Registry.ClassesRoot.DeleteSubKeyTree(".wpf", False)
        Try
            fenetre.Show()

            Assert.Contains(trans("InstallWPOK"), boites)
            Assert.Equal({"WP_race", "WP_mess", """" & Application.ExecutablePath & """ ""%1"""},
                         {Registry.GetValue("HKEY_CLASSES_ROOT\.wpf", "", Nothing), Registry.GetValue("HKEY_CLASSES_ROOT\.wpt", "", Nothing), Registry.GetValue(commande, "", Nothing)})
            Assert.StartsWith("Target=" & Application.ExecutablePath, File.ReadAllText(Path.Combine(bureau, "WindPointage.lnk")))
            Assert.StartsWith("Target=" & My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\", File.ReadAllText(Path.Combine(bureau, "WP-data.lnk")))
            Assert.Contains("InfoTip=" & trans("Dossier") & " WP-data", File.ReadAllLines(Path.Combine(dossier, "desktop.ini")))
        Finally
            ' Only values that existed before are written back.
            For i = 0 To 1
                If avant(i) IsNot Nothing Then Registry.SetValue(cles(i), "", avant(i))
            Next
            For Each r In raccourcis
                File.Delete(r)
            Next
            ' The shortcuts were deleted just above, so this non-recursive delete finds the folder
            ' empty.
            If bureauCree Then Directory.Delete(bureau)
        End Try
    End Sub

    <Fact>
    Public Sub LesBoutonsSOuvrentAvecLaVilleLesInscritsUnGroupeUnTirageEtUneMancheCourue()
        Dim etapes As New List(Of String)
        ' Each step adds to the state left by the earlier ones. grise then recomputes the buttons
        ' from the shared fields without showing the window.
        For Each etape As Action In {Sub() laCompet.ville = "Brest",
                                     Sub()
                                         inscrits(1, 1) = "NOM1" : inscrits(3, 1) = "LASER"
                                     End Sub,
                                     Sub() groupeClasses(0, 0) = "LASER",
                                     Sub() inscrits(8, 1) = "1 - 1",
                                     Sub() pointageManche(0, 0, 0) = "1"}
            etape()
            fenetre.grise()
            etapes.Add(Actifs())
        Next

        ' Each step unlocks more buttons. The town adds BoutonInscriptions. The entrant adds
        ' BoutonGrouperClasses and BoutonPenalites. The class group adds BoutonPlacesDepart, and
        ' inscrits(8, 1) adds BoutonPointage. The scored race adds four more.
        Assert.Equal({"BoutonFicWP BoutonInscriptions BoutonQuitter Button16",
                      "BoutonFicWP BoutonGrouperClasses BoutonInscriptions BoutonPenalites BoutonQuitter Button16",
                      "BoutonFicWP BoutonGrouperClasses BoutonInscriptions BoutonPenalites BoutonPlacesDepart BoutonQuitter Button16",
                      "BoutonFicWP BoutonGrouperClasses BoutonInscriptions BoutonPenalites BoutonPlacesDepart BoutonPointage BoutonQuitter Button16",
                      "BoutonFeuil100 BoutonFicWP BoutonGrouperClasses BoutonInscriptions BoutonParTour BoutonPenalites BoutonPlacesDepart BoutonPointage BoutonQuitter BoutonResultats BoutonSupprManche Button16"}, etapes)
    End Sub
End Class
