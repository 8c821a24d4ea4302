Imports System.Reflection
Imports WindowsApplication1.My.MyProject

''' <summary>
''' The windows of the main menu: penalties, network view, keypad keys and the new .wpf of the
''' pilots shown in the results. A UI timer drives the modal windows: the window under test
''' through the test's own action, message boxes with OK.
''' </summary>
Public Class WindowsTests
    Implements IDisposable

    Private ReadOnly dossier As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "WP-data")
    ''' <summary>
    ''' This empty array is replaced in the constructor by the files already present. Dispose
    ''' deletes any file not in this list.
    ''' </summary>
    Private ReadOnly fichiersAvant As String() = {}
    ''' <summary>
    ''' Built as a field, so it records the log length before anything in this test writes to it.
    ''' </summary>
    Private ReadOnly journal As New GardeJournal
    Private pilote As Timer
    ''' <summary>
    ''' Holds an exception thrown inside the timer's action. On the timer it would reach the message
    ''' loop rather than the test, so Dispose throws it again, which still fails the test.
    ''' </summary>
    Private erreur As Exception
    Private chargements As Integer
    ''' <summary>
    ''' Load sets this flag and the action clears it. The timer ticks every 50 ms, so this lets the
    ''' action run once per load.
    ''' </summary>
    Private resultatsPrets As Boolean

    Public Sub New()
        Directory.CreateDirectory(dossier)
        fichiersAvant = Directory.GetFiles(dossier)
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        nGroupe = 0 : optRegleChar = 0
        ' As at the start of the program, the results window is made before any race exists.
        AdapteEcran()
        ' The handler is attached to the default instance, which outlives this test object.
        ' Dispose must remove it, or later tests would stack handlers.
        AddHandler Forms.resultats.Load, AddressOf ResultatsCharges
        ' The open competition: two LASER and two OPTIMIST, one race 1-2-3-4, its own file.
        groupeClasses(0, 0) = "LASER" : groupeClasses(0, 1) = "OPTIMIST"
        ' Entrants 1 and 2 are LASER and 3 and 4 are OPTIMIST, with sails 11 to 14. Race 0 passes
        ' them in the order 1, 2, 3, 4.
        For i = 1 To 4
            inscrits(0, i) = CStr(i) : inscrits(1, i) = "NOM" & i : inscrits(2, i) = "Prenom" & i
            inscrits(3, i) = If(i <= 2, "LASER", "OPTIMIST") : inscrits(4, i) = "Senior" : inscrits(5, i) = CStr(10 + i)
            pointageManche(i - 1, 0, 0) = CStr(i)
        Next
        ' These file names are checked again at the end of two tests, to show that they kept the
        ' open competition's file.
        NomFichierSeul = "ouverte" : DetailNomFichier = Path.Combine(dossier, "ouverte")
        laCompet = New competition With {.nom = "Coupe", .ville = "Brest", .categories = DetailNomFichier & Chr(191) & "0"}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If pilote IsNot Nothing Then pilote.Dispose()
        RemoveHandler Forms.resultats.Load, AddressOf ResultatsCharges
        For Each f In Directory.GetFiles(dossier).Except(fichiersAvant)
            File.Delete(f)
        Next
        journal.Dispose()
        ' The exception is thrown only after the cleanup above, so the files and the log are
        ' restored even when a test fails.
        If erreur IsNot Nothing Then Throw erreur
    End Sub

    ' Runs after the window's own Load handler, whose DoEvents let the timer tick before the grid is full.
    Private Sub ResultatsCharges(sender As Object, e As EventArgs)
        chargements += 1
        resultatsPrets = True
    End Sub

    Private Sub Piloter(agir As Action(Of Form))
        ' A new timer is made for each call, and Dispose disposes the last one.
        pilote = New Timer With {.Interval = 50}
        AddHandler pilote.Tick, Sub()
                                    ' This snapshot is taken because the action or DialogResult
                                    ' can close forms during the loop.
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
                                        If f.GetType().Name = "MessageBoxForm" Then
                                            f.DialogResult = DialogResult.OK
                                        Else
                                            Try
                                                agir(f)
                                            Catch ex As Exception
                                                erreur = ex
                                                ' Closing the form ends its ShowDialog, so a failing
                                                ' action cannot leave the test waiting forever.
                                                f.Close()
                                            End Try
                                        End If
                                    Next
                                End Sub
        pilote.Start()
    End Sub

    Private Shared Function Total(voile As String) As Integer
        Dim g = Forms.resultats.DataGridViewResultats
        ' Finds the first grid row whose column 1 (sail) equals voile and returns column 24 as an
        ' integer. First throws if no row matches.
        Return CInt(g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = voile).Cells(24).Value)
    End Function

    <Fact>
    Public Sub UnePenaliteSaisieSAjouteAuTotalDesResultatsEtUnTexteEstRefuse()
        ' The value "?" proves that the assignment below ran. Assert.Null then shows that the
        ' refused text left nothing stored.
        Dim apresRefus As String = "?"
        Dim totaux As New List(Of Integer)
        Piloter(Sub(f)
                    If TypeOf f Is resultats AndAlso resultatsPrets Then
                        resultatsPrets = False
                        totaux.Add(Total("12"))
                        f.Close()
                    End If
                    Dim d = TryCast(f, penalisation)
                    If d Is Nothing Then Exit Sub
                    Dim g = d.DataGridView1
                    g.CurrentCell = g(5, 1)
                    g.BeginEdit(True)
                    ' The first EndEdit should refuse "deux". The second EndEdit uses the editing
                    ' control that is still open after the refusal.
                    g.EditingControl.Text = "deux"
                    g.EndEdit()
                    apresRefus = inscrits(C_PENAL, 2)
                    g.EditingControl.Text = "5"
                    g.EndEdit()
                    d.Button1.PerformClick()
                End Sub)
        ' Results before, penalties, then results again. chargements of 2 shows that the window
        ' loaded both times, so totaux(1) comes from a fresh load after the penalty was saved.
        Forms.resultats.ShowDialog()
        Forms.penalisation.ShowDialog()
        Forms.resultats.ShowDialog()

        Assert.Equal(2, chargements)
        Assert.Null(apresRefus)
        Assert.Equal("5", inscrits(C_PENAL, 2))
        Assert.Equal(totaux(0) + 5, totaux(1))
    End Sub

    ' The other computer's competition: F7 and F31 of LASER, race 1 done, race 2 being scored.
    Private Shared Sub EcrireAutreOrdi(chemin As String, ParamArray passages As String())
        ' The bounds give two entrants and two races. Race 0 is already scored with passages 2
        ' then 1, and race 1 takes the given passages.
        Dim ins(10, 250) As String, pt(3, 1, 0) As String, gr(10, 10) As String
        ins(1, 1) = "MARTIN" : ins(2, 1) = "Anne" : ins(3, 1) = "LASER" : ins(5, 1) = "F7"
        ins(1, 2) = "DURAND" : ins(2, 2) = "Luc" : ins(3, 2) = "LASER" : ins(5, 2) = "F31"
        gr(0, 0) = "LASER"
        pt(0, 0, 0) = "2" : pt(1, 0, 0) = "1"
        For p = 0 To passages.Length - 1
            pt(p, 1, 0) = passages(p)
        Next
        ' The four objects go in the order entrants, passages, groups, competition, the same order
        ' in which chargertout's result is read back below.
        ensemble = New Object() {ins, pt, gr, New competition With {.nom = "Coupe distante", .date1 = Now}}
        sauvertout(chemin)
    End Sub

    Private Shared Function Passages() As String
        ' Only rows with a value in column 0 are kept. Each is written as column 1 / column 4, for
        ' example "F7/1".
        Return String.Join(" ", Forms.visualisation.DataGridView1.Rows.Cast(Of DataGridViewRow)().Where(Function(r) CStr(r.Cells(0).Value) <> "").Select(Function(r) r.Cells(1).Value & "/" & r.Cells(4).Value))
    End Function

    <Fact>
    Public Sub LaVueReseauMontreLaDerniereMancheDeLAutreOrdiEtSaMiseAJourSansToucherLaCompetitionOuverte()
        Dim chemin = Path.Combine(dossier, "autre ordi")
        EcrireAutreOrdi(chemin, "1", "2")
        Forms.visualisation.fichier = chemin & ".wpf"
        Forms.visualisation.actualiser()
        ' Passages 1 and 2 in race 1 give F7 and F31 one passage each.
        Assert.Equal("F7/1 F31/1", Passages())

        ' The file met while being written is passed over; the next tick reads the whole one.
        Dim complet = File.ReadAllBytes(chemin & ".wpf")
        Threading.Thread.Sleep(20)
        ' Keeping half the bytes mimics a file caught while it is being written. The view keeps
        ' the rows it already showed.
        File.WriteAllBytes(chemin & ".wpf", complet.Take(complet.Length \ 2).ToArray())
        Forms.visualisation.actualiser()
        Assert.Equal("F7/1 F31/1", Passages())
        EcrireAutreOrdi(chemin, "1", "2", "1")
        Forms.visualisation.actualiser()
        ' A third passage by entrant 1 raises F7's count to 2.
        Assert.Equal("F7/1 F31/1 F7/2", Passages())

        ' The open competition in the shared fields is untouched: entrant 1 is still NOM1 and
        ' entrant 2 still has sail 12. Race 0 still has 4 in fourth place, and race 1 is still
        ' empty.
        Assert.Equal({"NOM1", "12", "4"}, {inscrits(1, 1), inscrits(5, 2), pointageManche(3, 0, 0)})
        Assert.Null(pointageManche(0, 1, 0))
        Assert.Equal("Coupe", laCompet.nom)
        Assert.Equal(Path.Combine(dossier, "ouverte"), DetailNomFichier)
    End Sub

    <Fact>
    Public Sub LesTouchesDuPaveChoisiesSontTapeesDansLaCaseDePointage()
        Dim reglages = Global.WindowsApplication1.My.Settings
        Dim avant = {reglages.touche1, reglages.touche2, reglages.touche3, reglages.touche4, reglages.touche5}
        Try
            Piloter(Sub(f)
                        Dim d = TryCast(f, Dialogpersotouches)
                        If d Is Nothing Then Exit Sub
                        d.TextBox1.Text = "F" : d.TextBox2.Text = "G" : d.TextBox3.Text = "H" : d.TextBox4.Text = "I" : d.TextBox5.Text = "J"
                        d.OK_Button.PerformClick()
                    End Sub)
            Forms.Dialogpersotouches.ShowDialog()

            ' OnKeyPress is protected. Calling it through reflection raises KeyPress on the
            ' pointage box, whose handler may replace KeyChar. The keys map in order, so '/'
            ' becomes F and '.' becomes J.
            Dim frappe = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim tapes = ""
            For Each touche In "/*-+."
                Dim e As New KeyPressEventArgs(touche)
                frappe.Invoke(Forms.pointage.TextBox1, {e})
                tapes &= e.KeyChar
            Next
            Assert.Equal("FGHIJ", tapes)
        Finally
            reglages.touche1 = avant(0) : reglages.touche2 = avant(1) : reglages.touche3 = avant(2)
            reglages.touche4 = avant(3) : reglages.touche5 = avant(4)
            ' Save stores the restored keys, so the user's saved settings end up as they were.
            reglages.Save()
        End Try
    End Sub

    <Fact>
    Public Sub LeNouveauWpfDesPilotesAffichesNeTientQueCeuxLaEtLaCompetitionGardeSonFichier()
        Piloter(Sub(f)
                    If TypeOf f Is resultats AndAlso resultatsPrets Then
                        resultatsPrets = False
                        ' Run from the message loop as a menu click is, so the timer goes on ticking.
                        f.BeginInvoke(Sub()
                                          ' Selecting only OPTIMIST first means the export holds
                                          ' entrants 3 and 4 alone.
                                          Forms.resultats.ListBoxClasses.ClearSelected()
                                          Forms.resultats.ListBoxClasses.SelectedItem = "OPTIMIST"
                                          resultatsWPF.CreerWPF()
                                          f.Close()
                                      End Sub)
                    End If
                    Dim d = TryCast(f, DialogExportWPF)
                    If d Is Nothing Then Exit Sub
                    ' The name typed here becomes the file les optimist.wpf that chargertout reads
                    ' back below.
                    d.TextBox1.Text = "les optimist"
                    d.OK_Button.PerformClick()
                End Sub)
        Forms.resultats.ShowDialog()

        chargertout(Path.Combine(dossier, "les optimist.wpf"))
        Dim exporte As String(,) = ensemble(0)
        ' The exported entrants are renumbered from 1: NOM3 becomes entrant 1 and NOM4 entrant 2,
        ' and there is no third.
        Assert.Equal({"NOM3", "NOM4", Nothing}, {exporte(1, 1), exporte(1, 2), exporte(1, 3)})
        Assert.Equal("OPTIMIST", CType(ensemble(2), String(,))(0, 0))
        ' Loading the export through chargertout left the open competition's file names and its
        ' shared fields unchanged.
        Assert.Equal({"ouverte", Path.Combine(dossier, "ouverte")}, {NomFichierSeul, DetailNomFichier})
        Assert.Equal("NOM1", inscrits(1, 1))
        Assert.Equal("LASER", groupeClasses(0, 0))
    End Sub
End Class
