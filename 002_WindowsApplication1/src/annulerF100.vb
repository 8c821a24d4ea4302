' Keeps an undo history of edits to the passage lists held in pointageManche, one list per race
' and class, and turns the newest entry into a menu caption or reverses it. HistoriqueAnnulF100
' pushes each entry as a semicolon-separated string. composermessageannulationF100 only peeks at
' the top entry to label the menu. RetablirAnnulF100 also peeks, writes the log, and leaves the
' popping to RetablirSuppressionInsertionF100 and RetablirDisqualificationF100; afterwards it
' saves, reranks and redisplays. Every entry needs at least eleven fields: operation,
' sub-operation, start passage, end value, sail 1, sail 2, class, race, display passage, grid
' column and grid row. With Option Compare Text, every = and Select Case string test here ignores
' case.
Option Compare Text

Module annulerF100
    ''' <summary>
    ''' Last in, first out, so the newest edit is undone first; 2 is only the starting capacity and
    ''' the stack grows as needed.
    ''' </summary>
    Public PileOperationsF100 As New Stack(2)
    ''' <summary>
    ''' Holds the caption last written to the undo menu item; for an entry whose kind has no case
    ''' below, the previous caption is left in place.
    ''' </summary>
    Public InfoLigneMenuF100 As String

    ''' <summary>
    ''' Entries are stored as given, with no check of field count or format; the split and index
    ''' steps further down rely on the caller for both.
    ''' </summary>
    Sub HistoriqueAnnulF100(Historique As String)
        PileOperationsF100.Push(Historique)
    End Sub

    ''' <summary>
    ''' Never pops, so calling it after each push or undo keeps the menu caption in line with the
    ''' entry the next undo would reverse.
    ''' </summary>
    Sub composermessageannulationF100()

        Dim OpereF100 As String = vbNullString
        Dim SousOpereF100 As String = vbNullString
        Dim NumVoile1F100 As String = vbNullString
        Dim NumVoile2F100 As String = vbNullString
        Dim PassageDebuteF100 As Integer = Nothing
        Dim PassageFinF100 As Integer = Nothing
        Dim ClasseF100 As Integer = Nothing
        Dim MancheF100 As Integer = Nothing
        Dim PassageAppuiF100 As Integer = Nothing
        Dim datagridcourante5F100 As Integer = Nothing
        Dim datagridcourante6F100 As Integer = Nothing

        ' With an empty stack the caption says no undo is possible, and nothing is parsed.
        If PileOperationsF100.Count = 0 Then
            InfoLigneMenuF100 = trans("PasAnnulPoss")
            feuillede100.AnnulerDernièreOpérationToolStripMenuItem.Text = InfoLigneMenuF100
            Exit Sub
        End If
        Dim i As String = PileOperationsF100.Peek
        Dim ChaineSeparee2F100() As String = i.Split(";")
        OpereF100 = ChaineSeparee2F100(0)
        SousOpereF100 = ChaineSeparee2F100(1)
        ' The string fields convert to Integer implicitly, so a field that is not numeric throws
        ' here; a record with fewer than eleven fields fails earlier, on the index.
        PassageDebuteF100 = ChaineSeparee2F100(2)
        PassageFinF100 = ChaineSeparee2F100(3)
        NumVoile1F100 = ChaineSeparee2F100(4)
        NumVoile2F100 = ChaineSeparee2F100(5)
        ClasseF100 = ChaineSeparee2F100(6)
        MancheF100 = ChaineSeparee2F100(7)
        PassageAppuiF100 = ChaineSeparee2F100(8)
        datagridcourante5F100 = ChaineSeparee2F100(9)
        datagridcourante6F100 = ChaineSeparee2F100(10)

        Select Case OpereF100
            Case "ajoute"
                Select Case SousOpereF100
                    Case "importliste"

                        ' Race and passages are stored from zero and shown from one: race 0 and
                        ' passages 9 to 2 read as race 1, from passage 10 to passage 3, with the
                        ' end value printed first.
                        InfoLigneMenuF100 = trans("AnnuImportListMan") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("duPassageN") & " " & (PassageFinF100 + 1) & " " & trans("auPassageN") & " " & (PassageDebuteF100 + 1)
                End Select

            Case "supprime"
                InfoLigneMenuF100 = trans("AnnuSupprChar") & " " & NumVoile1F100 & " " & trans("atPassageN") & " " & (PassageDebuteF100 + 1)

            Case "insère"
                InfoLigneMenuF100 = trans("AnnuInserChar") & " " & NumVoile1F100 & " " & trans("atPassageN") & " " & (PassageDebuteF100 + 1)

            Case "remplace"
                Select Case SousOpereF100
                    Case "lenumérosélectionné"
                        InfoLigneMenuF100 = trans("AnnuRemplChar") & " " & NumVoile1F100 & " " & trans("parLeChar") & " " & NumVoile2F100 & " " & trans("atPassageN") & " " & (PassageDebuteF100 + 1)
                    Case "danstoutelamanche"
                        InfoLigneMenuF100 = trans("AnnuRemplChar") & " " & NumVoile1F100 & " " & trans("parLeChar") & " " & NumVoile2F100 & " " & trans("dansTteLaMan")
                    Case "danstoutelacourse"
                        InfoLigneMenuF100 = trans("AnnuRemplChar") & " " & NumVoile1F100 & " " & trans("parLeChar") & " " & NumVoile2F100 & " " & trans("dansTteLaCourse")
                End Select

            Case "disqualifie"
                Select Case SousOpereF100
                    Case "pourlamanche"
                        InfoLigneMenuF100 = trans("AnnuDisqualChar") & " " & NumVoile1F100 & " " & trans("pourLaMan") & " " & (MancheF100 + 1)
                    Case "pourlacourse"
                        InfoLigneMenuF100 = trans("AnnuDisqualChar") & " " & NumVoile1F100 & " " & trans("pourTteLaCou")
                End Select

        End Select

        feuillede100.AnnulerDernièreOpérationToolStripMenuItem.Text = InfoLigneMenuF100

    End Sub

    ''' <summary>
    ''' Reverses the top entry: this routine peeks, and the helpers it calls do the pops, so one
    ''' undo may remove several entries that belong to a single user action.
    ''' </summary>
    Sub RetablirAnnulF100() 'par la face cachée du dos de la cuiller…

        Dim OpereF100 As String = vbNullString
        Dim SousOpereF100 As String = vbNullString
        Dim NumVoile1F100 As String = vbNullString
        Dim NumVoile2F100 As String = vbNullString
        Dim PassageDebuteF100 As Integer = Nothing
        Dim PassageFinF100 As Integer = Nothing
        Dim ClasseF100 As Integer = Nothing
        Dim MancheF100 As Integer = Nothing
        Dim PassageAppuiF100 As Integer = Nothing
        Dim datagridcourante5F100 As Integer = Nothing
        Dim datagridcourante6F100 As Integer = Nothing
        Dim i As Integer = Nothing

        ' Same empty-stack guard as the caption routine; nothing is logged, saved or redisplayed.
        If PileOperationsF100.Count = 0 Then
            InfoLigneMenuF100 = trans("PasAnnulPoss")
            feuillede100.AnnulerDernièreOpérationToolStripMenuItem.Text = InfoLigneMenuF100
            Exit Sub
        End If
        Dim Element As String = PileOperationsF100.Peek
        Dim ChaineSeparee2F100() As String = Element.Split(";")
        OpereF100 = ChaineSeparee2F100(0)
        SousOpereF100 = ChaineSeparee2F100(1)
        PassageDebuteF100 = ChaineSeparee2F100(2)
        PassageFinF100 = ChaineSeparee2F100(3)
        NumVoile1F100 = ChaineSeparee2F100(4)
        NumVoile2F100 = ChaineSeparee2F100(5)
        ClasseF100 = ChaineSeparee2F100(6)
        MancheF100 = ChaineSeparee2F100(7)
        PassageAppuiF100 = ChaineSeparee2F100(8)
        datagridcourante5F100 = ChaineSeparee2F100(9)
        datagridcourante6F100 = ChaineSeparee2F100(10)

        ' The separators before and after frame the whole undo, including the helpers' indented
        ' lines, as one block in the log.
        SeparateurLog()
        Select Case OpereF100
            Case "ajoute"
                Select Case SousOpereF100
                    Case "importliste"

                        LogMessages(Now & " " & trans("AnnuImportListMan") & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("duPassageN") & " " & (PassageFinF100 + 1) & " " & trans("auPassageN") & " " & (PassageDebuteF100 + 1))

                        ' Pops import entries until nbPointagesSurManche reports the stored end
                        ' value again. If each pop lowers that count by one, a count of 6 against
                        ' an end value of 3 takes three pops, the first being the entry peeked
                        ' above.
                        Do Until PassageFinF100 = nbPointagesSurManche(MancheF100, ClasseF100)
                            RetablirSuppressionInsertionF100()
                        Loop
                        ' With an end count of 0 and an entry left below, that entry is undone too.
                        ' The nested call does the separator, save, ranking and redisplay, and Exit
                        ' Sub keeps them from running twice.
                        If PassageFinF100 = 0 AndAlso PileOperationsF100.Count > 0 Then
                            SeparateurLog()
                            LogEnRetrait("*** " & trans("RetabListRempl") & " ***")
                            RetablirAnnulF100()
                            Exit Sub
                        End If
                End Select

            ' The caption routine has no case for this kind, and no heading line is logged here;
            ' only the helper's indented lines appear.
            Case "retire"

                ' Stops once the count is one above the stored end value, where the import case
                ' stops at the value itself.
                Do Until PassageFinF100 + 1 = nbPointagesSurManche(MancheF100, ClasseF100)
                    RetablirSuppressionInsertionF100()
                Loop

            ' A single entry stands for a single deletion, so one pop reverses it.
            Case "supprime"
                LogMessages(Now & " " & trans("AnnuSupprChar") & " " & NumVoile1F100 & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("atPassageN") & " " & (PassageDebuteF100 + 1))
                RetablirSuppressionInsertionF100()

            Case "insère"
                LogMessages(Now & " " & trans("AnnuInserChar") & " " & NumVoile1F100 & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("atPassageN") & " " & (PassageDebuteF100 + 1))
                RetablirSuppressionInsertionF100()

            Case "remplace"
                Select Case SousOpereF100
                    Case "lenumérosélectionné"
                        LogMessages(Now & " " & trans("AnnuRemplChar") & " " & NumVoile1F100 & " " & trans("parLeChar") & " " & NumVoile2F100 & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("atPassageN") & " " & (PassageDebuteF100 + 1))
                        RetablirSuppressionInsertionF100()

                    Case "danstoutelamanche"

                        LogMessages(Now & " " & trans("AnnuRemplChar") & " " & NumVoile1F100 & " " & trans("parLeChar") & " " & NumVoile2F100 & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("dansTteLaMan") & " " & (MancheF100 + 1))
                        ' The end value holds how many entries the replacement pushed; an end
                        ' value of 4 pops four, starting with the peeked top, and an end value of
                        ' 0 pops none.
                        For i = 1 To PassageFinF100
                            RetablirSuppressionInsertionF100()
                        Next

                    Case "danstoutelacourse"

                        LogMessages(Now & " " & trans("AnnuRemplChar") & " " & NumVoile1F100 & " " & trans("parLeChar") & " " & NumVoile2F100 & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("dansTteLaCourse"))
                        For i = 1 To PassageFinF100
                            RetablirSuppressionInsertionF100()
                        Next

                End Select

            Case "disqualifie"
                Select Case SousOpereF100
                    Case "pourlamanche"
                        LogMessages(Now & " " & trans("AnnuDisqualChar") & " " & NumVoile1F100 & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("pourLaMan") & " " & (MancheF100 + 1))
                        ' Each pop puts one removed passage back, so the stored end value is how
                        ' many passages the disqualification took out of that race.
                        For i = 1 To PassageFinF100
                            RetablirDisqualificationF100()
                        Next

                    Case "pourlacourse"
                        LogMessages(Now & " " & trans("AnnuDisqualChar") & " " & NumVoile1F100 & " " & trans("classe") & " " & listeClasses(ClasseF100) & " " & trans("pourTteLaCou"))
                        ' The bound is read once, before the first pass. Entries are popped only
                        ' while the top one matches this sub-operation, sail and class, so the
                        ' first entry that does not match stops any further popping.
                        For i = 1 To PileOperationsF100.Count
                            If TestPileF100(SousOpereF100, NumVoile1F100, ClasseF100) Then
                                RetablirDisqualificationF100()
                            End If
                        Next

                End Select

        End Select
        ' This step and those after it run once for any kind of entry, even one that matched no
        ' case above.
        SeparateurLog()
        identitecompet.sauvegarde()

        ' nGroupe and nManche are set before refaireleclassement, so that the ranking and display
        ' work on the class and race just restored.
        nGroupe = ClasseF100
        nManche = MancheF100

        pointage.refaireleclassement()

        feuillede100.afficherfeuille100(PassageAppuiF100)
        ' DataGridView indexes a cell by column, then row, so field 9 is the column and field 10
        ' the row.
        feuillede100.DataGridView1(datagridcourante5F100, datagridcourante6F100).Selected = True
    End Sub

    ''' <summary>
    ''' Pops and reverses exactly one entry; an entry whose kind has no case below is still popped
    ''' and thrown away with no change.
    ''' </summary>
    Sub RetablirSuppressionInsertionF100()

        Dim OpereF100 As String = vbNullString
        Dim SousOpereF100 As String = vbNullString
        Dim NumVoile1F100 As String = vbNullString
        Dim NumVoile2F100 As String = vbNullString
        Dim PassageDebuteF100 As Integer = Nothing
        Dim PassageFinF100 As Integer = Nothing
        Dim ClasseF100 As Integer = Nothing
        Dim MancheF100 As Integer = Nothing
        Dim PassageAppuiF100 As Integer = Nothing
        Dim datagridcourante5F100 As Integer = Nothing
        Dim datagridcourante6F100 As Integer = Nothing
        Dim i As Integer = Nothing

        Dim Element As String = vbNullString
        ' Stack.Pop throws InvalidOperationException on an empty stack, so each caller must leave
        ' an entry to take.
        Element = PileOperationsF100.Pop
        Dim tableaPile() As String = Element.Split(";")
        OpereF100 = tableaPile(0)
        SousOpereF100 = tableaPile(1)
        PassageDebuteF100 = tableaPile(2)
        PassageFinF100 = tableaPile(3)
        NumVoile1F100 = tableaPile(4)
        NumVoile2F100 = tableaPile(5)
        ClasseF100 = tableaPile(6)
        MancheF100 = tableaPile(7)
        PassageAppuiF100 = tableaPile(8)
        datagridcourante5F100 = tableaPile(9)
        datagridcourante6F100 = tableaPile(10)

        Select Case OpereF100
            Case "ajoute"
                Select Case SousOpereF100
                    Case "importliste"

                        ' Clears only that slot; later passages do not move up to fill the gap.
                        pointageManche(PassageDebuteF100, MancheF100, ClasseF100) = Nothing
                        LogEnRetrait(NumVoile1F100 & " " & trans("estSupprAuPassageN") & " " & (PassageDebuteF100 + 1) & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100))

                    Case "inscrit"

                        ' Clears every element along the first dimension of inscrits at index j,
                        ' the value returned by CompteInscrits.
                        Dim j As Integer = CompteInscrits()
                        For i = 0 To inscrits.GetUpperBound(0)
                            inscrits(i, j) = Nothing
                        Next
                        LogEnRetrait("*** " & NumVoile1F100 & " " & trans("estRetireListInscr"))

                End Select

            Case "retire"
                ' Writes the sail's reference back over its old slot without shifting the
                ' neighbouring passages.
                pointageManche(PassageDebuteF100, MancheF100, ClasseF100) = VoileVersReference(NumVoile1F100, ClasseF100)
                LogEnRetrait(NumVoile1F100 & " " & trans("estRetabPassN") & " " & (PassageDebuteF100 + 1) & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100))

            Case "supprime"

                ' Runs downward so that each slot is copied before it is overwritten. With a start
                ' of 5: 3999 gets 3998, and so on down to 6 getting 5; whatever was in 3999 is
                ' lost.
                For i = 3998 To PassageDebuteF100 Step -1
                    pointageManche(i + 1, MancheF100, ClasseF100) = pointageManche(i, MancheF100, ClasseF100)
                Next
                ' The freed start slot takes the deleted sail back, converted to its reference for
                ' this class.
                pointageManche(PassageDebuteF100, MancheF100, ClasseF100) = VoileVersReference(NumVoile1F100, ClasseF100)
                LogEnRetrait(NumVoile1F100 & " " & trans("estInserePassN") & " " & (PassageDebuteF100 + 1) & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100))


            Case "insère"

                ' Runs upward so that each slot is read before it is overwritten: with a start of
                ' 2, slot 2 gets 3, slot 3 gets 4, and so on up to 3998 getting 3999.
                For i = PassageDebuteF100 To 3998
                    pointageManche(i, MancheF100, ClasseF100) = pointageManche(i + 1, MancheF100, ClasseF100)
                Next
                ' The last slot would otherwise keep a copy of slot 3998 after the shift.
                pointageManche(3999, MancheF100, ClasseF100) = Nothing
                LogEnRetrait(NumVoile1F100 & " " & trans("estSupprAuPassageN") & " " & (PassageDebuteF100 + 1) & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100))

            Case "remplace"
                ' Sail 1 is the number that was there before the replacement, so writing it back
                ' reverses the swap for this passage only.
                pointageManche(PassageDebuteF100, MancheF100, ClasseF100) = VoileVersReference(NumVoile1F100, ClasseF100)
                LogEnRetrait(NumVoile2F100 & " " & trans("estRemplPar") & " " & NumVoile1F100 & " " & trans("atPassageN") & " " & (PassageDebuteF100 + 1) & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100))

        End Select


    End Sub

    ''' <summary>
    ''' Pops one entry and inserts its sail back at the start passage, moving the later passages
    ''' down by one.
    ''' </summary>
    Sub RetablirDisqualificationF100()

        Dim OpereF100 As String = vbNullString
        Dim SousOpereF100 As String = vbNullString
        Dim NumVoile1F100 As String = vbNullString
        Dim NumVoile2F100 As String = vbNullString
        Dim NumLigneF100 As Integer = Nothing
        Dim PassageDebuteF100 As Integer = Nothing
        Dim PassageFinF100 As Integer = Nothing
        Dim ClasseF100 As Integer = Nothing
        Dim MancheF100 As Integer = Nothing
        Dim PassageAppuiF100 As Integer = Nothing
        Dim datagridcourante5F100 As Integer = Nothing
        Dim datagridcourante6F100 As Integer = Nothing
        Dim i As Integer = Nothing
        Dim Element As String = vbNullString
        Element = PileOperationsF100.Pop
        Dim tableaPile() As String = Element.Split(";")
        OpereF100 = tableaPile(0)
        SousOpereF100 = tableaPile(1)
        PassageDebuteF100 = tableaPile(2)
        PassageFinF100 = tableaPile(3)
        NumVoile1F100 = tableaPile(4)
        NumVoile2F100 = tableaPile(5)
        ClasseF100 = tableaPile(6)
        MancheF100 = tableaPile(7)
        PassageAppuiF100 = tableaPile(8)
        datagridcourante5F100 = tableaPile(9)
        datagridcourante6F100 = tableaPile(10)

        ' The shift covers only the occupied part of the list, as nbPointagesSurManche reports it,
        ' not the fixed 3999 slots used by the deletion undo.
        NumLigneF100 = nbPointagesSurManche(MancheF100, ClasseF100)
        ' With a count of 7 and a start of 3: slot 7 gets 6, then 6 gets 5, 5 gets 4 and 4 gets 3.
        ' If the start is at or past the count, nothing moves.
        For i = NumLigneF100 - 1 To PassageDebuteF100 Step -1
            pointageManche(i + 1, MancheF100, ClasseF100) = pointageManche(i, MancheF100, ClasseF100)
        Next
        ' The start slot is then overwritten by the sail's reference, whether or not anything
        ' moved.
        pointageManche(PassageDebuteF100, MancheF100, ClasseF100) = VoileVersReference(NumVoile1F100, ClasseF100)
        LogEnRetrait(NumVoile1F100 & " " & trans("estInsPassN") & " " & (PassageDebuteF100 + 1) & " " & trans("manche") & " " & (MancheF100 + 1) & " " & trans("classe") & " " & listeClasses(ClasseF100))

    End Sub

    ''' <summary>
    ''' Peeks without popping and compares only the sub-operation, sail and class fields; the
    ''' operation field and the passage fields are not read.
    ''' </summary>
    Private Function TestPileF100(SousOpération As String, NumVoile1 As String, Classe As Integer) As Boolean

        Dim Element As String = vbNullString
        Element = PileOperationsF100.Peek
        Dim tableaPile() As String = Element.Split(";")
        Dim SousOperePile As String = vbNullString
        SousOperePile = tableaPile(1)
        Dim NumVoilePile As String = vbNullString
        NumVoilePile = tableaPile(4)
        Dim ClassePile As Integer = Nothing
        ClassePile = tableaPile(6)

        ' Under Option Compare Text the two string tests ignore case; the class comparison is
        ' numeric, after the field converts to Integer.
        If SousOpération = SousOperePile And NumVoile1 = NumVoilePile And Classe = ClassePile Then
            Return True
        Else : Return False
        End If

    End Function

End Module
