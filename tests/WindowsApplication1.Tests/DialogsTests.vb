Imports WindowsApplication1.My.MyProject

''' <summary>
''' The dialogs of the entrants, draw, scoring and sheet-of-100 windows, driven through the menus
''' and routines that open them. A UI timer answers every modal box: the dialog under test through
''' the test's own action, message boxes with Yes where offered, else Cancel (so SauverManche
''' writes no file), else OK.
''' </summary>
Public Class DialogsTests
    Implements IDisposable

    ''' <summary>
    ''' Files already in this folder when the test starts are kept, and Dispose deletes only those
    ''' that appear during the test.
    ''' </summary>
    Private ReadOnly dossier As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "WP-data")
    ''' <summary>
    ''' Empty by default, so when the folder does not exist yet, every file found in it at Dispose
    ''' counts as new.
    ''' </summary>
    Private ReadOnly fichiersAvant As String() = {}
    Private ReadOnly journal As New GardeJournal
    Private pilote As Timer

    ''' <summary>
    ''' The entrants, group and race arrays and the undo stack are shared program state read by the
    ''' default windows, so each test starts from empty tables with group 0 and race 0 selected.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(dossier) Then fichiersAvant = Directory.GetFiles(dossier)
        Array.Clear(inscrits, 0, inscrits.Length)
        Array.Clear(groupeClasses, 0, groupeClasses.Length)
        Array.Clear(pointageManche, 0, pointageManche.Length)
        PileOperationsInscriptions.Clear()
        nGroupe = 0
        nManche = 0
    End Sub

    ''' <summary>
    ''' The timer is disposed first so that no tick answers a box during cleanup.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If pilote IsNot Nothing Then pilote.Dispose()
        If Not Directory.Exists(dossier) Then Exit Sub
        For Each f In Directory.GetFiles(dossier).Except(fichiersAvant)
            File.Delete(f)
        Next
        journal.Dispose()
    End Sub

    ''' <summary>
    ''' A WinForms timer ticks on the UI thread, and its ticks keep running inside the message loop
    ''' of a modal ShowDialog. It can therefore fill and close the dialog while the menu click that
    ''' opened it is still blocked.
    ''' </summary>
    Private Sub Piloter(agir As Action(Of Form))
        pilote = New Timer With {.Interval = 50}
        AddHandler pilote.Tick, Sub()
                                    ' ToArray takes a snapshot because closing a form changes
                                    ' Application.OpenForms during the loop.
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
                                        ' Every other modal window goes to the test's action,
                                        ' which must ignore windows of any other type itself.
                                        If f.GetType().Name <> "MessageBoxForm" Then
                                            agir(f)
                                        Else
                                            Dim boutons = f.Controls.OfType(Of Button)().Select(Function(b) b.Text).ToList()
                                            ' Yes wins over Cancel, and Cancel over OK: a
                                            ' Yes/No/Cancel box gets Yes, an OK/Cancel box gets
                                            ' Cancel, and an OK-only box gets OK.
                                            f.DialogResult = If(boutons.Contains("Yes"), DialogResult.Yes, If(boutons.Contains("Cancel"), DialogResult.Cancel, DialogResult.OK))
                                        End If
                                    Next
                                End Sub
        pilote.Start()
    End Sub

    ''' <summary>
    ''' Fills column ligne of inscrits, whose rows hold number, name, first name, class, category,
    ''' sail and club; for example, ligne 3 gets number "3" and name "NOM3".
    ''' </summary>
    Private Shared Sub Inscrire(ligne As Integer, classe As String, categorie As String, voile As String, club As String)
        inscrits(0, ligne) = CStr(ligne)
        inscrits(1, ligne) = "NOM" & ligne
        inscrits(2, ligne) = "Prenom"
        inscrits(3, ligne) = classe
        inscrits(4, ligne) = categorie
        inscrits(5, ligne) = voile
        inscrits(6, ligne) = club
    End Sub

    ''' <summary>
    ''' Reads race 0 of group 0 up to its recorded count: stored entrant numbers "3" and "4" with a
    ''' count of 2 give "3,4".
    ''' </summary>
    Private Shared Function Manche() As String
        Return String.Join(",", Enumerable.Range(0, nbPointagesSurManche(0, 0)).Select(Function(i) pointageManche(i, 0, 0)))
    End Function

    <Fact>
    Public Sub RechercherRemplacerUnClubChangeChaqueInscritEtAnnulerLesRetablit()
        Inscrire(1, "LASER", "Junior", "11", "CVA")
        Inscrire(2, "LASER", "Junior", "12", "CVB")
        Inscrire(3, "LASER", "Senior", "13", "CVA")
        Piloter(Sub(f)
                    Dim d = TryCast(f, DialogRechercherRemplacer)
                    If d Is Nothing Then Exit Sub
                    d.ListBox1.SelectedItem = "CVA"
                    d.TextBox1.Text = "CV Nord"
                    d.OK_Button.PerformClick()
                End Sub)

        Forms.Inscriptions.ColonneClubsToolStripMenuItem.PerformClick()
        ' Only the two CVA clubs change; CVB at entrant 2 stays as it is.
        Assert.Equal({"CV Nord", "CVB", "CV Nord"}, {inscrits(6, 1), inscrits(6, 2), inscrits(6, 3)})

        ' The original clubs are expected back only after both undo clicks have run.
        Forms.Inscriptions.AnnulerDernièreOpérationToolStripMenuItem.PerformClick()
        Forms.Inscriptions.AnnulerDernièreOpérationToolStripMenuItem.PerformClick()
        Assert.Equal({"CVA", "CVB", "CVA"}, {inscrits(6, 1), inscrits(6, 2), inscrits(6, 3)})
    End Sub

    ''' <summary>
    ''' Sail 77 belongs to no entrant; the dialog offers the group's classes and the test picks
    ''' OPTIMIST.
    ''' </summary>
    <Fact>
    Public Sub UnNonInscritPointeDansUnGroupeDeDeuxClassesEstInscritDansLaClasseChoisie()
        groupeClasses(0, 0) = "LASER"
        groupeClasses(0, 1) = "OPTIMIST"
        Inscrire(1, "LASER", "Junior", "11", "CVA")
        Piloter(Sub(f)
                    Dim d = TryCast(f, Dialognoninscrit)
                    If d Is Nothing Then Exit Sub
                    d.ListBox1.SelectedItem = "OPTIMIST"
                    d.OK_Button.PerformClick()
                End Sub)

        Forms.pointage.MesureListemanche()
        Forms.pointage.TextBox1.Text = "77"
        Forms.pointage.controlerSiInscrit()

        ' Entrant 1 occupies column 1, so the new entrant is expected in column 2, and race 0 is
        ' expected to hold its number 2.
        Assert.Equal({"77", "OPTIMIST"}, {inscrits(5, 2), inscrits(3, 2)})
        Assert.Equal("2", Manche())
    End Sub

    <Fact>
    Public Sub ImporterSurLaFeuilleDe100RemplaceLaMancheOuLaComplete()
        groupeClasses(0, 0) = "LASER"
        For i = 1 To 4
            Inscrire(i, "LASER", "Junior", CStr(10 + i), "CVA")
        Next
        pointageManche(0, 0, 0) = "1"
        pointageManche(1, 0, 0) = "2"
        ' The dialog action reads this variable each time it runs, so changing it between pastes
        ' switches from replacing to completing.
        Dim remplacer As Boolean = True
        Piloter(Sub(f)
                    Dim d = TryCast(f, Dialogimportationf100)
                    If d Is Nothing Then Exit Sub
                    d.RadioButton1.Checked = remplacer
                    d.RadioButton2.Checked = Not remplacer
                    d.Button1.PerformClick()
                End Sub)

        ' Sails 13 and 14 are entrants 3 and 4, so replacing the race 1,2 gives "3,4"; completing
        ' it with 11, which is entrant 1, then gives "3,4,1".
        Clipboard.SetText("13" & vbCrLf & "14" & vbCrLf)
        Forms.feuillede100.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem.PerformClick()
        Assert.Equal("3,4", Manche())

        remplacer = False
        Clipboard.SetText("11" & vbCrLf)
        Forms.feuillede100.CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem.PerformClick()
        Assert.Equal("3,4,1", Manche())
    End Sub

    <Fact>
    Public Sub UnTirageUniquePourDeuxCategoriesDonneUnePlaceAChaqueInscrit()
        Inscrire(1, "LASER", "Junior", "11", "CVA")
        Inscrire(2, "LASER", "Senior", "12", "CVA")
        Inscrire(3, "LASER", "Junior", "13", "CVB")
        Inscrire(4, "LASER", "Senior", "14", "CVB")
        Forms.Inscriptions.actualiserBoxes() ' as the open entrants window has them
        Piloter(Sub(f)
                    Dim d = TryCast(f, Dialogtirageausortcategories)
                    If d Is Nothing Then Exit Sub
                    d.RadioButton1.Checked = True
                    d.OK_Button.PerformClick()
                End Sub)

        ' With RadioButton1 chosen, one draw over all four entrants is expected rather than one
        ' draw per category.
        Forms.Inscriptions.TirerAuSortToolStripMenuItem.PerformClick()

        ' One draw over the four: their first places are 1 to 4, each once.
        Dim premieres = Enumerable.Range(1, 4).Select(Function(i) CInt(Split(inscrits(8, i), " - ")(0))).OrderBy(Function(p) p)
        Assert.Equal({1, 2, 3, 4}, premieres)
    End Sub
End Class
