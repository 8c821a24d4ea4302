' Records the passages of competitors during one manche of a class group and keeps a live ranking
' by lap count. An identifier typed or picked in the ranking grid is matched against the
' registrant rows whose class belongs to the group, its row index goes into the next free slot of
' pointageManche, classementPermanent updates compteTours and the order of classeManche, and both
' grids and the exchange.wpe snapshot are refreshed. Insertions, deletions, replacements and undo
' rewrite pointageManche and then replay it to rebuild the ranking. Imports from XLS, text or the
' clipboard feed identifiers through controlerSiInscrit, while the simulator writes random
' registrants through ValiderSimul. Option Compare Text makes the = and Like string comparisons
' below ignore case.
Option Compare Text

Public Class pointage
    ''' <summary>
    ''' Start time of the chronometer, set in Button4_Click and subtracted from Now on each Timer1
    ''' tick.
    ''' </summary>
    Dim heuredepart As Date
    ''' <summary>
    ''' Elapsed chronometer time, rebuilt on every tick only to be formatted into Label6.
    ''' </summary>
    Dim ecoule As Date
    ''' <summary>
    ''' One-based number of the next passage, so the count of recorded passages is numeroSuivant - 1
    ''' and the last one sits at index numeroSuivant - 2; MesureListemanche recomputes it after
    ''' every change.
    ''' </summary>
    Public numeroSuivant As Integer
    ''' <summary>
    ''' Cell address in the passage list read just before an edit, so the same cell can be
    ''' reselected once the list has been rebuilt.
    ''' </summary>
    Dim Xposition, Yposition As Integer
    ''' <summary>
    ''' Iteration counter of the simulation loops; setting it to 50000 ends a running continuous
    ''' simulation at its next test.
    ''' </summary>
    Dim simulstop As Integer
    ''' <summary>
    ''' When True, datagridclassement appends the group's registrants who have no passage yet below
    ''' the ranking, so they can be picked with the mouse.
    ''' </summary>
    Dim ListeInscrits As Boolean = False
    ''' <summary>
    ''' Set once the chronometer has been started, so that a second press asks before resetting it.
    ''' </summary>
    Dim marqChrono As Boolean

    ''' <summary>
    ''' Shared keyboard navigation for the buttons, the menu strip and the default-letter box: Space
    ''' and PageDown go back to the entry box, PageUp moves to the passage list and, past 20
    ''' passages, selects the row of the last passage, whose index is numeroSuivant - 2.
    ''' </summary>
    Sub touchesgen(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Space
                TextBox1.Focus()
            Case Keys.PageDown
                TextBox1.Focus()
            Case Keys.PageUp
                DataGridView3.Focus()
                If numeroSuivant > 20 Then DataGridView3(3, numeroSuivant - 2).Selected = True
        End Select
    End Sub

    ''' <summary>
    ''' Closing with at least one passage recorded first sets simulstop to end any continuous
    ''' simulation, then asks two questions; answering No to the first or Yes to the second cancels
    ''' the close. With no passage the form closes straight away, and in both cases the end is
    ''' logged, the manche index reset, data saved and principal.grise called.
    ''' </summary>
    Private Sub pointage_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim reponse As Integer
        If numeroSuivant > 1 Then
            simulstop = 50000
            reponse = MsgBox(trans("LaManEstElleTerm"), MsgBoxStyle.YesNo)
            If reponse = vbNo Then
                e.Cancel = True
                Exit Sub
            End If
            reponse = MsgBox(trans("ResteCharPiste"), MsgBoxStyle.YesNo)
            If reponse = vbYes Then
                e.Cancel = True
                Exit Sub
            End If


        End If

        ' nManche is zero-based throughout this form, so one is added for display; this log line
        ' must run before nManche is reset below.
        LogMessages(Now + " *** " + trans("FinPtgeManN") + " " + (nManche + 1).ToString + " " + trans("classe") + " " + listeClasses(nGroupe) + " ***")
        SeparateurLog()

        nManche = 0
        pointagEnCours = False
        identitecompet.sauvegarde()
        principal.grise()

    End Sub


    Private Sub pointage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.Control = True AndAlso e.KeyCode = Keys.S Then
            identitecompet.SauvegardeSurDemande()
        End If

    End Sub


    ''' <summary>
    ''' Translates the captions, shows the group's classes, picks the manche index, refuses a manche
    ''' when the index has reached 20, then restores the passage count, the ranking and both grids
    ''' from whatever pointageManche already holds for this manche and group.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' textes

        Button3.Text = trans("Valider")
        ToolStripMenuItem1.Text = trans("InsererAuDessus")
        ToolStripMenuItem2.Text = trans("SupprNum")
        ModifierLeNuméroToolStripMenuItem.Text = trans("RemplNum")
        Label2.Text = trans("Classe(s):")
        Label4.Text = trans("ManN") + trans(":")

        Label10.Text = trans("LetParDef")
        Button1.Text = trans("FinMan")
        SimulateurToolStripMenuItem.Text = trans("Simulateur")
        SimulerunnuméroToolStripMenuItem.Text = trans("SimulUnNum")
        SimulationcontinueToolStripMenuItem.Text = trans("SimulContinue")
        Simulation200numérosToolStripMenuItem.Text = trans("Simul200Num")
        FindesimulationToolStripMenuItem.Text = trans("FinSimul")
        ImportationToolStripMenuItem.Text = trans("Importer")
        ImporterUneListeDinscritsToolStripMenuItem.Text = trans("ImporterListInscr1Col")
        CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1.Text = trans("CollerColCopierWin")
        FormatXlsToolStripMenuItem.Text = trans("FormatXLS")
        FormatTxtToolStripMenuItem.Text = trans("FormatTxt")
        PersonnaliserToolStripMenuItem.Text = trans("Personnaliser")
        TouchesDuPavéNumériqueToolStripMenuItem.Text = trans("TouPaveNum")
        AnnulationToolStripMenuItem.Text = trans("Annuler")
        SupprimerLaDernièreEntréeToolStripMenuItem.Text = trans("SupprDernEntr") + " (Ctrl+Z)"
        OptionToolStripMenuItem.Text = trans("Options")
        AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem.Text = trans("AffListInscrPtSouris")
        TSBenregistrer.Text = trans("Enregistrer")
        Button4.Text = trans("Chrono")
        Label7.Text = trans("PresserEspSaisirPass")
        Label8.Text = trans("ClasstManche")

        Me.Text = trans("PtgeMan") + " - WindPointage"

        marqChrono = False
        ' Joins all ten class slots of the group; empty slots only add separator spaces.
        Label3.Text = groupeClasses(nGroupe, 0) + "  " + groupeClasses(nGroupe, 1) + "  " + groupeClasses(nGroupe, 2) + "  " + groupeClasses(nGroupe, 3) + "  " + groupeClasses(nGroupe, 4) + "  " + groupeClasses(nGroupe, 5) + "  " + groupeClasses(nGroupe, 6) + "  " + groupeClasses(nGroupe, 7) + "  " + groupeClasses(nGroupe, 8) + "  " + groupeClasses(nGroupe, 9)

        ' nManche is taken from nombreManches as refreshed by compterlesmanches, and Label5 below
        ' shows it plus one.
        compterlesmanches()
        nManche = nombreManches

        ' At index 20 the form warns and closes; numeroSuivant is set to 1 first so FormClosing
        ' skips its confirmation questions, and Exit Sub stops the loading steps that follow.
        If nManche = 20 Then
            beepBeep()
            MsgBox(trans("HelasWPQue") + " " + CStr(20) + " " + trans("manches"))
            numeroSuivant = 1

            Me.Close()

            Exit Sub

        End If

        SeparateurLog()
        LogMessages(Now + " *** " + trans("ChargtPtgeManN") + " " + CStr(nManche + 1) + " " + trans("classe") + " " + listeClasses(nGroupe) + " ***")


        ' Recounting the filled slots lets a manche that already has passages resume numbering
        ' after its last one.
        MesureListemanche()

        Label1.Text = numeroSuivant
        Label5.Text = nManche + 1

        ' The ranking is rebuilt from scratch on load, through Verifclasseaclasser for each
        ' recorded slot.
        refaireleclassement()

        TextBox1.Focus()
        listemontantecomplete()
        pointagEnCours = True

        ' With CheckOnClick the menu item flips its Checked state itself, which the click handler
        ' then copies into ListeInscrits.
        AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem.CheckOnClick = True

    End Sub
    ''' <summary>
    ''' Scans pointageManche for the first empty slot and sets numeroSuivant one past it; for
    ''' example slots 0 to 4 filled and slot 5 empty give a = 5 and numeroSuivant = 6. The scan
    ''' stops at 4000 slots, and it only gives the true count while the slots stay filled without
    ''' gaps, which supprime, insere and SupprimeDernierEntre preserve.
    ''' </summary>
    Sub MesureListemanche()

        Dim a As Integer = 0
        Do Until pointageManche(a, nManche, nGroupe) = Nothing
            a = a + 1
            If a > 3999 Then Exit Do
        Loop
        numeroSuivant = a + 1

    End Sub
    ''' <summary>
    ''' Validates the typed identifier: an empty box only regains focus, otherwise the default
    ''' letter is applied, the passage is recorded if the identifier belongs to the group, and the
    ''' data is saved after every passage.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' valider un passage
        ' ===================

        If TextBox1.Text = Nothing Then

            TextBox1.Focus()
            Exit Sub
        End If


        TextBox1.Focus()


        ' Must run before the lookup, so that a typed 123 is searched as the default letter
        ' followed by 123.
        lettrepardefaut()

        validerSiInscrit()

        identitecompet.sauvegarde()


        Application.DoEvents()



    End Sub

    ''' <summary>
    ''' Records the passage, then empties the entry box and redraws the ranking grid; shared by the
    ''' Validate button and by picks in the ranking grid.
    ''' </summary>
    Overloads Sub validerSiInscrit()
        ' valider un passage
        ' ===================


        controlerSiInscrit()
        TextBox1.Clear()
        TextBox1.Focus()
        datagridclassement()

    End Sub
    ''' <summary>
    ''' Scans registrant rows 1 to 250 for the first whose column 5 equals the typed text and whose
    ''' column 3 is one of the group's ten classes. A match writes that row index into the next free
    ''' slot and refreshes the count, ranking, passage list and exchange file. With no match, the
    ''' user may still record the identifier: noninscrit is called and the method calls itself again
    ''' to repeat the lookup; when 250 registrants already exist, the identifier is only refused and
    ''' logged.
    ''' </summary>
    Overloads Sub controlerSiInscrit()
        Dim i As Integer
        For i = 1 To 250

            If (inscrits(5, i) = UCase(TextBox1.Text)) AndAlso (inscrits(3, i) = groupeClasses(nGroupe, 0) Or inscrits(3, i) = groupeClasses(nGroupe, 1) Or inscrits(3, i) = groupeClasses(nGroupe, 2) Or inscrits(3, i) = groupeClasses(nGroupe, 3) Or inscrits(3, i) = groupeClasses(nGroupe, 4) Or inscrits(3, i) = groupeClasses(nGroupe, 5) Or inscrits(3, i) = groupeClasses(nGroupe, 6) Or inscrits(3, i) = groupeClasses(nGroupe, 7) Or inscrits(3, i) = groupeClasses(nGroupe, 8) Or inscrits(3, i) = groupeClasses(nGroupe, 9)) Then
                ' numeroSuivant - 1 is the zero-based index of the first free slot, so the passage
                ' is appended after the last one.
                pointageManche(numeroSuivant - 1, nManche, nGroupe) = i
                Application.DoEvents()
                ' Recounting moves numeroSuivant one further, and the label then shows the number
                ' the next passage will get.
                MesureListemanche()
                Label1.Text = CStr(numeroSuivant)


                classementPermanent(i)
                ' Up to and including the fourth passage the whole list is rebuilt, which also
                ' sets up its four columns; afterwards only the new row is appended.
                If numeroSuivant < 5 Then
                    listemontantecomplete()
                Else
                    AjouterLigneListeMontante()
                End If
                ' The exchange snapshot is rewritten after every passage so it always reflects the
                ' current state of the manche.
                echangeliste()
                Exit Sub
            End If

        Next
        beepBeep()

        ' nbInscrits is refreshed before being compared with the 250-row capacity that every
        ' registrant loop here assumes.
        compterLesNoms()

        If nbInscrits = 250 Then
            MsgBox("  " + UCase(TextBox1.Text) + " " + trans("pasInscrCetteCla") + " " + trans("PasPossibInscrCarDeja") + " " + CStr(250) + " " + trans("inscrits"), MsgBoxStyle.Critical)
            enregistrevenement(UCase(TextBox1.Text) + " " + trans("pasInscrCetteCla") + " " + trans("PasPossibInscrCarDeja") + " " + CStr(250) + " " + trans("inscrits"))

        Else

            Dim reponse1 As Integer = MsgBox("  " + UCase(TextBox1.Text) + " " + trans("pasInscrCetteCla") + " " + trans("Faut-ilLePointer"), MsgBoxStyle.YesNo)
            LogMessages(Now + " " + UCase(TextBox1.Text) + " " + trans("pasInscrCetteCla") + " " + trans("Faut-ilLePointer"))
            If reponse1 = vbYes Then
                LogMessages(Now + " " + trans("RepOui"))
                noninscrit(UCase(TextBox1.Text))
                controlerSiInscrit()
            Else
                LogMessages(Now + " " + trans("RepNon"))

            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one lap to refchar and keeps classeManche ordered by laps, most first, with ties in the
    ''' order competitors reached that lap count. A first passage is appended at the first 0 slot.
    ''' Otherwise the competitor moves up to the first position whose lap count is below its new
    ''' count. Example: [7, 3, 9] with laps 2, 1, 1; when 9 passes it reaches 2 laps, position 1
    ''' holds 3 with 1 lap, so 3 shifts down and the order becomes [7, 9, 3].
    ''' </summary>
    Sub classementPermanent(ByVal refchar As Integer)
        Dim loop1 As Integer
        Dim posmieuxplace As Integer
        Dim lgcompteTM As Integer
        compteTours(refchar, nManche) += 1
        posmieuxplace = Array.IndexOf(classeManche, refchar)
        ' A competitor not yet ranked has exactly one lap, so the end of the ranked entries is
        ' already its correct place.
        If posmieuxplace = -1 Then ' rajouter un char
            Dim rang As Integer = 0
            rang = Array.IndexOf(classeManche, 0)
            classeManche(rang) = refchar
            Exit Sub
        End If
        ' modifier le classement général

        lgcompteTM = compteTours(refchar, nManche)
        If posmieuxplace > -1 Then


            ' The first entry with fewer laps than the new count marks where the competitor
            ' belongs; entries before it have at least as many laps.
            For loop1 = 0 To 249
                If compteTours(classeManche(loop1), nManche) < lgcompteTM Then
                    If posmieuxplace = loop1 Then
                        Exit Sub
                    ElseIf posmieuxplace > loop1 Then
                        ' Shifts the entries between the target position and the competitor's old
                        ' position down by one, overwriting its old slot, so no entry is
                        ' duplicated or lost.
                        For loop2 = posmieuxplace To loop1 + 1 Step -1
                            classeManche(loop2) = classeManche(loop2 - 1)
                        Next
                        classeManche(loop1) = refchar
                        Exit Sub
                    Else
                        ' The competitor already sits before that entry, so its order does not
                        ' change.
                        Exit Sub
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Simulates one passage with a random registrant from ListeHazard, redrawing until the pick
    ''' does not appear among the recent passages. While numeroSuivant is at most two thirds of
    ''' nbchars every earlier passage is checked; after that only a trailing window is checked.
    ''' Example: nbchars = 30 and numeroSuivant = 25 check slots 5 to 23. Because / yields a Double,
    ''' a bound such as 6.67 for nbchars = 10 is rounded when assigned to the Integer loop counter.
    ''' </summary>
    Sub simul1(ByVal nbchars As Integer, ByVal ListeHazard As Array)

        Dim refaleat As Integer
        Dim refchar As String

        Dim rand As New Random
        Dim loop1 As Integer
        Dim ListeAlea() As Integer
        ListeAlea = ListeHazard
    RepeterChoixAlea:
        refaleat = rand.Next(nbchars)
        Select Case numeroSuivant
            Case Is <= 2 * nbchars / 3
                For loop1 = 0 To numeroSuivant - 2

                    If pointageManche(loop1, nManche, nGroupe) = CStr(ListeAlea(refaleat)) Then
                        GoTo RepeterChoixAlea
                    End If


                Next loop1

            Case Else
                For loop1 = numeroSuivant - (2 * nbchars / 3) To numeroSuivant - 2

                    If pointageManche(loop1, nManche, nGroupe) = CStr(ListeAlea(refaleat)) Then
                        GoTo RepeterChoixAlea
                    End If


                Next loop1

        End Select


        ' The identifier is shown in the entry box so the simulated passage can be seen while it
        ' is recorded.
        TextBox1.Text = inscrits(5, ListeAlea(refaleat))
        refchar = inscrits(0, ListeAlea(refaleat))

        ValiderSimul(refchar)


        TextBox1.Clear()
        TextBox1.Focus()
        ' Same full-rebuild-or-append rule as for a typed passage.
        If numeroSuivant < 5 Then
            listemontantecomplete()
        Else
            AjouterLigneListeMontante()
        End If


        datagridclassement()

    End Sub
    ''' <summary>
    ''' Records one simulated passage exactly as a matched identifier is recorded, without the
    ''' registrant lookup, and logs it as a simulation entry; the passage list is left to the
    ''' caller.
    ''' </summary>
    Private Sub ValiderSimul(ByVal refchar As String)

        pointageManche(numeroSuivant - 1, nManche, nGroupe) = refchar


        ' Application.DoEvents here also lets the end-of-simulation menu item run while a
        ' simulation loop is in progress.
        Application.DoEvents()


        MesureListemanche()
        Label1.Text = CStr(numeroSuivant)


        classementPermanent(refchar)

        echangeliste()

        LogMessages(Now + " " + trans("SaisieSIMUL") + " " + inscrits(5, refchar))

    End Sub
    ''' <summary>
    ''' Appends only the latest passage to the passage list. After the recount it sits at index
    ''' numeroSuivant - 2, shown as that index plus one. Rows whose name column matches the
    ''' translated NONINSCRIT pattern have columns 1 to 3 drawn in red. With fewer than two passages
    ''' the colouring and final selection are skipped.
    ''' </summary>
    Private Sub AjouterLigneListeMontante()

        MesureListemanche()
        Dim rowlist(3) As String
        Dim rang As Integer

        rang = numeroSuivant - 2
        rowlist(0) = rang + 1
        rowlist(1) = inscrits(5, pointageManche(rang, nManche, nGroupe))
        rowlist(2) = inscrits(2, pointageManche(rang, nManche, nGroupe))
        rowlist(3) = inscrits(1, pointageManche(rang, nManche, nGroupe))

        DataGridView3.Rows.Add(rowlist)
        If numeroSuivant < 3 Then
            Exit Sub
        End If
        ' Like is used as a pattern match against the translated text, and with Option Compare
        ' Text it ignores case.
        If CStr(DataGridView3(3, DataGridView3.Rows.Count - 1).Value) Like trans("NONINSCRIT") Then
            For loop1 = 1 To 3
                DataGridView3(loop1, rang).Style.ForeColor = Color.Red
            Next
        End If

        DataGridView3(2, DataGridView3.Rows.Count - 1).Selected = True
    End Sub
    ''' <summary>
    ''' Rebuilds the ranking grid from scratch with place, identifier, first name, name and laps for
    ''' every ranked competitor, then, if enabled, the group's unranked registrants.
    ''' </summary>
    Sub datagridclassement()
        Dim rang As Integer
        Dim rgclassemnt As Integer
        DataGridView1.Rows.Clear()
        DataGridView1.RowsDefaultCellStyle.ForeColor = Color.Black
        With DataGridView1
            .ColumnCount = 5

            'propriétés des colonnes
            .Columns(0).Name = trans("Place") ' "Pl."
            .Columns(0).Width = 40
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).Name = trans("Num")
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(1).Width = 55
            .Columns(2).Name = trans("Prenom")
            .Columns(2).Width = 75
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(3).Name = trans("Nom")
            .Columns(3).Width = 120
            .Columns(4).Name = trans("Tours")
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(4).Width = 50


            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersDefaultCellStyle.BackColor = Color.Navy

        End With


        ' The ranking is filled from index 0 with 0 marking its end, so the index of the first 0
        ' equals the number of ranked competitors; with no 0 at all IndexOf gives -1 and no row is
        ' added.
        rang = Array.IndexOf(classeManche, 0)

        For rgclassemnt = 1 To rang
            Dim row(4) As String
            row(0) = CStr(rgclassemnt)
            row(1) = inscrits(5, classeManche(rgclassemnt - 1))
            row(2) = inscrits(2, classeManche(rgclassemnt - 1))
            row(3) = inscrits(1, classeManche(rgclassemnt - 1))
            row(4) = compteTours(classeManche(rgclassemnt - 1), nManche)


            DataGridView1.Rows.Add(row)
        Next
        ' Unranked registrants are only listed below the ranked rows so that place numbers stay
        ' aligned with row positions.
        If ListeInscrits = True Then ListeInscritsNonClasses(rang)

    End Sub
    ''' <summary>
    ''' Walks registrant rows 1 to 250 and offers every one whose class belongs to the group to
    ''' AjouterListeNonClasses, which drops those already ranked.
    ''' </summary>
    Private Sub ListeInscritsNonClasses(ByVal lgclassemnt As Integer)

        For loop1 = 1 To 250

            If inscrits(3, loop1) = groupeClasses(nGroupe, 0) Or inscrits(3, loop1) = groupeClasses(nGroupe, 1) Or inscrits(3, loop1) = groupeClasses(nGroupe, 2) Or inscrits(3, loop1) = groupeClasses(nGroupe, 3) Or inscrits(3, loop1) = groupeClasses(nGroupe, 4) Or inscrits(3, loop1) = groupeClasses(nGroupe, 5) Or inscrits(3, loop1) = groupeClasses(nGroupe, 6) Or inscrits(3, loop1) = groupeClasses(nGroupe, 7) Or inscrits(3, loop1) = groupeClasses(nGroupe, 8) Or inscrits(3, loop1) = groupeClasses(nGroupe, 9) Then
                AjouterListeNonClasses(lgclassemnt, loop1)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds a registrant without place or lap count, in dark green, unless it is among the first
    ''' lgclassemnt ranking entries. Picking such a row with a double-click or Enter records a
    ''' passage for it through SelectParClicListe.
    ''' </summary>
    Private Sub AjouterListeNonClasses(ByVal lgclassemnt As Integer, ByVal refchar As Integer)
        Dim classe As Integer
        For classe = 0 To lgclassemnt - 1
            If classeManche(classe) = refchar Then Exit Sub
        Next
        Dim rowclass() As String

        Dim row1(4) As String
        row1(0) = ""
        row1(1) = inscrits(5, refchar)
        row1(2) = inscrits(2, refchar)
        row1(3) = inscrits(1, refchar)
        row1(4) = ""

        rowclass = row1
        DataGridView1.Rows.Add(rowclass)

        For classe = 1 To 3
            DataGridView1(classe, DataGridView1.RowCount - 1).Style.ForeColor = Color.DarkGreen

        Next
    End Sub
    ''' <summary>
    ''' Builds a 92 by 5 string table and serializes it with SoapFormatter to WP-data\exchange.wpe
    ''' under My Documents. Row 0 holds the first six class names and the one-based manche number,
    ''' rows 1 to 20 the last twenty passages, oldest first, and rows 22 to 91 the first seventy
    ''' ranking entries with their laps. A write failure is reported through listedeserreurs without
    ''' stopping the passage entry.
    ''' </summary>
    Sub echangeliste()

        Dim rang As Integer
        Dim loop0, loop1 As Integer
        Dim chemin As String
        Dim sauv5 As System.IO.Stream
        Dim transfer As System.Runtime.Serialization.Formatters.Soap.SoapFormatter
        Dim myException As Exception

        Dim pointagemancheirremplac(91, 4) As String
        pointagemancheirremplac(0, 0) = groupeClasses(nGroupe, 0) + " " + groupeClasses(nGroupe, 1) + " " + groupeClasses(nGroupe, 2) + " " + groupeClasses(nGroupe, 3) + " " + groupeClasses(nGroupe, 4) + " " + groupeClasses(nGroupe, 5)
        pointagemancheirremplac(0, 1) = nManche + 1
        rang = numeroSuivant - 1

        For loop0 = 1 To 20

            ' Rows are aligned to the end: with 3 passages, rows 1 to 17 stay empty and rows 18 to
            ' 20 get passages 1 to 3; with 25 passages, row 1 gets passage 6 from slot 5.
            If rang - 20 + loop0 > 0 Then
                pointagemancheirremplac(loop0, 0) = rang - 20 + loop0
                pointagemancheirremplac(loop0, 1) = inscrits(5, pointageManche(rang - 21 + loop0, nManche, nGroupe))
                pointagemancheirremplac(loop0, 2) = inscrits(2, pointageManche(rang - 21 + loop0, nManche, nGroupe))
                pointagemancheirremplac(loop0, 3) = inscrits(1, pointageManche(rang - 21 + loop0, nManche, nGroupe))
                pointagemancheirremplac(loop0, 4) = inscrits(6, pointageManche(rang - 21 + loop0, nManche, nGroupe))
            End If

        Next

        ' maintenant, les tops (éventuels) du classement général
        For loop1 = 1 To 70
            ' Rank positions beyond the ranked count hold 0, so those rows read registrant row 0
            ' and lap index 0.
            pointagemancheirremplac(loop1 + 21, 0) = inscrits(5, classeManche(loop1 - 1))
            pointagemancheirremplac(loop1 + 21, 1) = inscrits(2, classeManche(loop1 - 1))
            pointagemancheirremplac(loop1 + 21, 2) = inscrits(1, classeManche(loop1 - 1))
            pointagemancheirremplac(loop1 + 21, 3) = compteTours(classeManche(loop1 - 1), nManche)
            pointagemancheirremplac(loop1 + 21, 4) = inscrits(6, classeManche(loop1 - 1))
        Next

        Try
            chemin = (My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\exchange.wpe").ToString
            ' exchange.wpe contient les pointages en cours, pour le remplacement d'un inscrit.
            sauv5 = System.IO.File.Create(chemin)

            transfer = New System.Runtime.Serialization.Formatters.Soap.SoapFormatter
            transfer.Serialize(sauv5, pointagemancheirremplac)
            sauv5.Close()
        Catch myException

            listedeserreurs(myException.Message, trans("PtgeEcrFicUtilis") + " - sub echangeliste ")

        End Try


        Application.DoEvents()
    End Sub
    Sub listemontante()


        listemontantecomplete()


    End Sub
    ''' <summary>
    ''' Rebuilds the whole passage list from pointageManche, one row per recorded slot with its
    ''' one-based number, identifier, first name and name. It then colours the NONINSCRIT rows red
    ''' across all four columns and, from two passages on, selects the last row.
    ''' </summary>
    Sub listemontantecomplete()
        Dim rowmont() As String
        Dim rang As Integer

        Dim loop2 As Integer
        DataGridView3.Rows.Clear()
        With DataGridView3

            .ColumnCount = 4


            .Columns(0).Width = 40
            .Columns(1).Width = 60
            .Columns(2).Width = 75

            .Columns(3).Width = 120
        End With

        ' Runs from slot 0 to numeroSuivant - 2, so no row is added when numeroSuivant is 1.
        For rang = 0 To numeroSuivant - 2
            Dim row(3) As String

            row(0) = rang + 1
            row(1) = inscrits(5, pointageManche(rang, nManche, nGroupe))
            row(2) = inscrits(2, pointageManche(rang, nManche, nGroupe))
            row(3) = inscrits(1, pointageManche(rang, nManche, nGroupe))

            rowmont = row

            DataGridView3.Rows.Add(rowmont)
        Next

        For rang = 0 To DataGridView3.RowCount - 1
            If CStr(DataGridView3(3, rang).Value) Like trans("NONINSCRIT") Then


                For loop2 = 0 To 3
                    DataGridView3(loop2, rang).Style.ForeColor = Color.Red

                Next

            End If
        Next

        If numeroSuivant < 3 Then
            Exit Sub
        End If
        DataGridView3(2, numeroSuivant - 2).Selected = True
    End Sub
    Private Sub ModifierLeNuméroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifierLeNuméroToolStripMenuItem.Click
        remplacer()
    End Sub
    ''' <summary>
    ''' Replaces the registrant of the selected passage. The passage number comes from column 0 of
    ''' the current row, the new identifier must belong to the group, and the slot then receives the
    ''' value from VoileVersReference. Ranking and exchange file are rebuilt because one changed
    ''' passage can shift any position.
    ''' </summary>
    Private Sub remplacer()

        Dim rangpos, refrempl As Integer
        Dim refcharforcer, char_remplacant As String

        rangpos = DataGridView3.CurrentRow.Index

        Xposition = DataGridView3.CurrentCellAddress.X
        Yposition = DataGridView3.CurrentCellAddress.Y


        ' An empty column 0 means the row carries no passage number, so there is nothing to
        ' replace.
        If CStr(DataGridView3(0, rangpos).Value) = Nothing Then
            beepBeep()
            MsgBox(trans("ImpossibleCellVide"), MsgBoxStyle.Exclamation, "WindPointage")

            Exit Sub

        End If

        ' Column 0 holds the one-based passage number, so the slot changed below is refrempl - 1.
        refrempl = DataGridView3(0, rangpos).Value

        beepBeep()
        ' Whichever cell is current supplies the text shown in the prompt and in the log.
        refcharforcer = DataGridView3.CurrentCell.Value

        char_remplacant = InputBox(trans("ParQuelNumVoulRempl") + " " + refcharforcer + trans("?"), "WindPointage")
        If char_remplacant = "" Then Exit Sub


        For loop1 As Integer = 1 To 250

            If inscrits(5, loop1) = UCase(char_remplacant) AndAlso (inscrits(3, loop1) = groupeClasses(nGroupe, 0) Or inscrits(3, loop1) = groupeClasses(nGroupe, 1) Or inscrits(3, loop1) = groupeClasses(nGroupe, 2) Or inscrits(3, loop1) = groupeClasses(nGroupe, 3) Or inscrits(3, loop1) = groupeClasses(nGroupe, 4) Or inscrits(3, loop1) = groupeClasses(nGroupe, 5) Or inscrits(3, loop1) = groupeClasses(nGroupe, 6) Or inscrits(3, loop1) = groupeClasses(nGroupe, 7) Or inscrits(3, loop1) = groupeClasses(nGroupe, 8) Or inscrits(3, loop1) = groupeClasses(nGroupe, 9)) Then
                pointageManche(refrempl - 1, nManche, nGroupe) = VoileVersReference(UCase(char_remplacant), nGroupe)

                listemontantecomplete()

                ' Replaying every passage is needed because classementPermanent only handles an
                ' added passage, not a changed one.
                modifierclassementPermanent()

                datagridclassement()

                echangeliste()

                DataGridView3(1, rangpos).Selected = True

                LogMessages(Now + " " + refcharforcer + " " + trans("estRemplPar") + " " + char_remplacant + " " + trans("enCoursPtgeManN") + " " + CStr(nManche + 1) + " " + trans("classe") + " " + listeClasses(nGroupe) + " " + trans("atPassageN") + " " + CStr(refrempl))

                Exit Sub
            End If

        Next loop1


        beepBeep()
        MsgBox("  " + UCase(char_remplacant) + " " + trans("pasInscrCetteCla"))
        LogMessages(Now + " *** " + trans("EchecRemplPtgeManN") + " " + CStr(nManche + 1) + ", " + UCase(char_remplacant) + " " + trans("pasInscrLaCla") + " " + listeClasses(nGroupe) + ". " + trans("PasDeModif"))

    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click

        supprime()


    End Sub
    ''' <summary>
    ''' Deletes the selected passage after confirmation, shifting every later slot up by one so
    ''' pointageManche keeps no gap. Example: five passages in slots 0 to 4 and passage 2 deleted:
    ''' slots 1 to 3 take the values of slots 2 to 4, slot 4 takes the already empty slot 5 and is
    ''' then cleared, leaving four passages.
    ''' </summary>
    Sub supprime()
        Dim reponse As Integer
        Dim loop1 As Integer
        Dim idpasse As Integer
        Dim rangpos As Integer = DataGridView3.CurrentRow.Index

        Xposition = DataGridView3.CurrentCellAddress.X
        Yposition = DataGridView3.CurrentCellAddress.Y


        If CStr(DataGridView3(0, rangpos).Value) = Nothing Then
            beepBeep()
            MsgBox(trans("ImpossibleCellVide"), MsgBoxStyle.Exclamation, "WindPointage")

            Exit Sub

        End If
        idpasse = DataGridView3(0, rangpos).Value

        beepBeep()
        reponse = MsgBox(CStr(DataGridView3(1, rangpos).Value) + " " + trans("vaEtreSuppr"), MsgBoxStyle.OkCancel, "WindPointage")
        If reponse = vbCancel Then Exit Sub

        loop1 = 0
        ' Counts the filled slots the same way as MesureListemanche, capped at 4000.
        Do Until pointageManche(loop1, nManche, nGroupe) = Nothing
            loop1 = loop1 + 1
            If loop1 > 3999 Then Exit Do
        Loop

        For loop12 As Integer = idpasse - 1 To loop1 - 1
            pointageManche(loop12, nManche, nGroupe) = pointageManche(loop12 + 1, nManche, nGroupe)
        Next

        pointageManche(loop1 - 1, nManche, nGroupe) = Nothing

        MesureListemanche()

        listemontante()
        ' The list is one row shorter now, so a selection on the former last row moves up one row
        ' to stay inside the grid.
        If Yposition = numeroSuivant - 1 Then Yposition = Yposition - 1
        If Yposition > 0 Then DataGridView3(Xposition, Yposition).Selected = True

        modifierclassementPermanent()
        datagridclassement()
        Label1.Text = CStr(numeroSuivant)

        echangeliste()

    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        insere()


    End Sub
    ''' <summary>
    ''' Inserts a passage above the selected one. The typed identifier must belong to the group, its
    ''' registrant row index is stored in the freed slot, and the ranking is replayed. Example: five
    ''' passages in slots 0 to 4 and an insertion above passage 3: slots 5 to 2 take the values of
    ''' slots 4 to 1, then slot 2 receives the new row index, giving old 0, old 1, new, old 2, old
    ''' 3, old 4.
    ''' </summary>
    Sub insere()
        Dim loop1 As Integer
        Dim loop6 As Integer
        Dim idpasse As Integer
        Dim positionavantinsert As Integer
        Dim char_gendarme As String

        Dim rangpos As Integer = DataGridView3.CurrentRow.Index

        Xposition = DataGridView3.CurrentCellAddress.X
        Yposition = DataGridView3.CurrentCellAddress.Y


        If CStr(DataGridView3(0, rangpos).Value) = Nothing Then
            beepBeep()
            MsgBox(trans("ImpossibleCellVide"), MsgBoxStyle.Exclamation, "WindPointage")

            Exit Sub

        End If
        idpasse = DataGridView3(0, rangpos).Value


        char_gendarme = InputBox(trans("QuelNumCharInserDess"), "WindPointage")
        If char_gendarme = "" Then Exit Sub

        For loop1 = 1 To 250
            If inscrits(5, loop1) = UCase(char_gendarme) AndAlso (inscrits(3, loop1) = groupeClasses(nGroupe, 0) Or inscrits(3, loop1) = groupeClasses(nGroupe, 1) Or inscrits(3, loop1) = groupeClasses(nGroupe, 2) Or inscrits(3, loop1) = groupeClasses(nGroupe, 3) Or inscrits(3, loop1) = groupeClasses(nGroupe, 4) Or inscrits(3, loop1) = groupeClasses(nGroupe, 5) Or inscrits(3, loop1) = groupeClasses(nGroupe, 6) Or inscrits(3, loop1) = groupeClasses(nGroupe, 7) Or inscrits(3, loop1) = groupeClasses(nGroupe, 8) Or inscrits(3, loop1) = groupeClasses(nGroupe, 9)) Then
                Exit For
            End If

        Next


        ' A For loop that ends without Exit For leaves its counter one past the limit, so 251
        ' means no registrant of the group matched.
        If loop1 = 251 Then
            beepBeep()

            MsgBox("  " + UCase(char_gendarme) + " " + trans("pasInscrCetteCla"))
            Exit Sub
        End If


        loop6 = 0
        Do Until pointageManche(loop6, nManche, nGroupe) = Nothing
            loop6 = loop6 + 1
            If loop6 > 3999 Then Exit Do
        Loop

        positionavantinsert = loop6

        ' Moves entries down from the first empty slot toward the insertion point; the loop12 <> 0
        ' guard avoids reading index -1 when inserting above the first passage.
        For loop12 As Integer = positionavantinsert To idpasse - 1 Step -1

            If loop12 <> 0 Then pointageManche(loop12, nManche, nGroupe) = pointageManche(loop12 - 1, nManche, nGroupe)
        Next

        ' Stores the registrant row index, as controlerSiInscrit does for a typed passage.
        pointageManche(idpasse - 1, nManche, nGroupe) = loop1

        loop1 = 0
        MesureListemanche()

        listemontante()

        DataGridView3(Xposition, Yposition).Selected = True

        modifierclassementPermanent()
        datagridclassement()
        Label1.Text = CStr(numeroSuivant)

        echangeliste()
    End Sub
    ''' <summary>
    ''' Clears the ranking and this manche's lap counts for registrants 1 to 250, then replays every
    ''' recorded passage in order through classementPermanent. The result matches what live entry of
    ''' the same sequence would have produced; needed after any edit that is not a plain append.
    ''' </summary>
    Sub modifierclassementPermanent()
        Dim loop8 As Integer
        Dim loop1 As Integer
        Dim loop12 As Integer

        Array.Clear(classeManche, 0, classeManche.Length - 1)


        For loop8 = 1 To 250
            compteTours(loop8, nManche) = Nothing
        Next

        ' recalculer le classement

        loop12 = 0
        Do Until pointageManche(loop12, nManche, nGroupe) = Nothing
            loop12 = loop12 + 1
            If loop12 > 3999 Then Exit Do
        Loop

        For loop1 = 0 To loop12 - 1
            Dim refchar As Integer
            refchar = pointageManche(loop1, nManche, nGroupe)
            classementPermanent(refchar)
            Application.DoEvents()


        Next
    End Sub

    ''' <summary>
    ''' Recomputes the ranking on load: counts the filled slots, clears the ranking and this
    ''' manche's lap counts, hands each slot index to Verifclasseaclasser and then redraws the
    ''' ranking grid.
    ''' </summary>
    Sub refaireleclassement()

        Dim loop8, loop12, loop1 As Integer

        loop12 = 0
        Do Until pointageManche(loop12, nManche, nGroupe) = Nothing
            loop12 = loop12 + 1
            If loop12 > 3999 Then Exit Do
        Loop
        Array.Clear(classeManche, 0, classeManche.Length - 1)
        For loop8 = 1 To 250
            compteTours(loop8, nManche) = Nothing
        Next

        For loop1 = 0 To loop12 - 1

            Verifclasseaclasser(loop1)
        Next

        datagridclassement()
    End Sub
    ''' <summary>
    ''' Prefixes the default letter when the entry starts with a digit; with lettre = "F", a typed
    ''' 123 becomes F123, while an entry starting with a letter is kept.
    ''' </summary>
    Sub lettrepardefaut()
        If IsNumeric(Strings.Left(TextBox1.Text, 1)) = True Then
            TextBox1.Text = lettre + TextBox1.Text
            Exit Sub
        End If
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        touchesgen(e)
    End Sub
    ''' <summary>
    ''' Each change of the default-letter box returns focus to the entry box; numeric text is
    ''' ignored and anything else is stored uppercase in lettre.
    ''' </summary>
    Private Sub TextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
        TextBox1.Focus()

        If IsNumeric(TextBox7.Text) = True Then Exit Sub
        lettre = UCase(TextBox7.Text)

    End Sub

    ''' <summary>
    ''' Ends the manche: Inscriptions.RetirerLesNonInscrits runs first, then closing goes through
    ''' the FormClosing questions, which can still cancel the close.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Inscriptions.RetirerLesNonInscrits()

        Me.Close()



    End Sub


    ''' <summary>
    ''' Simulates one passage. Registrant rows 1 to nbInscrits whose class belongs to the group are
    ''' gathered into ListeSimul, with nbchars counting them, and simul1 picks one.
    ''' </summary>
    Private Sub SimulerunnuméroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimulerunnuméroToolStripMenuItem.Click


        Dim nbchars As Integer

        ' Setup - ranger les char pointables dans ListeSimul
        compterLesNoms()
        Dim ListeSimul(nbInscrits) As Integer
        For loop1 = 1 To nbInscrits
            If inscrits(3, loop1) = groupeClasses(nGroupe, 0) Or inscrits(3, loop1) = groupeClasses(nGroupe, 1) Or inscrits(3, loop1) = groupeClasses(nGroupe, 2) Or inscrits(3, loop1) = groupeClasses(nGroupe, 3) Or inscrits(3, loop1) = groupeClasses(nGroupe, 4) Or inscrits(3, loop1) = groupeClasses(nGroupe, 5) Or inscrits(3, loop1) = groupeClasses(nGroupe, 6) Or inscrits(3, loop1) = groupeClasses(nGroupe, 7) Or inscrits(3, loop1) = groupeClasses(nGroupe, 8) Or inscrits(3, loop1) = groupeClasses(nGroupe, 9) Then
                ListeSimul(nbchars) = inscrits(0, loop1)
                nbchars += 1
            End If
        Next

        simul1(nbchars, ListeSimul)


    End Sub


    ''' <summary>
    ''' Simulates up to 5000 passages in a row with the same candidate list. The loop ends early
    ''' when simulstop is set to 50000 by the end-of-simulation menu item or by closing the form,
    ''' which can run during the loop because each passage calls Application.DoEvents.
    ''' </summary>
    Private Sub SimulationcontinueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimulationcontinueToolStripMenuItem.Click
        Dim nbchars As Integer
        ' Setup - ranger les char pointables dans ListeSimul
        compterLesNoms()

        Dim ListeSimul(nbInscrits) As Integer
        For loop1 = 1 To nbInscrits
            If inscrits(3, loop1) = groupeClasses(nGroupe, 0) Or inscrits(3, loop1) = groupeClasses(nGroupe, 1) Or inscrits(3, loop1) = groupeClasses(nGroupe, 2) Or inscrits(3, loop1) = groupeClasses(nGroupe, 3) Or inscrits(3, loop1) = groupeClasses(nGroupe, 4) Or inscrits(3, loop1) = groupeClasses(nGroupe, 5) Or inscrits(3, loop1) = groupeClasses(nGroupe, 6) Or inscrits(3, loop1) = groupeClasses(nGroupe, 7) Or inscrits(3, loop1) = groupeClasses(nGroupe, 8) Or inscrits(3, loop1) = groupeClasses(nGroupe, 9) Then
                ListeSimul(nbchars) = inscrits(0, loop1)
                nbchars += 1
            End If
        Next


        simulstop = 0
        Do While simulstop < 5000
            ' Once On Error Resume Next is active, any runtime error in a simulated passage is
            ' skipped and the loop goes on with the next one.
            On Error Resume Next
            simul1(nbchars, ListeSimul)
            simulstop += 1
            TextBox1.Refresh()

        Loop

    End Sub

    ''' <summary>
    ''' Simulates 200 passages through simul1000, which does not touch the grids, and redraws the
    ''' passage list and ranking once at the end.
    ''' </summary>
    Private Sub Simulation200numérosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Simulation200numérosToolStripMenuItem.Click
        Dim nbchars As Integer

        ' Setup - ranger les char pointables dans ListeSimul
        compterLesNoms()
        Dim ListeSimul(nbInscrits) As Integer
        For loop1 = 1 To nbInscrits
            If inscrits(3, loop1) = groupeClasses(nGroupe, 0) Or inscrits(3, loop1) = groupeClasses(nGroupe, 1) Or inscrits(3, loop1) = groupeClasses(nGroupe, 2) Or inscrits(3, loop1) = groupeClasses(nGroupe, 3) Or inscrits(3, loop1) = groupeClasses(nGroupe, 4) Or inscrits(3, loop1) = groupeClasses(nGroupe, 5) Or inscrits(3, loop1) = groupeClasses(nGroupe, 6) Or inscrits(3, loop1) = groupeClasses(nGroupe, 7) Or inscrits(3, loop1) = groupeClasses(nGroupe, 8) Or inscrits(3, loop1) = groupeClasses(nGroupe, 9) Then
                ListeSimul(nbchars) = inscrits(0, loop1)
                nbchars += 1
            End If
        Next


        simulstop = 0
        Do While simulstop < 200
            On Error Resume Next

            simul1000(nbchars, ListeSimul)
            simulstop += 1
            Application.DoEvents()

        Loop


        TextBox1.Clear()
        TextBox1.Focus()
        listemontante()
        datagridclassement()

    End Sub
    ''' <summary>
    ''' Same random pick and recent-passage window as simul1, recording the passage through
    ''' ValiderSimul but leaving the entry box and grids to the caller.
    ''' </summary>
    Private Sub simul1000(ByVal nbchars As Integer, ByVal listehazard As Array)

        Dim refaleat As Integer
        Dim refchar As String

        Dim rand As New Random
        Dim loop1 As Integer
        Dim ListeAlea() As Integer
        ListeAlea = listehazard

    RepeterChoixAlea:
        refaleat = rand.Next(nbchars)
        Select Case numeroSuivant
            Case Is <= 2 * nbchars / 3
                For loop1 = 0 To numeroSuivant - 2

                    If pointageManche(loop1, nManche, nGroupe) = CStr(ListeAlea(refaleat)) Then
                        GoTo RepeterChoixAlea
                    End If


                Next loop1

            Case Else
                For loop1 = numeroSuivant - (2 * nbchars / 3) To numeroSuivant - 2

                    If pointageManche(loop1, nManche, nGroupe) = CStr(ListeAlea(refaleat)) Then
                        GoTo RepeterChoixAlea
                    End If


                Next loop1

        End Select


        TextBox1.Text = inscrits(5, ListeAlea(refaleat))
        refchar = inscrits(0, ListeAlea(refaleat))

        ValiderSimul(refchar)

    End Sub

    ''' <summary>
    ''' Raising simulstop above both loop limits makes the running simulation loop stop at its next
    ''' test.
    ''' </summary>
    Private Sub FindesimulationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindesimulationToolStripMenuItem.Click
        simulstop = 50000


    End Sub

    ''' <summary>
    ''' Starts the chronometer, or restarts it from zero after confirmation when it has already been
    ''' started; the timer then updates the display once per second.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' chronomètre

        Dim reponse As Integer

        If marqChrono = True Then
            reponse = MsgBox(trans("RAZChrono"), MsgBoxStyle.YesNo)
            If reponse = vbYes Then
                GoTo suite
            Else : Exit Sub
            End If

        End If
Suite:
        heuredepart = Now

        Timer1.Interval = 1000

        Timer1.Start()
        marqChrono = True

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        Label6.Visible = True
        ' The elapsed TimeSpan is turned into a time of day by parsing its text, so 1:05:09
        ' elapsed shows as 1:05:09.
        ecoule = CDate(Now.Subtract(heuredepart).ToString)
        Label6.Text = ecoule.ToString("H:mm:ss")

    End Sub

    ''' <summary>
    ''' While the entry box has focus it is white and the hint label is hidden, and the last passage
    ''' row is selected so the latest entry stays in view.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus


        DataGridView1.ClearSelection()
        TextBox1.BackColor = Color.White
        Label7.Visible = False
        If DataGridView3.RowCount > 0 Then
            DataGridView3(1, DataGridView3.RowCount - 1).Selected = True

        End If
    End Sub


    ''' <summary>
    ''' Arrow and PageUp keys move focus from the entry box to the passage list or the ranking, and
    ''' Ctrl+Z removes the last passage.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode

            Case Keys.PageUp
                DataGridView3.Focus()

                If numeroSuivant > 20 Then DataGridView3(3, numeroSuivant - 2).Selected = True

            Case Keys.Right
                DataGridView1.Focus()

            Case Keys.Up
                DataGridView3.Focus()
        End Select


        If e.KeyCode = Keys.Z And My.Computer.Keyboard.CtrlKeyDown Then

            SupprimeDernierEntre()

        End If

    End Sub

    ''' <summary>
    ''' Filters typed characters: digits and letters pass, letters in uppercase; the numeric-keypad
    ''' keys / * - + . are replaced by the characters stored in My.Settings touche1 to touche5;
    ''' control characters such as Backspace pass; anything else is discarded through e.Handled.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        If Char.IsDigit(e.KeyChar) Then
            e.KeyChar = UCase(e.KeyChar)
            Exit Sub
        End If

        ' Under Option Compare Text the pattern [A-Z] also matches lowercase letters.
        If e.KeyChar Like "[A-Z]" Or e.KeyChar Like "[a-z]" Then
            e.KeyChar = UCase(e.KeyChar)
            Exit Sub
        End If
        If e.KeyChar Like "[/]" Then
            e.KeyChar = My.Settings.touche1
            Exit Sub
        End If
        If e.KeyChar Like "[*]" Then
            e.KeyChar = My.Settings.touche2
            Exit Sub
        End If
        If e.KeyChar Like "[-]" Then
            e.KeyChar = My.Settings.touche3
            Exit Sub
        End If
        If e.KeyChar Like "[+]" Then
            e.KeyChar = My.Settings.touche4
            Exit Sub
        End If
        If e.KeyChar Like "[.]" Then
            e.KeyChar = My.Settings.touche5
            Exit Sub
        End If
        If Char.IsControl(e.KeyChar) Then

            Exit Sub

        End If

        e.Handled = True

    End Sub

    ''' <summary>
    ''' A right-click on a non-empty passage cell selects it and opens the context menu for
    ''' insertion, deletion and replacement at the mouse position.
    ''' </summary>
    Private Sub DataGridView3_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView3.CellMouseClick
        If e.Button = MouseButtons.Right AndAlso e.RowIndex > -1 AndAlso e.ColumnIndex > -1 Then
            If DataGridView3(e.ColumnIndex, e.RowIndex).Value Is Nothing = False Then
                DataGridView3(e.ColumnIndex, e.RowIndex).Selected = True


                Ctextmnulistemontante.Show(MousePosition)
            End If
        End If
    End Sub

    Private Sub DataGridView3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView3.GotFocus

    End Sub


    ''' <summary>
    ''' Insert and Delete in the passage list insert or delete at the current row, Space and
    ''' PageDown return to the entry box, Right moves to the ranking, and Ctrl+Z removes the last
    ''' passage.
    ''' </summary>
    Private Sub DataGridView3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView3.KeyDown

        Select Case e.KeyCode

            Case Keys.Insert
                insere()
            Case Keys.Delete
                supprime()
            Case Keys.Space

                DataGridView3.ClearSelection()

                TextBox1.Focus()
            Case Keys.PageDown

                TextBox1.Focus()

            Case Keys.Right

                DataGridView1.Focus()
        End Select


        If e.KeyCode = Keys.Z And My.Computer.Keyboard.CtrlKeyDown Then

            SupprimeDernierEntre()

        End If
    End Sub

    ''' <summary>
    ''' Leaving the passage list clears the selection in both grids, so only the focused grid shows
    ''' a highlight.
    ''' </summary>
    Private Sub DataGridView3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView3.LostFocus
        DataGridView3.ClearSelection()
        DataGridView1.ClearSelection()

    End Sub

    ''' <summary>
    ''' A click on a filled ranking cell also selects the identifier column of the same row, which
    ''' SelectParClicListe later reads.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick

        If e.RowIndex = -1 Then Exit Sub

        If DataGridView1(e.ColumnIndex, e.RowIndex).Value Is Nothing = False Then
            DataGridView1(e.ColumnIndex, e.RowIndex).Selected = True
            DataGridView1(1, e.RowIndex).Selected = True
        End If

    End Sub


    ''' <summary>
    ''' The row index is captured first because SelectParClicListe redraws the ranking grid, after
    ''' which the identifier of the same row index is reselected.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        Dim rowIdx As Integer

        If e.RowIndex = -1 Then Exit Sub


        rowIdx = DataGridView1.CurrentRow.Index

        SelectParClicListe()

        DataGridView1(1, rowIdx).Selected = True


    End Sub


    ''' <summary>
    ''' Entering the ranking grid selects the identifier of the first row.
    ''' </summary>
    Private Sub DataGridView1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.GotFocus

        If DataGridView1.RowCount > 0 Then
            DataGridView1(1, 0).Selected = True

        End If
    End Sub


    ''' <summary>
    ''' Space leaves the ranking for the entry box, Enter records a passage for the current row the
    ''' same way a double-click does, Left moves to the passage list, and Ctrl+Z removes the last
    ''' passage.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        Dim rowIdx As Integer

        If e.KeyCode = Keys.Space Then
            DataGridView1.ClearSelection()
            TextBox1.Focus()
        End If
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Enter Then
            e.Handled = True

            rowIdx = DataGridView1.CurrentRow.Index

            SelectParClicListe()
            DataGridView1.Focus()

            DataGridView1(1, rowIdx).Selected = True


        End If

        If e.KeyCode = Keys.Left Then DataGridView3.Focus()


        If e.KeyCode = Keys.Z And My.Computer.Keyboard.CtrlKeyDown Then

            SupprimeDernierEntre()

        End If

    End Sub

    Private Sub DataGridView1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.LostFocus
        DataGridView1.ClearSelection()
        DataGridView3.ClearSelection()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        listemontantecomplete()
    End Sub

    ''' <summary>
    ''' A red entry box with the hint label shown warns that typed identifiers are not going into
    ''' the entry box.
    ''' </summary>
    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        TextBox1.BackColor = Color.Red
        Label7.Visible = True


    End Sub
    ''' <summary>
    ''' Opens the dialog for the numeric-keypad characters that TextBox1_KeyPress substitutes.
    ''' </summary>
    Private Sub TouchesDuPavéNumériqueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouchesDuPavéNumériqueToolStripMenuItem.Click

        Dialogpersotouches.ShowDialog()

    End Sub

    Private Sub Button1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button1.KeyDown
        touchesgen(e)
    End Sub

    Private Sub Button2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        touchesgen(e)
    End Sub


    Private Sub Button3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button3.KeyDown
        touchesgen(e)
    End Sub

    Private Sub Button4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button4.KeyDown
        touchesgen(e)
    End Sub

    Private Sub MenuStrip1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MenuStrip1.KeyDown
        touchesgen(e)
    End Sub
    ''' <summary>
    ''' Records a passage for the identifier in column 1 of the current ranking row, following the
    ''' same validation and save steps as the Validate button. The default letter is not applied
    ''' because the value already comes from the registrant table; a row without an identifier does
    ''' nothing.
    ''' </summary>
    Private Sub SelectParClicListe()

        Dim rangpos As Integer
        Dim num As String

        rangpos = DataGridView1.CurrentRow.Index
        num = DataGridView1(1, rangpos).Value
        If num = Nothing Then Exit Sub

        TextBox1.Text = num

        validerSiInscrit()

        identitecompet.sauvegarde()


        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Undoes the most recent passage: its slot is cleared, the matching last row of the passage
    ''' list is removed, numeroSuivant drops by one, and the ranking and exchange file are rebuilt.
    ''' Example: with 7 passages, numeroSuivant is 8, slot 6 and row 6 go, and numeroSuivant becomes
    ''' 7. The list rows must match the slots one to one, as the list builders keep them.
    ''' </summary>
    Sub SupprimeDernierEntre()

        Dim char_supp As String
        Dim refid As Integer
        beepBeep()

        MesureListemanche()
        ' With no recorded passage there is nothing to undo and the call only beeps.
        If numeroSuivant > 1 Then

            char_supp = inscrits(5, pointageManche(numeroSuivant - 2, nManche, nGroupe))
            refid = (numeroSuivant - 1)

            pointageManche(numeroSuivant - 2, nManche, nGroupe) = Nothing
            DataGridView3.Rows.RemoveAt(numeroSuivant - 2)
            numeroSuivant = numeroSuivant - 1
            Application.DoEvents()


            ' The lap counts cannot simply be decremented for one competitor, since its place
            ' among ties depends on the passage order, so the whole ranking is replayed.
            modifierclassementPermanent()

            Application.DoEvents()

            datagridclassement()

            Application.DoEvents()
            Label1.Text = CStr(numeroSuivant)
            echangeliste()


            LogMessages(Now + " " + char_supp + " " + trans("estSupprPtgeManN") + " " + CStr(nManche + 1) + " " + trans("classe") + " " + groupeClasses(nGroupe, 0) + " " + trans("atPassageN") + " " + CStr(refid) + " (Ctrl+z)")
            identitecompet.sauvegarde()
        End If
    End Sub


    Private Sub SupprimerLaDernièreEntréeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerLaDernièreEntréeToolStripMenuItem.Click

        SupprimeDernierEntre()

    End Sub

    ''' <summary>
    ''' Copies the menu check state into ListeInscrits and redraws the ranking so the unranked
    ''' registrants appear or disappear at once.
    ''' </summary>
    Private Sub AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem.Click
        If AffichageDeLaListeDesInscritsPourPointageAvecLaSourisToolStripMenuItem.Checked = True Then
            ListeInscrits = True
        Else
            ListeInscrits = False
        End If

        datagridclassement()
    End Sub

    Private Sub TSBenregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBenregistrer.Click
        TSBenregistrer.Visible = False
        identitecompet.SauvegardeSurDemande()
        TSBenregistrer.Visible = True
    End Sub


    ''' <summary>
    ''' Imports a column of identifiers from column A of the first worksheet of a chosen XLS file.
    ''' Spaces are removed and each identifier goes through controlerSiInscrit in order, as if
    ''' typed. The first empty cell ends the import, then the ranking is redrawn, the import logged
    ''' and the data saved; any failure while reading reports the message and leaves the passages
    ''' already recorded in place.
    ''' </summary>
    Private Sub FormatXlsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatXlsToolStripMenuItem.Click
        ' importer un liste d'inscrits sur une colonne sous windowns avec le format xls

        Dim fichierchoisi As String
        Dim loop1 As Integer


        ' The next passage number before the import, logged as the number from which the imported
        ' passages start.
        Dim refNppointage As Integer = nbPointagesSurManche(nManche, nGroupe) + 1

        Dim listeinscrir(4000) As String

        Inscriptions.OpenFileDialog1.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\").ToString

        ' CDLG pointage xls
        Dim reponse As Integer = Inscriptions.OpenFileDialog1.ShowDialog()
        Select Case reponse
            Case = vbCancel
                GoTo sortie
        End Select
        fichierchoisi = Inscriptions.OpenFileDialog1.FileName


        Try
            Dim myDoc As New Bytescout.XLS.XLSDocument(fichierchoisi)


            Dim myWorksheet1 As Bytescout.XLS.Worksheet = myDoc.WorkBook.Worksheets(0)

            Dim lgfichier As Integer = myWorksheet1.LastRow + 1
            ' Rows are stored from index 1 upward to match the A1, A2 cell names.
            For loop1 = 1 To lgfichier

                listeinscrir(loop1) = myWorksheet1.Cell("A" & loop1.ToString).Value

            Next loop1

            For loop1 = 1 To lgfichier
                If listeinscrir(loop1) <> Nothing Then
                    listeinscrir(loop1) = listeinscrir(loop1).Trim(" ")
                    ' Removing every inner space makes an entry such as F 12 match the identifier
                    ' F12.
                    listeinscrir(loop1) = listeinscrir(loop1).Replace(" ", "")
                End If
            Next loop1

            ' A blank cell in the middle of the column also ends the import, so rows after it are
            ' not read.
            For loop1 = 1 To 3999
                If listeinscrir(loop1) <> Nothing Then
                    TextBox1.Text = listeinscrir(loop1)
                    controlerSiInscrit()

                    TextBox1.Clear()

                Else

                    datagridclassement()

                    TextBox1.Focus()
                    listeinscrir = Nothing
                    SeparateurLog()
                    LogMessages(Now + " " + trans("AjoutListFicXlsFinPtge"))
                    LogMessages(Now + " " + trans("AjoutListFic") + " " + fichierchoisi + " " + trans("aLaManN") + " " + CStr(nManche + 1) + " " + trans("classe") + " " + listeClasses(nGroupe) + " " + trans("aPartirDuPassN") + " " + CStr(refNppointage))
                    SeparateurLog()

                    identitecompet.sauvegarde()
                    Exit Sub
                End If
            Next loop1

            ToolStripMenuItem2.Enabled = True
            ToolStripMenuItem2.ForeColor = Color.Black
        Catch MyException As Exception
            MsgBox(trans("PbImport") + " " + trans("LeFicPeutEtreIncorrect") + vbCr + vbCr + MyException.Message, MsgBoxStyle.Critical)
            enregistrevenement(trans("PbImport") + " " + MyException.Message)

        End Try
sortie:


    End Sub
    ''' <summary>
    ''' Imports identifiers from a text file, keeping on each line the field before the first
    ''' Chr(separateur) character, read with the system default encoding. The fields are cleaned of
    ''' spaces and recorded one by one until the first empty entry, then the ranking is redrawn, the
    ''' import logged and the data saved. A read error only shows a format message and records
    ''' nothing.
    ''' </summary>
    Private Sub ImporterPointageTXT(ByVal separateur As Integer, ByVal fichierchoisi As String)
        Dim loop3 As Integer
        Dim refNppointage As Integer = nbPointagesSurManche(nManche, nGroupe) + 1

        Dim listeinscrir(4000) As String

        loop3 = 1

        ' maintenant, même fonction pour un fichier format txt

        Dim ligne As String
        Dim Tabs() As String


        Try
            Dim MyReader As New System.IO.StreamReader(fichierchoisi, System.Text.Encoding.Default)


            Do Until MyReader.Peek() = -1

                ligne = MyReader.ReadLine()

                ' With separateur 9, the tab character, a line F123, tab, Dupont keeps F123.
                Tabs = ligne.Split(Chr(separateur))

                listeinscrir(loop3) = Tabs(0)
                loop3 += 1
            Loop
            MyReader.Close()

        Catch MyException As Exception
            MsgBox(trans("FormatFicIncorrect"), MsgBoxStyle.Critical)
            listeinscrir = Nothing

            Exit Sub

        End Try
        ' loop3 ends one past the last line read, and that unused entry is Nothing, so it is
        ' skipped.
        For loop1 As Integer = 1 To loop3
            If listeinscrir(loop1) <> Nothing Then
                listeinscrir(loop1) = listeinscrir(loop1).Trim(" ")
                listeinscrir(loop1) = listeinscrir(loop1).Replace(" ", "")
            End If
        Next loop1

        For loop1 As Integer = 1 To 3999
            If listeinscrir(loop1) <> Nothing Then
                TextBox1.Text = listeinscrir(loop1)
                controlerSiInscrit()

                TextBox1.Clear()
            Else

                datagridclassement()
                TextBox1.Focus()
                listeinscrir = Nothing
                SeparateurLog()
                LogMessages(Now + " " + trans("AjoutListFicTxtFinPtge"))
                LogMessages(Now + " " + trans("AjoutListFic") + " " + fichierchoisi + " " + trans("aLaManN") + " " + CStr(nManche + 1) + " " + trans("classe") + " " + listeClasses(nGroupe) + " " + trans("aPartirDuPassN") + " " + CStr(refNppointage))
                SeparateurLog()

                identitecompet.sauvegarde()
                Exit Sub
            End If
        Next loop1

    End Sub

    Private Sub FormatTxtToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatTxtToolStripMenuItem.Click

        Dim fichierchoisi As String

        Inscriptions.OpenFileDialog4.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\").ToString
        ' CDLG pointage txt
        Dim reponse As Integer = Inscriptions.OpenFileDialog4.ShowDialog
        Select Case reponse
            Case = vbCancel
                Exit Sub
        End Select
        fichierchoisi = Inscriptions.OpenFileDialog4.FileName
        ' 9 is the tab character, so each line's first tab-separated field is imported.
        ImporterPointageTXT(9, fichierchoisi)


    End Sub


    ''' <summary>
    ''' Pastes a column of identifiers from the clipboard as passages, then redraws the ranking and
    ''' returns to the entry box.
    ''' </summary>
    Private Sub CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem1.Click
        CollerUneColonnePointage()
        datagridclassement()
        TextBox1.Focus()

    End Sub
    ''' <summary>
    ''' Imports passages from clipboard text. Lines are split on line feeds and only the first
    ''' tab-separated field of each is kept. The result is cleaned of Chr(30), carriage returns and
    ''' non-breaking spaces and recorded in order until the first empty entry. Example: text F1, CR
    ''' LF, F2, CR LF splits into F1 CR, F2 CR and an empty last part, so two passages are recorded
    ''' and the empty part ends the import.
    ''' </summary>
    Private Sub CollerUneColonnePointage()

        Dim refNppointage As Integer
        Dim loop1, loop2 As Integer
        Dim selection() As String
        Dim listeselect As DataObject
        Dim Ligneselection() As String
        Dim DonneeSelect(4000) As String
        Dim reponse As Integer

        Try

            loop1 = 1
            listeselect = New DataObject

            listeselect = Clipboard.GetDataObject()
            Ligneselection = Split(listeselect.GetText, vbLf, , CompareMethod.Text)
            ' UBound 0 means the text contains no line feed, which is taken as nothing to import.
            If UBound(Ligneselection) = 0 Then
                MsgBox(trans("LePressPapVide") + "," + vbCr + vbCr + trans("pasElemImport"), MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Every branch leaves the loop after the first line, so only that line is tested for a
            ' tab; a tab there triggers a single warning that only the first column is used.
            For loop2 = 0 To UBound(Ligneselection) - 1
                If Not Ligneselection(loop2).Contains(vbTab) Then Exit For

                reponse = MessageBox.Show(trans("LePressPapPlusColDon") + vbCr + vbCr + trans("SeulePremCol"), "WindPointage", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)


                If reponse = vbCancel Then Exit Sub
                Exit For

            Next loop2

            For loop2 = 0 To UBound(Ligneselection)
                selection = Split(Ligneselection(loop2), vbTab)
                Ligneselection(loop2) = selection(0)
                DonneeSelect(loop2) = Ligneselection(loop2)
                DonneeSelect(loop2) = DonneeSelect(loop2).Replace(Chr(30), "")
                ' Splitting on line feeds leaves the carriage return of each Windows line ending,
                ' which this trim removes.
                DonneeSelect(loop2) = DonneeSelect(loop2).Trim(Chr(13))
                DonneeSelect(loop2) = DonneeSelect(loop2).Trim(Chr(160))

            Next loop2

            refNppointage = nbPointagesSurManche(nManche, nGroupe) + 1
            loop1 = 0
            Do
                If DonneeSelect(loop1) <> Nothing Then
                    TextBox1.Text = DonneeSelect(loop1)
                    controlerSiInscrit()

                    TextBox1.Clear()
                Else

                    ' On the first empty entry the import is finished:
                    ' feuillede100.MarquagePremier is called, the import logged and saved, and the
                    ' clipboard cleared so the same column is not pasted twice.
                    feuillede100.MarquagePremier(0)

                    DonneeSelect = Nothing
                    SeparateurLog()
                    LogMessages(Now + " " + trans("AjoutListFinPtgeCopCol"))
                    LogMessages(Now + " " + trans("AjoutListCopCol") + ", " + trans("manN") + " " + CStr(nManche + 1) + " " + trans("classe") + " " + listeClasses(nGroupe) + " " + trans("aPartirDuPassN") + " " + CStr(refNppointage))
                    SeparateurLog()
                    identitecompet.sauvegarde()
                    Clipboard.Clear()

                    MsgBox(trans("ImportListTerm"), MsgBoxStyle.Information)

                    Exit Sub
                End If
                loop1 += 1
            Loop Until loop1 > 3999
        Catch MyException As Exception

            MsgBox(trans("PbOpCollage") + " " + MyException.Message, MsgBoxStyle.Critical)

            listedeserreurs(MyException.Message, " " + trans("PbImportFeuil100"))
            Exit Sub
        End Try
        Clipboard.Clear()

    End Sub


End Class
