Imports System.Reflection
Imports System.Text.RegularExpressions
Imports WindowsApplication1.My.MyProject

''' <summary>
''' Grouping the classes, the draw of start places and its erasing, deleting a race, the about box
''' and the preference for opening exports, started from the main window's buttons and menus as a
''' click does. A UI timer plays the user: the window under test through the test's action,
''' message boxes (their text noted) with Yes where offered, else the test's answer. A window is
''' played once its Load is over: the grouping window's Load pumps messages through DoEvents.
''' </summary>
Public Class MiscJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Kept only so Dispose can release it, after the timer.
    ''' </summary>
    Private ReadOnly journal As New GardeJournal
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, including inside the message loop of a modal
    ''' window, so it can play windows that block the test until closed.
    ''' </summary>
    Private ReadOnly pilote As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Text of each message box met, in order; tests check the count or exact texts.
    ''' </summary>
    Private ReadOnly boites As New List(Of String)
    ''' <summary>
    ''' Names of the windows already played, so each window name is played once; tests compare it
    ''' with the windows they expect to open.
    ''' </summary>
    Private ReadOnly vues As New List(Of String)
    ''' <summary>
    ''' Answer for a message box with no Yes button.
    ''' </summary>
    Private reponse As DialogResult = DialogResult.OK
    ''' <summary>
    ''' How a window that is not a message box gets played; by default it is just closed.
    ''' </summary>
    Private agir As Action(Of Form) = Sub(f) f.Close()

    ''' <summary>
    ''' The module arrays and counters outlive a test, so each test starts from empty entrants,
    ''' groups and races.
    ''' </summary>
    Public Sub New()
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        nGroupe = 0 : nManche = 0 : optRegleChar = 0
        AddHandler pilote.Tick, Sub()
                                    ' ToArray takes a snapshot, because answering or closing a
                                    ' window changes Application.OpenForms during the loop.
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
                                        If f.GetType().Name = "MessageBoxForm" Then
                                            boites.Add(TexteDeLaBoite(f))
                                            ' Setting DialogResult closes the modal box; Yes wins
                                            ' over reponse whenever the box offers it.
                                            f.DialogResult = If(f.Controls.OfType(Of Button)().Any(Function(b) b.Text = "Yes"), DialogResult.Yes, reponse)
                                        ElseIf Not vues.Contains(f.Name) AndAlso Not New Diagnostics.StackTrace().GetFrames().Any(Function(p) p.GetMethod().Name = "OnLoad") Then
                                            ' Reached only for a window not yet played, and only
                                            ' when no OnLoad frame is on the stack: a tick can
                                            ' fire inside a Load that pumps DoEvents, and playing
                                            ' then would act on a half-loaded window.
                                            vues.Add(f.Name)
                                            agir(f)
                                        End If
                                    Next
                                End Sub
        pilote.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        pilote.Dispose()
        journal.Dispose()
    End Sub

    ' A click on a button of the main window, through the Click event its handler is joined to.
    Private Shared Sub Cliquer(bouton As Control)
        ' Control.OnClick is protected, so it is invoked by reflection to raise the same Click
        ' event a mouse click would.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bouton, {EventArgs.Empty})
    End Sub

    Private Shared Sub Inscrire(premier As Integer, nombre As Integer, classe As String, Optional categorie As String = "Senior")
        ' Fills rows premier to premier + nombre - 1: Inscrire(3, 1, "OPTIMIST") fills row 3 only,
        ' with sail number "103".
        For i = premier To premier + nombre - 1
            inscrits(0, i) = CStr(i) : inscrits(1, i) = "NOM" & i : inscrits(2, i) = "Prenom"
            inscrits(3, i) = classe : inscrits(4, i) = categorie : inscrits(5, i) = CStr(100 + i) : inscrits(6, i) = "CV"
        Next
        compterLesNoms() ' as the entrants window leaves the count
    End Sub

    Private Shared Function Rangee(ligne As Integer) As String
        ' VB compares Nothing equal to "", so unset and empty cells are both dropped; an empty row
        ' gives "".
        Return String.Join(" ", Enumerable.Range(0, 10).Select(Function(c) groupeClasses(ligne, c)).Where(Function(c) c <> ""))
    End Function

    Private Shared Function Places(premier As Integer, nombre As Integer) As String()
        ' Column 8 holds the start place given by a draw.
        Return Enumerable.Range(premier, nombre).Select(Function(i) inscrits(8, i)).ToArray()
    End Function

    ' Each of the three passes of a line draw gives the places 1 to n once, each with its mirror n + 1 - place.
    Private Shared Sub VerifierLigne(places As String(), n As Integer)
        ' A place reads as six numbers joined by " - ", two per pass: for n = 5, "2 - 4 - ..."
        ' starts pass 0 with 2 and its mirror 4.
        Dim nombres = places.Select(Function(p) p.Split({" - "}, StringSplitOptions.None).Select(Function(x) CInt(x)).ToArray()).ToArray()
        For passe = 0 To 2
            Assert.Equal(Enumerable.Range(1, n), nombres.Select(Function(x) x(2 * passe)).OrderBy(Function(x) x))
            Assert.All(nombres, Sub(x) Assert.Equal(n + 1 - x(2 * passe), x(2 * passe + 1)))
        Next
    End Sub

    <Fact>
    Public Sub DeuxClassesGroupeesDepuisLeMenuCourentEnsembleEtLaTroisiemeSeule()
        Inscrire(1, 2, "LASER") : Inscrire(3, 1, "OPTIMIST") : Inscrire(4, 1, "MINI")
        ' Selects and adds the two classes in turn, then Button12 closes the window keeping the
        ' grouping.
        agir = Sub(f)
                   Dim c = DirectCast(f, classes)
                   For Each classe In {"LASER", "OPTIMIST"}
                       c.listclasse0.SelectedItem = classe
                       c.ajout1.PerformClick()
                   Next
                   c.Button12.PerformClick()
               End Sub
        Cliquer(Forms.principal.BoutonGrouperClasses)

        ' The grouped classes share row 0; MINI, not added, gets a row of its own.
        Assert.Equal({"LASER OPTIMIST", "MINI", ""}, {Rangee(0), Rangee(1), Rangee(2)})
        ' Once classes are grouped, the start-place button is enabled.
        Assert.True(Forms.principal.BoutonPlacesDepart.Enabled)
    End Sub

    <Fact>
    Public Sub OnzeClassesSontRefuseesEtDixAcceptees()
        For i = 1 To 11
            Inscrire(i, 1, "C" & i)
        Next
        ' With eleven classes the grouping window does not open; the entrants window opens instead
        ' and a box asks to remove one class.
        Cliquer(Forms.principal.BoutonGrouperClasses)
        Assert.Equal({"Inscriptions"}, vues)
        Assert.Single(boites, Function(b) b.Contains(trans("WPGereMax")) AndAlso b.Contains(trans("Retirez") & " 1 "))

        ' Emptying the name and class of entrant 11 leaves ten classes.
        inscrits(1, 11) = Nothing : inscrits(3, 11) = Nothing
        agir = Sub(f) DirectCast(f, classes).Button12.PerformClick()
        Cliquer(Forms.principal.BoutonGrouperClasses)
        Assert.Equal({"Inscriptions", "classes"}, vues)
        ' Separate classes fill the rows in reverse order, so the first class ends on the last of
        ' the ten rows.
        Assert.Equal("C1", Rangee(9))
    End Sub

    <Fact>
    Public Sub DouzeClassesOuvrentLeGroupementDepuisLeTirageDesInscritsEtLeRemettentAZero()
        For i = 1 To 12
            Inscrire(i, 1, "C" & i)
        Next
        ' Button11 is clicked before Button12, so the rows come from it and not from the grouping
        ' as first shown.
        agir = Sub(f)
                   DirectCast(f, classes).Button11.PerformClick()
                   DirectCast(f, classes).Button12.PerformClick()
               End Sub
        ' The draw is started from the entrants window's menu, not from the main window.
        Forms.Inscriptions.TirerAuSortToolStripMenuItem.PerformClick()
        ' Closing the default instance lets the next access to Forms.Inscriptions create a fresh
        ' one.
        Forms.Inscriptions.Close()

        Assert.Equal({"classes"}, vues)
        ' Ten rows for twelve classes: rows 0 to 7 hold C9 down to C2, and C12 and C11 end the
        ' list.
        Assert.Equal({"C9", "C8", "C7", "C6", "C5", "C4", "C3", "C2", "C12", "C11"}, Enumerable.Range(0, 10).Select(AddressOf Rangee))
    End Sub

    <Fact>
    Public Sub SeptClassesSepareesGardentLeursRangeesQuandOnRouvreLeGroupement()
        For i = 1 To 7
            Inscrire(i, 1, "C" & i)
        Next
        agir = Sub(f) DirectCast(f, classes).Button12.PerformClick()
        Cliquer(Forms.principal.BoutonGrouperClasses)
        Dim avant = Enumerable.Range(0, 10).Select(AddressOf Rangee).ToArray()
        ' Clearing the names lets the classes window be played again when it reopens.
        vues.Clear()
        Cliquer(Forms.principal.BoutonGrouperClasses)

        ' Seven separate classes fill rows 0 to 6 from the last class down; the other three stay
        ' empty.
        Assert.Equal({"C7", "C6", "C5", "C4", "C3", "C2", "C1", "", "", ""}, avant)
        Assert.Equal(avant, Enumerable.Range(0, 10).Select(AddressOf Rangee).ToArray())
    End Sub

    <Fact>
    Public Sub UnTirageParClasseDonneUneGrilleDeDixHuitA16InscritsEtUneLigneA15()
        Inscrire(1, 16, "LASER") : Inscrire(17, 15, "OPTIMIST")
        ' Both classes start on one row, so the draw would be shared until the grouping window
        ' separates them.
        groupeClasses(0, 0) = "LASER" : groupeClasses(0, 1) = "OPTIMIST"
        agir = Sub(f)
                   If TypeOf f Is Dialogtirageausortclasses Then
                       Dim d = DirectCast(f, Dialogtirageausortclasses)
                       ' The second choice draws each class on its own.
                       d.RadioButton2.Checked = True
                       d.OK_Button.PerformClick()
                   Else ' each class alone on its line: reset, then continue
                       Dim g = DirectCast(f, groupertirageclasses)
                       g.Annuler.PerformClick()
                       g.Button12.PerformClick()
                   End If
               End Sub
        Cliquer(Forms.principal.BoutonPlacesDepart)

        Assert.Equal({"Dialogtirageausortclasses", "groupertirageclasses"}, vues)
        ' 16 entrants get "place / 18" from a grid of 18 places.
        Assert.All(Places(1, 16), Sub(p) Assert.Matches("^\d+ / 18$", p))
        ' The number before the space is the place in that grid.
        Dim grille = Places(1, 16).Select(Function(p) CInt(p.Split(" "c)(0))).ToArray()
        Assert.Equal(16, grille.Distinct().Count())
        Assert.All(grille, Sub(p) Assert.InRange(p, 1, 18))
        ' 15 entrants get the line draw instead.
        VerifierLigne(Places(17, 15), 15)
        ' A single box tells the draw is done and where the places can be seen.
        Assert.Equal({trans("LeTirageEffect") & vbCr & trans("LesPlacesDepartVisibles")}, boites)
    End Sub

    <Fact>
    Public Sub DesCategoriesGroupeesPartagentUnTirageEtLaCategorieSeuleASonPropreTirage()
        Inscrire(1, 2, "LASER", "Junior") : Inscrire(3, 2, "LASER", "Senior") : Inscrire(5, 1, "LASER", "Master")
        ' Only the class is grouped; the categories are grouped in the window that opens.
        groupeClasses(0, 0) = "LASER"
        agir = Sub(f)
                   If TypeOf f Is Dialogtirageausortcategories Then
                       Dim d = DirectCast(f, Dialogtirageausortcategories)
                       d.RadioButton2.Checked = True
                       d.OK_Button.PerformClick()
                   Else
                       Dim g = DirectCast(f, groupercategories)
                       ' Junior and Senior are added to one group; Master stays alone.
                       For Each categorie In {"Junior", "Senior"}
                           g.listcatego0.SelectedItem = categorie
                           g.ajout1.PerformClick()
                       Next
                       g.Button12.PerformClick()
                   End If
               End Sub
        Cliquer(Forms.principal.BoutonPlacesDepart)

        Assert.Equal({"Dialogtirageausortcategories", "groupercategories"}, vues)
        ' Four entrants share one draw; Master alone draws among 1.
        VerifierLigne(Places(1, 4), 4)
        VerifierLigne(Places(5, 1), 1)
    End Sub

    <Fact>
    Public Sub UnNouveauTirageEstDemandeEtAnnulerGardeLesPlaces()
        Inscrire(1, 5, "LASER")
        Forms.Inscriptions.actualiserBoxes() ' as the open entrants window has them
        For i = 1 To 5
            ' Places already given make the draw ask first whether to draw again.
            inscrits(8, i) = "X"
        Next
        ' Cancel on that question leaves every place as it was.
        reponse = DialogResult.Cancel
        Forms.Inscriptions.TirerAuSortToolStripMenuItem.PerformClick()
        Assert.Equal({trans("RefaireTirage")}, boites)
        Assert.All(Places(1, 5), Sub(p) Assert.Equal("X", p))

        reponse = DialogResult.OK
        Forms.Inscriptions.TirerAuSortToolStripMenuItem.PerformClick()
        ' The question is asked again on the second try.
        Assert.Equal(trans("RefaireTirage"), boites(1))
        VerifierLigne(Places(1, 5), 5)
    End Sub

    <Fact>
    Public Sub EffacerLeTirageVideLesPlacesApresConfirmation()
        Inscrire(1, 3, "LASER")
        Forms.Inscriptions.actualiserBoxes()
        For i = 1 To 3
            ' A grid place of the "k / 6" form.
            inscrits(8, i) = i & " / 6"
        Next
        reponse = DialogResult.Cancel
        Forms.Inscriptions.EffacerToolStripMenuItem.PerformClick()
        ' A cancelled erase keeps the places.
        Assert.Equal("1 / 6", inscrits(8, 1))

        reponse = DialogResult.OK
        Forms.Inscriptions.EffacerToolStripMenuItem.PerformClick()
        ' After OK, every place of the three entrants is Nothing.
        Assert.All(Places(1, 3), Sub(p) Assert.Null(p))
        ' One confirmation box per click.
        Assert.Equal(2, boites.Count)
    End Sub

    ' Races 1, 2, 3 of group 0: "1 2 3", "3 2 1", "2 3 1"; group 1 has its own race.
    Private Shared Sub Courir()
        Inscrire(1, 2, "LASER") : Inscrire(3, 1, "OPTIMIST") : Inscrire(4, 1, "MINI")
        groupeClasses(0, 0) = "LASER" : groupeClasses(0, 1) = "OPTIMIST" : groupeClasses(1, 0) = "MINI"
        ' pointageManche(place, race, group): race m gets its text split into the first passages,
        ' e.g. race 1 is 3, 2, 1.
        For Each m In {"1 2 3", "3 2 1", "2 3 1"}.Select(Function(t, i) New With {t, i})
            For Each p In m.t.Split(" "c).Select(Function(v, k) New With {v, k})
                pointageManche(p.k, m.i, 0) = p.v
            Next
        Next
        ' First passage of race 0 of group 1, which deleting a race of group 0 must leave alone.
        pointageManche(0, 0, 1) = "4"
    End Sub

    Private Shared Function Manche(m As Integer) As String
        ' Joins the first three passages of race m of group 0; an emptied race gives "  ".
        Return String.Join(" ", Enumerable.Range(0, 3).Select(Function(i) pointageManche(i, m, 0)))
    End Function

    <Fact>
    Public Sub SupprimerLaDeuxiemeMancheFaitRemonterLaTroisieme()
        Courir()
        agir = Sub(f)
                   ' Choosing the first group makes the removal act on group 0.
                   If TypeOf f Is Dialogchoixclasse Then
                       DirectCast(f, Dialogchoixclasse).ListBox1.SelectedIndex = 0
                   Else
                       Dim s = DirectCast(f, suppression)
                       ' BeginInvoke queues the clicks on the removal window's message loop, so
                       ' they run after this tick has returned rather than inside it.
                       s.BeginInvoke(Sub()
                                         s.BoutonManche(1).Focus()
                                         s.BoutonManche(1).PerformClick()
                                         s.Button1.PerformClick()
                                     End Sub)
                   End If
               End Sub
        Cliquer(Forms.principal.BoutonSupprManche)

        ' Race 2 is removed, race 3 moves up to take its place and the last slot is emptied.
        Assert.Equal({"1 2 3", "2 3 1", "  "}, {Manche(0), Manche(1), Manche(2)})
        Assert.Equal("4", pointageManche(0, 0, 1))
        ' The whole removal shows three message boxes.
        Assert.Equal(3, boites.Count)
    End Sub

    <Fact>
    Public Sub AnnulerLaSuppressionGardeToutesLesManches()
        Courir()
        ' The confirmation box is answered Cancel, so no race is removed.
        reponse = DialogResult.Cancel
        agir = Sub(f)
                   If TypeOf f Is Dialogchoixclasse Then
                       DirectCast(f, Dialogchoixclasse).ListBox1.SelectedIndex = 0
                   Else
                       Dim s = DirectCast(f, suppression)
                       s.BeginInvoke(Sub()
                                         ' Asks for race 1 to be removed directly, instead of
                                         ' through its button.
                                         s.supprimerManche(0)
                                         s.Button1.PerformClick()
                                     End Sub)
                   End If
               End Sub
        Cliquer(Forms.principal.BoutonSupprManche)

        Assert.Equal({"1 2 3", "3 2 1", "2 3 1"}, {Manche(0), Manche(1), Manche(2)})
        ' Only the confirmation box appears; nothing follows the cancel.
        Assert.Single(boites)
    End Sub

    <Fact>
    Public Sub LaBoiteAProposMontreLeProduitSaVersionEtSonCopyright()
        Dim textes As String() = Nothing
        agir = Sub(f)
                   Dim a = DirectCast(f, AboutBox1)
                   ' The texts are read before OK closes the box.
                   textes = {a.Text, a.LabelProductName.Text, a.LabelVersion.Text, a.LabelCopyright.Text, a.LabelCompanyName.Text}
                   a.OKButton.PerformClick()
               End Sub
        Forms.principal.ÀProposToolStripMenuItem.PerformClick()

        Dim programme = GetType(AboutBox1).Assembly
        ' Each label is built from the program's assembly attributes, with the title and version
        ' prefixed by their translated words.
        Assert.Equal({trans("AProposDe") & " " & programme.GetCustomAttribute(Of AssemblyTitleAttribute)().Title,
                      programme.GetCustomAttribute(Of AssemblyProductAttribute)().Product,
                      trans("Version") & " " & programme.GetName().Version.ToString(),
                      programme.GetCustomAttribute(Of AssemblyCopyrightAttribute)().Copyright,
                      programme.GetCustomAttribute(Of AssemblyCompanyAttribute)().Company}, textes)
    End Sub

    <Fact>
    Public Sub LOuvertureAutomatiqueDesExportsCocheeEstGardeePourLeProchainDemarrage()
        Dim reglages = Global.WindowsApplication1.My.Settings
        Dim avant = reglages.LanceAutoApp
        ' Only the settings files of the test host are deleted, so Reload returns the defaults.
        For Each f In Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "user.config", SearchOption.AllDirectories).Where(Function(c) c.Contains("WindowsApplication1.Tests"))
            File.Delete(f) ' as at a first start: no setting saved yet
        Next
        reglages.Reload()
        Dim menu = Forms.principal.LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem
        Try
            ' Unchecked first, so the click turns the option on whatever it was.
            menu.Checked = False
            menu.PerformClick()
            Assert.True(reglages.LanceAutoApp)
            reglages.Save()
            ' Save then Reload reads the value back from the file, as at the next start.
            reglages.Reload()
            Assert.True(reglages.LanceAutoApp)
            Assert.Equal("A"c, reglages.touche1) ' a setting left unread is saved with its default
            menu.PerformClick()
            Assert.False(reglages.LanceAutoApp)
        Finally
            ' The value from before the test is restored and saved, even if an assertion fails.
            reglages.LanceAutoApp = avant
            reglages.Save()
        End Try
    End Sub
End Class
