' Keeps an undo stack for entrant edits. Each operation pushes one semicolon-separated record:
' field 0 names the kind (inscrire, supprime, supprimederegrouper, remplace, regroupe), field 3 is
' usually the row in inscrits, fields 4 to 11 hold that row's saved columns, field 12 lists the
' grid's displayed rows, and fields 13 to 16 hold grid and list box selections.
' ComposerMessageAnnulationInscrits peeks at the top record to label the undo menu item.
' AnnulationInscriptions dispatches on it, and RetablirInscriptions pops and reverses it, shifting
' inscrits rows and the pointageManche references that point at them. Consecutive regroupe records
' are undone as one chain.
Option Compare Text
Module annulerInscriptions
    ''' <summary>
    ''' Entries are read back as String and split on semicolons, so each pushed object must convert
    ''' to a record in the field layout above.
    ''' </summary>
    Public PileOperationsInscriptions As New Stack(2)
    ''' <summary>
    ''' Caption last composed for the undo menu item.
    ''' </summary>
    Public InfoLigneMenuInscriptions As String
    Sub HistoriqueAnnulInscriptions(ByVal Historique As Object)
        PileOperationsInscriptions.Push(Historique)
    End Sub
    Public Sub ComposerMessageAnnulationInscrits()

        ' An empty stack only shows the no-undo caption.
        If PileOperationsInscriptions.Count = 0 Then
            InfoLigneMenuInscriptions = trans("PasAnnulPoss")
            Inscriptions.AnnulerDernièreOpérationToolStripMenuItem.Text = InfoLigneMenuInscriptions
            Exit Sub
        End If
        Dim Derfichier, Categ As String
        Dim Derinscrit As Int32
        Dim separateur As Char = ";"
        Dim ElementsHisto() As String
        Dim Histo_Element1 As String
        Histo_Element1 = PileOperationsInscriptions.Peek
        ElementsHisto = Histo_Element1.Split(separateur)
        Derfichier = ElementsHisto(0)
        ' For remplace, field 1 is the column number j that was changed, field j+3 holds its old
        ' value and field 2 holds the new one; for example, j = 2 reads the old value from field
        ' 5.
        Derinscrit = ElementsHisto(1)
        Categ = ElementsHisto(2)

        ' A top record of kind regroupe matches no case, so the caption keeps its previous text.
        Select Case Derfichier
            Case "remplace"
                InfoLigneMenuInscriptions = trans("AnnuRemplDe") & " " & ElementsHisto(Derinscrit + 3) & " " & trans("par") & " " & Categ
            Case "supprime"
                ' Field k+3 holds inscrits column k, so fields 4, 5, 8 and 6 show columns 1, 2, 5
                ' and 3 of the removed entrant.
                InfoLigneMenuInscriptions = trans("AnnuSupprInscr") & " " & ElementsHisto(4) & " " & ElementsHisto(5) & "   " & ElementsHisto(8) & " " & trans("classe") & " " & ElementsHisto(6)
            Case "supprimederegrouper"
                InfoLigneMenuInscriptions = trans("AnnuRegroupChar") & " " & ElementsHisto(8)
            Case "inscrire"
                InfoLigneMenuInscriptions = trans("AnnuInscrDe") & " " & ElementsHisto(4) & " " & ElementsHisto(5) & " " & ElementsHisto(8)
        End Select
        Inscriptions.AnnulerDernièreOpérationToolStripMenuItem.Text = InfoLigneMenuInscriptions
    End Sub

    Sub AnnulationInscriptions()

        If PileOperationsInscriptions.Count = 0 Then
            InfoLigneMenuInscriptions = trans("PasAnnulPoss")
            Inscriptions.AnnulerDernièreOpérationToolStripMenuItem.Text = InfoLigneMenuInscriptions
            Exit Sub
        End If

        Dim separateur As Char = ";"
        Dim Historique, Derfichier, Categ, Anciennom, Ancienprenom, Nomentre, Prenomentre, Cagentre, Derentre, columns, rows As String
        Dim Derinscrit As Int32
        Dim ElementsHisto() As String
        Dim Histo_Element1 As String
        ' Only peeks; the record is popped inside RetablirInscriptions.
        Histo_Element1 = PileOperationsInscriptions.Peek
        ElementsHisto = Histo_Element1.Split(separateur)
        Derfichier = ElementsHisto(0)
        Derinscrit = ElementsHisto(1)
        Derentre = ElementsHisto(2)
        columns = ElementsHisto(3)
        Anciennom = ElementsHisto(4)
        Ancienprenom = ElementsHisto(5)
        Nomentre = ElementsHisto(6)
        Prenomentre = ElementsHisto(7)
        rows = ElementsHisto(8)
        Cagentre = ElementsHisto(9)
        ' All four kinds follow the same path: log separator, restore, then save through
        ' identitecompet.sauvegarde. A lone regroupe record on top matches nothing, so nothing is
        ' undone or saved.
        Select Case Derfichier
            Case "remplace"
                SeparateurLog()
                RetablirInscriptions()
                identitecompet.sauvegarde()
            Case "supprime"
                SeparateurLog()
                RetablirInscriptions()
                identitecompet.sauvegarde()
            Case "supprimederegrouper"
                SeparateurLog()
                RetablirInscriptions()
                identitecompet.sauvegarde()
            Case "inscrire"
                SeparateurLog()
                RetablirInscriptions()
                identitecompet.sauvegarde()
        End Select
    End Sub
    ''' <summary>
    ''' True when the record now on top is a regroupe, which makes RetablirInscriptions loop back
    ''' and undo it as part of the same action; false on an empty stack.
    ''' </summary>
    Private Function StopOuEncore() As Boolean
        If PileOperationsInscriptions.Count > 0 Then

            Dim separateur As Char = ";"
            Dim ElementsHisto() As String
            Dim Histo_Element1 As String
            Histo_Element1 = PileOperationsInscriptions.Peek
            ElementsHisto = Histo_Element1.Split(separateur)
            If ElementsHisto(0) = "regroupe" Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Sub RetablirInscriptions()
' Re-entered by GoTo restart; each pass re-reads every field from a newly popped record.
restart:
        Dim separateur As Char = ";"
        Dim Historique, Derfichier, Categ, Anciennom, Ancienprenom, Nomentre, Prenomentre, Cagentre As String
        Dim Derinscrit, Derentre, columns, rows, i As Int32
        Dim ElementsHisto() As String
        Dim Histo_Element1 As String
        ' Pop requires a non-empty stack: AnnulationInscriptions checks Count first, and restart
        ' is taken only after StopOuEncore saw another record.
        Histo_Element1 = PileOperationsInscriptions.Pop
        ElementsHisto = Histo_Element1.Split(separateur)
        Derfichier = ElementsHisto(0)
        Derinscrit = ElementsHisto(1)
        Categ = ElementsHisto(2)
        Derentre = ElementsHisto(3)
        ' Fields 13 and 14 are the edited grid cell for remplace; for regroupe, field 13 is the
        ' manche index.
        columns = ElementsHisto(13)
        rows = ElementsHisto(14)
        Dim ligneselected, lignetoselect As Integer
        Select Case Derfichier
            Case "inscrire"
                ' Undoing an insertion moves columns 1 to 9 of rows Derentre+1..250 down one slot
                ' and lowers each pointageManche reference equal to i by one. Ascending order
                ' stops a lowered value from matching again: with Derentre = 5, references 5, 6
                ' and 7 become 4, 5 and 6.
                For i = Derentre To 249
                    For j = 1 To 9
                        inscrits(j, i) = inscrits(j, i + 1)
                    Next
                    For k = 0 To 19
                        For l = 0 To 9
                            ' A manche/group slot whose passage 0 is empty is skipped.
                            If pointageManche(0, k, l) <> Nothing Then
                                For m = 0 To 3999
                                    If CInt(pointageManche(m, k, l)) = i Then
                                        pointageManche(m, k, l) = i - 1
                                    End If
                                Next
                            End If
                        Next
                    Next
                Next
                Application.DoEvents()
                ' Once the loop completes, i equals 250, so this clears the last slot that the
                ' shift left duplicated.
                For x = 1 To 9
                    inscrits(x, i) = Nothing
                Next
                Dim ligne As String
                ligne = (Now) & " " & trans("AnnuInscrDe") & " " & ElementsHisto(4) & ", " & ElementsHisto(5) & ", " & ElementsHisto(6) & ", " & ElementsHisto(7) & ", " & ElementsHisto(8) & ", " & ElementsHisto(9)
                LogMessages(ligne)
                Inscriptions.actualiserBoxes()
                ' Restores the list box selections saved in fields 15 and 16; item 0 is deselected
                ' whenever the restored index is not 0.
                Inscriptions.ListBox1.SelectedIndex = ElementsHisto(15)
                If CInt(ElementsHisto(15)) > 0 Then Inscriptions.ListBox1.SetSelected(0, False)
                Inscriptions.ListBox2.SelectedIndex = ElementsHisto(16)
                If CInt(ElementsHisto(16)) > 0 Then Inscriptions.ListBox2.SetSelected(0, False)

                Dim separateur2 As Char = ","
                Dim ElementsHisto2() As String
                Dim Histo_Element2 As String

                ' Field 12 lists the grid's entrant indices, separated by commas, in display
                ' order; a grid that was empty gives no item.
                Histo_Element2 = ElementsHisto(12)
                ElementsHisto2 = Histo_Element2.Split(New Char() {separateur2}, StringSplitOptions.RemoveEmptyEntries)

                Inscriptions.DataGridView1.Rows.Clear()
                For a = 0 To ElementsHisto2.GetUpperBound(0)
                    Inscriptions.affichageLigne(CInt(ElementsHisto2(a)))
                Next

            Case "regroupe"
                ' The merge replaced the passage in place: the sail reference from field 8 is put
                ' back at passage field 1 of manche field 13.
                pointageManche(ElementsHisto(1), ElementsHisto(13), NumeroDeGroupe(ElementsHisto(6))) = VoileVersReference(ElementsHisto(8), NumeroDeGroupe(ElementsHisto(6)))

                ' Column 5 of the entrants at fields 2 and 3 is logged; passage and manche are
                ' shown 1-based.
                LogEnRetrait((inscrits(5, ElementsHisto(2))) & " " & trans("estRemplPar") & " " & (inscrits(5, ElementsHisto(3))) & " " & trans("atPassageN") & " " & (CInt(ElementsHisto(1)) + 1) & " " & trans("manche") & " " & (CInt(ElementsHisto(13)) + 1) & " " & trans("classe") & " " & ElementsHisto(6))
                ' Undoes every regroupe record directly beneath as part of the same action.
                If StopOuEncore() Then GoTo restart
            Case "remplace"
                ' Restores columns 1 to 8 of row Derentre from fields 4 to 11; column 0 and column
                ' 9 are left as they are.
                For j = 1 To 8
                    inscrits(j, Derentre) = ElementsHisto(j + 3)
                Next
                Dim separateur2 As Char = ","
                Dim ElementsHisto2() As String
                Dim Histo_Element2 As String

                Histo_Element2 = ElementsHisto(12)
                ElementsHisto2 = Histo_Element2.Split(separateur2)
                Inscriptions.DataGridView1.Rows.Clear()
                For a = 0 To ElementsHisto2.GetUpperBound(0)
                    Inscriptions.affichageLigne(CInt(ElementsHisto2(a)))
                Next
                SeparateurLog()
                ' The log reads the already restored row, so it shows the values put back.
                LogMessages((Now) & " " & trans("AnnuRemplDe") & " " & inscrits(1, Derentre) & ", " & inscrits(2, Derentre) & ", " & inscrits(3, Derentre) & ", " & inscrits(4, Derentre) & ", " & inscrits(5, Derentre) & ", " & inscrits(6, Derentre))
                LogEnRetrait((Categ) & " " & trans("estRemplPar") & " " & (ElementsHisto(Derinscrit + 3)))
                ' Reselects the edited cell saved in fields 13 and 14.
                Inscriptions.DataGridView1.Item(columns, rows).Selected = True
            Case "supprime", "supprimederegrouper"
                ' Undoing a deletion reopens slot Derentre by moving columns 0 to 8 of rows
                ' Derentre..249 up one and raising references equal to i by one. Descending order
                ' copies each row before it is overwritten and keeps raised references from
                ' matching again: with Derentre = 5, references 5 and 6 become 6 and 7.
                For i = 249 To Derentre Step -1
                    For k = 0 To 8
                        inscrits(k, i + 1) = inscrits(k, i)
                    Next
                    For m = 0 To 19
                        For n = 0 To 9
                            If pointageManche(0, m, n) <> Nothing Then
                                For o = 0 To 3999
                                    If CInt(pointageManche(o, m, n)) = i Then
                                        pointageManche(o, m, n) = i + 1
                                    End If
                                Next
                            End If
                        Next
                    Next
                Next
                For k = 0 To 8
                    ' Fields 3 to 11 fill columns 0 to 8, so column 0 receives field 3, the row
                    ' index itself.
                    inscrits(k, Derentre) = ElementsHisto(k + 3)
                Next
                ' Column 0 of each row whose Val is above 0 is renumbered to its row index, so
                ' shifted rows carry their new position; empty or non-numeric values give 0 and
                ' are left unchanged.
                For k = 1 To 250
                    If Val(inscrits(0, k)) > 0 Then
                        inscrits(0, k) = k
                    End If
                Next

                Inscriptions.actualiserBoxes()
                Inscriptions.ListBox1.SelectedIndex = ElementsHisto(15)
                If CInt(ElementsHisto(15)) > 0 Then Inscriptions.ListBox1.SetSelected(0, False)
                Inscriptions.ListBox2.SelectedIndex = ElementsHisto(16)
                If CInt(ElementsHisto(16)) > 0 Then Inscriptions.ListBox2.SetSelected(0, False)

                Dim separateur2 As Char = ","
                Dim ElementsHisto2() As String
                Dim Histo_Element2 As String

                Histo_Element2 = ElementsHisto(12)
                ElementsHisto2 = Histo_Element2.Split(separateur2)
                Inscriptions.DataGridView1.Rows.Clear()
                For a = 0 To ElementsHisto2.GetUpperBound(0)
                    Inscriptions.affichageLigne(CInt(ElementsHisto2(a)))
                Next
                If Derfichier = "supprime" Then
                    LogMessages((Now) & " " & trans("AnnuSupprInscr") & " " & inscrits(1, Derentre) & ", " & inscrits(2, Derentre) & ", " & inscrits(3, Derentre) & ", " & inscrits(4, Derentre) & ", " & inscrits(5, Derentre) & ", " & inscrits(6, Derentre))
                    SeparateurLog()
                End If

                ' Undoing this record also undoes the regroupe records beneath it, so the deletion
                ' and the merges before it are reversed together.
                If Derfichier = "supprimederegrouper" Then
                    LogMessages((Now) & " " & trans("AnnuRegroupChar") & " " & inscrits(5, Derentre))
                    LogMessages((Now) & " " & trans("AnnuSupprInscr") & " " & inscrits(1, Derentre) & ", " & inscrits(2, Derentre) & ", " & inscrits(3, Derentre) & ", " & inscrits(4, Derentre) & ", " & inscrits(5, Derentre) & ", " & inscrits(6, Derentre))
                    If StopOuEncore() Then GoTo restart
                End If

        End Select


    End Sub

End Module
