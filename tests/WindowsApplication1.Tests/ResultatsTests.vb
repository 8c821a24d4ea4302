Imports System.Drawing
Imports WindowsApplication1.My.MyProject

''' <summary>
''' What the results and print tests share: the competition they score, the window shown as principal
''' shows it (a UI timer acts once it is shown, another accepts file, print and message boxes), and
''' a clean WP-data folder, log, PATH and "open automatically" setting afterwards.
''' </summary>
Public MustInherit Class CompetitionTests
    Implements IDisposable

    Protected ReadOnly Dossier As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "WP-data")
    Private ReadOnly fichiersAvant As String()
    Private ReadOnly journal As New GardeJournal
    Private ReadOnly pathAvant As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly autoAvant As Boolean = Global.WindowsApplication1.My.Settings.LanceAutoApp
    Protected ReadOnly Boites As New HashSet(Of Form)
    ''' <summary>Where the Explorer stand-in hands its folder: a recording xdg-open put on PATH (kept for late callers).</summary>
    Protected ReadOnly Ouvertures As String = Path.Combine(Path.GetTempPath(), "wp-xdg-open")

    Protected Sub New()
        Directory.CreateDirectory(Dossier)
        fichiersAvant = Directory.GetFiles(Dossier)
        Global.WindowsApplication1.My.Settings.LanceAutoApp = False
        Dim depot = Racine(AppDomain.CurrentDomain.BaseDirectory)
        Directory.CreateDirectory(Ouvertures)
        File.Delete(Path.Combine(Ouvertures, "vu"))
        File.WriteAllText(Path.Combine(Ouvertures, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" >> """ & Ouvertures & "/vu""" & vbLf)
        Diagnostics.Process.Start("chmod", "+x """ & Path.Combine(Ouvertures, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Path.Combine(depot, "stubs", "explorer") & ":" & Ouvertures & ":" & pathAvant)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Directory.GetFiles(Dossier).Except(fichiersAvant)
            File.Delete(f)
        Next
        journal.Dispose()
        Environment.SetEnvironmentVariable("PATH", pathAvant)
        Global.WindowsApplication1.My.Settings.LanceAutoApp = autoAvant
    End Sub

    ''' <summary>
    ''' Entrant i (from 1) is NOM i, P i, sail 10 + i, with "class club category" from pilotes; each
    ''' race lists its passages as entrant numbers. The results window is made afresh, after the races
    ''' are scored, as when a scored .wpf is opened at start (the entrants window too).
    ''' </summary>
    Protected Shared Sub Preparer(classes As String, pilotes As String(), ParamArray manches As String())
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        laCompet = New competition With {.club = "CV Brest", .ville = "Brest", .nom = "Coupe d'hiver", .titre = "Finale"}
        an = "2026" : mois = "06" : jour = "04" : NomFichierSeul = "coupe" : nGroupe = 0 : optRegleChar = 0
        Dim c = classes.Split(" "c)
        For i = 0 To c.Length - 1
            groupeClasses(0, i) = c(i)
        Next
        For i = 1 To pilotes.Length
            Dim p = pilotes(i - 1).Split(" "c)
            inscrits(0, i) = CStr(i) : inscrits(1, i) = "NOM" & i : inscrits(2, i) = "P" & i : inscrits(5, i) = CStr(10 + i)
            inscrits(3, i) = p(0) : inscrits(6, i) = p(1) : inscrits(4, i) = p(2)
        Next
        For m = 0 To manches.Length - 1
            Dim passages = manches(m).Split(" "c)
            For k = 0 To passages.Length - 1
                pointageManche(k, m, 0) = passages(k)
            Next
        Next
        Forms.resultats = Nothing
        Forms.Inscriptions = Nothing
    End Sub

    ''' <summary>Shows the window modally, runs agir once it is shown, then closes it.</summary>
    Protected Sub Afficher(Of T As Form)(fenetre As T, agir As Action(Of T))
        Dim erreur As Exception = Nothing
        Using acte As New Timer With {.Interval = 50}, reponse As New Timer With {.Interval = 50}
            AddHandler reponse.Tick, Sub()
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible AndAlso x IsNot fenetre).ToArray()
                                             If f.GetType().Name = "MessageBoxForm" Then
                                                 Boites.Add(f)
                                                 f.DialogResult = DialogResult.OK
                                             Else
                                                 f.AcceptButton.PerformClick() ' Save, Open, Print
                                             End If
                                         Next
                                     End Sub
            AddHandler acte.Tick, Sub()
                                      acte.Stop()
                                      Try
                                          agir(fenetre)
                                      Catch ex As Exception
                                          erreur = ex
                                      End Try
                                      fenetre.Close()
                                  End Sub
            Dim montre As EventHandler = Sub() acte.Start()
            AddHandler fenetre.Shown, montre
            reponse.Start()
            nGroupe = 0
            fenetre.ShowDialog()
            RemoveHandler fenetre.Shown, montre
        End Using
        If erreur IsNot Nothing Then Throw erreur
    End Sub

    ''' <summary>The grid rows shown, each as the given columns joined with "|".</summary>
    Protected Shared Function Lignes(r As resultats, ParamArray colonnes As Integer()) As String()
        Return r.DataGridViewResultats.Rows.Cast(Of DataGridViewRow)().Select(Function(l) String.Join("|", colonnes.Select(Function(c) CStr(l.Cells(c).Value)))).ToArray()
    End Function
End Class

''' <summary>
''' The results window (job 10): individual, team and one-race rankings, the counting rules, a class
''' filter, the copy and the HTML and TXT exports.
''' </summary>
Public Class ResultatsTests
    Inherits CompetitionTests

    Private Shared ReadOnly Quatre As String() = {"MINI4 C1 Senior", "MINI4 C1 Senior", "MINI4 C2 Senior", "MINI4 C2 Senior"}

    <Fact>
    Public Sub LeClassementIndividuelDeDeuxManchesGardeLaRegleLueDansLeFichier()
        Preparer("MINI4", Quatre, "1 2 3 4", "3 1 4 2")
        optRegleChar = 2 ' Blokart, as read from the .wpf: the winner of a race scores 1
        Dim vu As String() = Nothing
        Afficher(Forms.resultats, Sub(r) vu = Lignes(r, 0, 1, 4, 5, 24))

        Assert.Equal({"1|11|1|2|3", "2|13|3|1|4", "3|12|2|4|6", "4|14|4|3|7"}, vu)
        Assert.True(Forms.resultats.RadioButtonBlokart.Checked)
        Assert.Equal(2, optRegleChar)
    End Sub

    <Fact>
    Public Sub SurDouzeManchesLaRegleChoisieFixeLesManchesRetireesEtLeTotal()
        Dim manches = Enumerable.Repeat("1 2 3", 12).ToArray()
        Preparer("MINI4", {"MINI4 C1 Senior", "MINI4 C1 Senior", "MINI4 C1 Senior"}, manches)
        Dim vu As New List(Of String)
        Afficher(Forms.resultats, Sub(r)
                                      For Each regle In {r.RadioButtonMini4, r.RadioButtonBlokart, r.RadioButtonAutres}
                                          regle.Checked = True
                                          Dim retirees = Enumerable.Range(4, 12).Count(Function(c) r.DataGridViewResultats(c, 2).Style.ForeColor = Color.Red)
                                          vu.Add(optRegleChar & ": " & String.Join(" ", Lignes(r, 24)) & " / " & retirees)
                                      Next
                                  End Sub)

        ' Mini 4 drops 12 \ 4 = 3 races, Blokart (12 + 2) \ 6 = 2 and the others 2; only Blokart gives the winner 1.
        Assert.Equal({"1: 0 18 27 / 3", "2: 10 20 30 / 2", "0: 0 20 30 / 2"}, vu)
    End Sub

    <Fact>
    Public Sub LesEquipesComptentLeursTroisMeilleursEtUnAbsentAuPrixDUnNonClasse()
        Preparer("MINI4", {"MINI4 C1 Senior", "MINI4 C1 Senior", "MINI4 C1 Senior", "MINI4 C1 Senior", "MINI4 C2 Senior"}, "1 2 3 4 5")
        Dim vu As String() = Nothing
        Afficher(Forms.resultats, Sub(r)
                                      r.RadioButtonEquipe.Checked = True
                                      vu = Lignes(r, 0, 1, 2)
                                  End Sub)

        ' C2's single pilot (5) gets two absents at 6 points (one race, five ranked + 1).
        Dim absent = "|" & trans("Absent") & "|6"
        Assert.Equal({"1|C1|5", "|P1 NOM1|0", "|P2 NOM2|2", "|P3 NOM3|3", "||", "2|C2|17", "|P5 NOM5|5", absent, absent, "||"}, vu)
    End Sub

    <Fact>
    Public Sub UneMancheClasseAuxToursPuisAuxPointsEtMarqueLeNonPartant()
        Preparer("MINI4", {"MINI4 C1 Senior", "MINI4 C1 Senior", "MINI4 C2 Senior"}, "1 2 3", "2 1 1")
        Dim vu As String() = Nothing
        Afficher(Forms.resultats, Sub(r)
                                      r.RadioButtonManche(2).Checked = True
                                      vu = Lignes(r, 0, 1, 4, 5)
                                  End Sub)

        Assert.Equal({"1|11|0|2", "2|12|2|1", trans("NP") & "|13|4|0"}, vu)
    End Sub

    <Fact>
    Public Sub UneClasseFiltreeEstClasseeEntreSesSeulsPilotes()
        Preparer("LASER OPTIMIST", {"LASER C1 Senior", "LASER C1 Senior", "OPTIMIST C2 Senior", "OPTIMIST C2 Senior"}, "1 3 2 4")
        Dim vu As String() = Nothing
        Afficher(Forms.resultats, Sub(r)
                                      r.ListBoxClasses.ClearSelected()
                                      r.ListBoxClasses.SelectedItem = "OPTIMIST"
                                      vu = Lignes(r, 0, 1, 24)
                                  End Sub)

        Assert.Equal({"1|13|0", "2|14|2"}, vu)
        Assert.Equal(2, nombreAClasser)
    End Sub

    <Fact>
    Public Sub LeFichierDesPilotesAffichesRendLeClassementEtLesPlacesDeChaqueManche()
        Preparer("LASER OPTIMIST", {"LASER C1 Senior", "OPTIMIST C1 Senior", "LASER C2 Senior", "OPTIMIST C2 Senior"}, "4 3 2 1", "4 3 1 2", "4 3 2 1")
        Dim avant As String() = Nothing
        Afficher(Forms.resultats, Sub(r)
                                      avant = Lignes(r, 0, 1, 4, 5, 6) ' Scratch shown: 14, 13, 12, 11
                                      r.CréerUnNouveauFichierWindPointageToolStripMenuItem.PerformClick()
                                  End Sub)
        Dim fichier = Path.Combine(Dossier, "coupe LASER  OPTIMIST.wpf") ' named after the classes kept
        Assert.True(File.Exists(fichier))
        Forms.identitecompet.chargerfichier(fichier)

        ' The ranking's first pilot is entrant 1 of the new file, and so on.
        Assert.Equal({"1 2 3 4", "1 2 4 3", "1 2 3 4"}, Enumerable.Range(0, 3).Select(Function(m) String.Join(" ", Enumerable.Range(0, 4).Select(Function(k) pointageManche(k, m, 0)))))
        Assert.Equal({"LASER", "OPTIMIST", Nothing}, {groupeClasses(0, 0), groupeClasses(0, 1), groupeClasses(0, 2)})
        Forms.resultats = Nothing
        Dim apres As String() = Nothing
        Afficher(Forms.resultats, Sub(r) apres = Lignes(r, 0, 1, 4, 5, 6))
        Assert.Equal(avant, apres)
    End Sub

    <Fact>
    Public Sub LaCopieEtLesExportsHTMLEtTXTReprennentLeClassementAffiche()
        Preparer("MINI4", Quatre, "1 2 3 4", "3 1 4 2")
        Dim copie As String = Nothing
        Afficher(Forms.resultats, Sub(r)
                                      r.CopierLaListeDansLePressePapierToolStripMenuItem.PerformClick()
                                      copie = Clipboard.GetText()
                                      r.PageWebToolStripMenuItem.PerformClick()
                                      r.VersFichierTXTséparateurTabulationToolStripMenuItem.PerformClick()
                                  End Sub)

        Dim ligne = copie.Split(ChrW(10))(1).Split(ChrW(9))
        Assert.Equal({"1", "11", "P1", "NOM1", "0", "2", "0", "2", "", "C1"}, ligne.Take(7).Concat(ligne.Skip(24)))
        Dim page = File.ReadAllText(Forms.resultats.SaveFileDialog1.FileName, System.Text.Encoding.Default)
        Assert.Contains("<TD>P1</font></td><TD>NOM1</font></td><TD>0</font></td><TD>2</font></td><TD><b>2</b></font></td>", page)
        Dim texte = File.ReadAllLines(Forms.Inscriptions.SaveFileDialog3.FileName, System.Text.Encoding.Default)
        Assert.Equal(String.Join(vbTab, "2", "13", "NOM3", "P3", "3", "0", "3", "", "MINI4", "Senior", "C2"), texte(2))
        Assert.Equal(3, Boites.Count) ' copied, two exports done: no error box
    End Sub
End Class
