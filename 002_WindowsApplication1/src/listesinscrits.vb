' Keeps the registration table inscrits and the grid DataGridView1 on the Inscriptions form in
' step when an entry is edited, deleted, added, cleared or purged. Table rows are numbered 1 to
' 250 by the second index. Column 0 of each row holds that number, which links a displayed grid
' line back to its table row, and entries of pointageManche refer to rows by that same number.
' Edits, deletions and additions each write one semicolon-separated record to
' HistoriqueAnnulInscriptions before changing the table, then recount names, refresh the form and
' call identitecompet.sauvegarde. Option Compare Text makes every = and Like test on strings here
' case-insensitive.
Option Compare Text
Module listesinscrits
    ''' <summary>
    ''' True only while this module calls Inscriptions.actualiserBoxes (and, after a deletion,
    ''' restores the list box selections); it is reset to False afterwards and is not read in this
    ''' module.
    ''' </summary>
    Public ModifEnCours As Boolean
    ''' <summary>
    ''' Class given to placeholder rows by noninscrit; it is set here only when the current group
    ''' has a single class.
    ''' </summary>
    Public classenoninscrit As String

    ''' <summary>
    ''' Handles an edited grid cell: it compares the new value with the table copy, rejects a
    ''' duplicate sail number or a refused confirmation by putting the old value back, and otherwise
    ''' records an undo entry and copies the row back into inscrits.
    ''' </summary>
    Public Sub modifierlacellule()

        Dim Aprem, Avant As String
        Dim lign, Nposit, Nactuel, NligneGrille, indexANnuler As Integer
        Dim Ndatagrid, NclassOrigin, Nnumero As String
        Dim anavig As String
        Dim psuppl As String
        Dim K As Integer
        Dim anuler20 As String
        Dim Ancnumel As String
        Dim NcellulX, NcellulY As Integer
        Dim posit3, parenthese, Nart20, typemod, colo As String
        Dim typactions As Integer

        'repérage du numéro de ligne de la cellule modifiée
        NligneGrille = Inscriptions.DataGridView1.CurrentCellAddress.Y
        Nposit = Inscriptions.DataGridView1.CurrentCellAddress.X 'repérage du numéro de colonne de la cellule modifiée 

        ' Column 0 of the grid row gives the table row, so the right inscrits row is found
        ' whatever the grid order; Avant is read from the table because the grid cell already
        ' holds the new value.
        Nactuel = CInt(Inscriptions.DataGridView1.Item(0, NligneGrille).Value)
        Avant = inscrits(Nposit, Nactuel) ' adresse l'ancienne donnée de la cellule
        Aprem = CStr(Inscriptions.DataGridView1.CurrentCell.Value)

        ' String.Compare with False is case-sensitive, so unlike the = and Like tests elsewhere, a
        ' change of letter case alone counts as a modification.
        If String.Compare(Avant, Aprem, False) <> 0 Then
            typactions = 0

            ' Only edits of column 5, the sail number, are checked for duplicates; the new value
            ' is tested with Like against every other table row, row 0 included, and a hit sets
            ' typactions to 7 so the edit is reverted below without asking.
            If Nposit = 5 Then
                For K = 0 To inscrits.GetUpperBound(1) 'Parcourir les lignes du dg
                    If K <> Nactuel AndAlso CStr(Inscriptions.DataGridView1.Item(5, NligneGrille).Value) Like inscrits(5, K) Then
                        LogMessages(Now & " " & trans("ImpossModif") & " " & CStr(Inscriptions.DataGridView1.Item(5, NligneGrille).Value) & trans(":") & " " & trans("numCharDejaPresentList"))
                        MsgBox(CStr(Inscriptions.DataGridView1.Item(5, NligneGrille).Value) & trans(":") & " " & trans("numCharDejaPresentList"), vbExclamation)
                        typactions = 7
                        Exit For
                    End If
                Next
            End If

            ' MsgBox returns 6 for Yes and 7 for No, so a refused duplicate and a user answering
            ' No share the value 7 and take the same revert branch.
            If typactions < 7 Then
                beepBeep()
                typactions = MsgBox(trans("LaDonnee") & " " & Avant & " " & trans("devient") & " " & Aprem & vbCr & vbCr & " " & trans("ConfirmModif"), vbQuestion + vbYesNo, trans("ModifInscr"))
            End If

            Select Case typactions
                Case 7
                    ' Both the grid cell and the table get the old value back, and the sub returns
                    ' before logging or saving anything.
                    Inscriptions.DataGridView1.Item(Nposit, NligneGrille).Value = Avant
                    inscrits(Nposit, Nactuel) = Avant
                    Inscriptions.DataGridView1.CurrentCell.Selected = True
                    Exit Sub
                Case 6 ' confimation de la modif  suppression OK
                    ' The undo record holds "remplace", the edited column, the new value, the nine
                    ' old fields 0 to 8, the grid ids and the cell position; editing column 5 in
                    ' grid row 2 gives a record starting "remplace;5;" and ending ";5;2".
                    anuler20 = "remplace"
                    indexANnuler = Nposit
                    Ancnumel = Aprem
                    Nnumero = inscrits(0, Nactuel)
                    NclassOrigin = inscrits(1, Nactuel)
                    Nart20 = inscrits(2, Nactuel)
                    anavig = inscrits(3, Nactuel)
                    typemod = inscrits(4, Nactuel)
                    parenthese = inscrits(5, Nactuel)
                    psuppl = inscrits(6, Nactuel)
                    colo = inscrits(7, Nactuel)
                    posit3 = inscrits(8, Nactuel)
                    NcellulX = Nposit
                    NcellulY = NligneGrille
                    Ndatagrid = ""
                    ' Joins the column-0 ids in grid order; the first append leaves a leading
                    ' comma that TrimStart removes, so rows 3, 7 and 12 give "3,7,12" and an empty
                    ' grid gives "".
                    For lign = 0 To Inscriptions.DataGridView1.RowCount - 1
                        Ndatagrid = Ndatagrid & "," & CStr(Inscriptions.DataGridView1.Item(0, lign).Value)
                    Next
                    Ndatagrid = Ndatagrid.TrimStart(",")
                    Ndatagrid = Ndatagrid.Trim(" ")
                    HistoriqueAnnulInscriptions(anuler20 & ";" & indexANnuler & ";" & Ancnumel & ";" & Nnumero & ";" & NclassOrigin & ";" & Nart20 & ";" & anavig & ";" & typemod & ";" & parenthese & ";" & psuppl & ";" & colo & ";" & posit3 & ";" & Ndatagrid & ";" & NcellulX & ";" & NcellulY)
                    ' All of columns 1 to 6 are copied back from the grid row, not only the edited
                    ' one, with name and sail number in upper case and the first name capitalised,
                    ' so "jEAN" becomes "Jean"; column 0 and columns 7 and up keep their values.
                    inscrits(1, Nactuel) = UCase(CStr(Inscriptions.DataGridView1.Item(1, NligneGrille).Value))
                    inscrits(2, Nactuel) = UCase(Left(CStr(Inscriptions.DataGridView1.Item(2, NligneGrille).Value), 1)) & LCase(Mid(CStr(Inscriptions.DataGridView1.Item(2, NligneGrille).Value), 2))
                    inscrits(3, Nactuel) = CStr(Inscriptions.DataGridView1.Item(3, NligneGrille).Value)
                    inscrits(4, Nactuel) = CStr(Inscriptions.DataGridView1.Item(4, NligneGrille).Value)
                    inscrits(5, Nactuel) = UCase(CStr(Inscriptions.DataGridView1.Item(5, NligneGrille).Value))
                    inscrits(6, Nactuel) = CStr(Inscriptions.DataGridView1.Item(6, NligneGrille).Value)
            End Select

            ' Reached only after Yes, since every other outcome left through the revert branch.
            LogMessages(Now & " " & trans("ModifInscr") & " " & CStr(Inscriptions.DataGridView1.Item(1, NligneGrille).Value) & " : " & trans("laDonnee") & " " & Avant & " " & trans("devient") & " " & Aprem)

            identitecompet.sauvegarde()
            compterLesNoms()


            ModifEnCours = True
            Inscriptions.actualiserBoxes()
            ModifEnCours = False

        End If
    End Sub
    ''' <summary>
    ''' Scans rows 1 to 250 and returns the first whose name, first name, class, category and sail
    ''' number all equal the given values, compared case-insensitively, or 0 when none does; row 0
    ''' is never returned as a match.
    ''' </summary>
    Private Function TrouverNumeroReference(Nom As String, Prenom As String, Classe As String, Categorie As String, Voile As String) As Integer
        'la signature de la ligne supprimée est difficile à reconstituer lors de la restauration 
        'car la signature (numéro identifiant de tous ces scores dans les manches) est créée par déduction à partir de la position dans la liste
        ' cette signature n'est notée nulle part
        ' c'est la raison pour laquelle il faudrait empêcher qu'une cellule qui contient déjà un score dans les manches puisse être annulée ou modifiée de l'interface

        Dim L As Integer

        For L = 1 To 250
            If inscrits(1, L) = Nom And inscrits(2, L) = Prenom And inscrits(3, L) = Classe And inscrits(4, L) = Categorie And inscrits(5, L) = Voile Then
                Return L
            End If

        Next

        Return 0
    End Function

    ''' <summary>
    ''' Deletes, after confirmation, the table row matching the current grid line unless
    ''' pointageManche already refers to it; later rows move up by one, their numbers in
    ''' pointageManche and in grid column 0 drop by one, and an undo record tagged with origine is
    ''' written.
    ''' </summary>
    Public Sub SupprimerlaLigne(origine As String)
        Dim Ncoureur(0 To 9) As String
        Dim K, Nligne As Integer
        Dim Norigine, Nnom, O, M2, S2, Ndatagrid, classeorigin, art20, anavig, typemod, parenthese, Nvoile, Slecteurlist1, slecteurlist2 As String
        Dim L, i, SELECT1, SELECT2, Whodunnit, indexANnuler, reponse2, supprUnInscr As Integer

        Nligne = Inscriptions.DataGridView1.CurrentRow.Index

        ' The table row is found by matching five displayed fields rather than by the id in grid
        ' column 0.
        Whodunnit = TrouverNumeroReference(Inscriptions.DataGridView1.Item(1, Nligne).Value, Inscriptions.DataGridView1.Item(2, Nligne).Value, Inscriptions.DataGridView1.Item(3, Nligne).Value, Inscriptions.DataGridView1.Item(4, Nligne).Value, Inscriptions.DataGridView1.Item(5, Nligne).Value)
        ' Columns 0 to 8 are kept before the shift below overwrites them; the confirmation, the
        ' undo record and the log all read this copy.
        For K = 0 To 8
            Ncoureur(K) = inscrits(K, Whodunnit)
        Next

        beepBeep()
        reponse2 = MsgBox(trans("SupprLin") & " " & Ncoureur(2) & " " & Ncoureur(1) & vbCr & vbCr & trans("NumChar") & " " & Ncoureur(5) & vbCr & vbCr & trans("ConfirmSuppr"), vbYesNo + vbQuestion, trans("SupprUnInscr"))

        ' 7 is the No answer.
        If reponse2 = 7 Then
            Exit Sub
        End If
        ' Refuses the deletion when any entry of pointageManche equals this row number; only slots
        ' whose entry 0 is set are scanned, each through all 4000 entries.
        For K = 0 To 19
            For L = 0 To 9
                If pointageManche(0, K, L) <> Nothing Then
                    For i = 0 To 3999
                        If CInt(pointageManche(i, K, L)) = Whodunnit Then
                            MsgBox(trans("LeChar") & " " & Ncoureur(5) & " " & trans("aDejaEtePointeMan") & " " & trans("SupprImposs"), vbExclamation)
                            Return
                        End If
                    Next
                End If
            Next
        Next

        ' On arrive à supprimer une ligne m-a-j des inscrits
        ' ---------------------------------------------------------
        For SELECT1 = Whodunnit To 249
            ' Row SELECT1 takes columns 1 to 9 of the next row; column 0 is not moved, so each row
            ' keeps its own number as its id.
            For SELECT2 = 1 To 9
                inscrits(SELECT2, SELECT1) = inscrits(SELECT2, SELECT1 + 1)
            Next
            For K = 0 To 19
                For L = 0 To 9
                    If pointageManche(0, K, L) <> Nothing Then
                        For i = 0 To 3999
                            ' Renumbering runs in the same ascending pass: at each SELECT1 only
                            ' entries equal to SELECT1 drop by one, and the result SELECT1-1 is
                            ' never tested again, so no entry drops twice; with Whodunnit 4, an
                            ' entry 6 becomes 5 when SELECT1 is 6 and then stays 5.
                            If CInt(pointageManche(i, K, L)) = SELECT1 Then
                                pointageManche(i, K, L) = SELECT1 - 1
                            End If
                        Next i
                    End If
                Next
            Next

        Next
        System.Windows.Forms.Application.DoEvents()
        ' After the loop SELECT1 is 250, so this blanks the last row, whose contents were copied
        ' into row 249.
        For SELECT2 = 1 To 9
            inscrits(SELECT2, SELECT1) = Nothing
        Next
        '-----------------------------------------
        ' annulation

        Norigine = origine
        ' The undo record holds origine, 0, an empty field, the nine saved fields, the grid ids,
        ' 0, the grid row index and both list box selections; the grid ids are gathered before the
        ' grid row is removed, so they still include the deleted row.
        indexANnuler = 0
        S2 = Nothing
        M2 = Ncoureur(0)
        Nnom = Ncoureur(1)
        O = Ncoureur(2)
        classeorigin = Ncoureur(3)
        art20 = Ncoureur(4)
        Nvoile = Ncoureur(5)
        anavig = Ncoureur(6)
        typemod = Ncoureur(7)
        parenthese = Ncoureur(8)
        reponse2 = 0
        supprUnInscr = Nligne


        ' SelectedIndex is kept as text, "-1" when nothing is selected, so it fits the record and
        ' can restore the selection after the refresh.
        Slecteurlist1 = CStr(CStr(Inscriptions.ListBox1.SelectedIndex).Clone)
        slecteurlist2 = CStr(CStr(Inscriptions.ListBox2.SelectedIndex).Clone)

        Ndatagrid = ""

        For SELECT1 = 0 To Inscriptions.DataGridView1.RowCount - 1

            Ndatagrid = Ndatagrid & "," & CStr(Inscriptions.DataGridView1.Item(0, SELECT1).Value)
        Next
        Ndatagrid = Ndatagrid.TrimStart(",")
        Ndatagrid = Ndatagrid.Trim(" ")

        HistoriqueAnnulInscriptions(Norigine & ";" & indexANnuler & ";" & S2 & ";" & M2 & ";" & Nnom & ";" & O & ";" & classeorigin & ";" & art20 & ";" & Nvoile & ";" & anavig & ";" & typemod & ";" & parenthese & ";" & Ndatagrid & ";" & reponse2 & ";" & supprUnInscr & ";" & Slecteurlist1 & ";" & slecteurlist2)

        ' On arrive à supprimer une ligne m-a-j du datagrid 
        '--------------------------------------------------------------   
        System.Windows.Forms.Application.DoEvents()
        LogMessages(Now & " " & trans("SupprInscrit") & " " & Ncoureur(1) & " " & Ncoureur(2) & " " & trans("classe") & " " & Ncoureur(3) & " " & trans("categorie") & " " & Ncoureur(4) & " " & trans("num") & " " & Ncoureur(5) & " " & trans("club") & trans(":") & " " & Ncoureur(6) & " " & trans("penalites") & trans(":") & " " & Ncoureur(7) & " " & trans("placesDepart") & trans(":") & " " & Ncoureur(8))
        System.Windows.Forms.Application.DoEvents()

        If Inscriptions.DataGridView1.SelectedRows.Count > 0 Then
            ' Removes the first selected grid row; when no row is selected the grid is left as it
            ' is.
            Inscriptions.DataGridView1.Rows.RemoveAt(Inscriptions.DataGridView1.SelectedRows(0).Index)
        End If

        ' Grid ids above the deleted row drop by one to match the shifted table, so ids 3, 5 and 8
        ' become 3 and 7 after row 5 is deleted.
        For SELECT1 = 0 To Inscriptions.DataGridView1.RowCount - 1
            If CInt(Inscriptions.DataGridView1.Item(0, SELECT1).Value) > Whodunnit Then
                Inscriptions.DataGridView1.Item(0, SELECT1).Value = CStr(CInt(Inscriptions.DataGridView1.Item(0, SELECT1).Value) - 1)
            End If
        Next

        ModifEnCours = True

        ' When rows remain, the refresh runs with ModifEnCours True and both list box selections
        ' are restored, with item 0 deselected when another index was restored; an empty grid is
        ' refreshed with the flag False.
        If Inscriptions.DataGridView1.RowCount > 0 Then
            ModifEnCours = True
            Inscriptions.actualiserBoxes()
            Inscriptions.ListBox1.SelectedIndex = CInt(Slecteurlist1)
            If CInt(Slecteurlist1) > 0 Then
                Inscriptions.ListBox1.SetSelected(0, False)
            End If
            Inscriptions.ListBox2.SelectedIndex = CInt(slecteurlist2)
            If CInt(slecteurlist2) > 0 Then
                Inscriptions.ListBox2.SetSelected(0, False)
            End If
        Else
            ModifEnCours = False
            Inscriptions.actualiserBoxes()
        End If
        ModifEnCours = False
        System.Windows.Forms.Application.DoEvents()
        compterLesNoms()
        identitecompet.sauvegarde()

        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Checks the entry fields, rejects a duplicate person, a duplicate sail number, a full list,
    ''' or a class outside the existing groups once pointageManche has entries, then writes the boat
    ''' into the first free row, records an "inscrire" undo entry, clears the fields and rebuilds
    ''' the grid.
    ''' </summary>
    Public Sub Inscrire1Nouveau()
        'après la saisie  -si non saisie totale alors affichage message et sortie
        Dim liste1 As String
        Dim liste2 As String
        Dim frivol As String
        Dim coureur, Ncoureur, cclo, reponse2 As Integer
        Dim A, O, art20, anavig, prenom, classe, categorie, typemod, parenthese, psupl As String

        'si le nom, la categorie, le prenom, la classe, le n° sont vides alors sortie de la fonction
        If Inscriptions.TextBox1.Text = Nothing Or Inscriptions.TextBox2.Text = Nothing Or Inscriptions.TextBox3.Text = Nothing Or Inscriptions.ComboBox4.Text = Nothing Or Inscriptions.ComboBox1.Text = Nothing Or Inscriptions.ComboBox3.Text = Nothing Then
            ' Any blank among name, first name, sail number, class, category and club stops here;
            ' Nothing and "" are treated alike.
            MsgBox(trans("TousChampsRens"), vbExclamation)
            LogMessages(Now & " " & trans("ImpossInscrire") & " " & Inscriptions.TextBox1.Text & ". " & trans("TousChampsRens") & ".")
            Exit Sub
        End If

        'si un nom prenom classe categorie full double alors arret du recap
        For coureur = 1 To inscrits.GetUpperBound(1)
            ' A duplicate person matches name, first name, class and category of a row from 1 on;
            ' sail number and club are not part of this test.
            If Inscriptions.TextBox1.Text Like inscrits(1, coureur) And Inscriptions.TextBox2.Text Like inscrits(2, coureur) Then
                If Inscriptions.ComboBox4.Text Like inscrits(3, coureur) And Inscriptions.ComboBox1.Text Like inscrits(4, coureur) Then
                    beepBeep()
                    MsgBox(trans("ImpossInscrire") & " " & Inscriptions.TextBox1.Text & ". " & trans("CreeDoublonListInscr"), vbExclamation)
                    LogMessages(Now & " " & trans("ImpossInscrire") & " " & Inscriptions.TextBox1.Text & " " & trans("CreeDoublonListInscr"))
                    Inscriptions.TextBox1.Select()
                    Exit Sub
                End If
            End If
        Next coureur

        For coureur = 0 To inscrits.GetUpperBound(1)
            ' The sail number must be unique over all rows, row 0 included, whatever the other
            ' fields hold.
            If Inscriptions.TextBox3.Text Like inscrits(5, coureur) Then
                LogMessages(Now & " " & trans("ImpossInscrire") & " " & Inscriptions.TextBox3.Text & " : " & trans("numCharDejaPresentList"))
                MsgBox(trans("ImpossInscrire") & " " & Inscriptions.TextBox3.Text & " : " & trans("numCharDejaPresentList"), vbExclamation)
                Inscriptions.TextBox3.Select()
                Exit Sub
            End If

        Next coureur

        'on vérifie qu'on peut inscrire un nouveau coureur
        compterLesNoms() ' fait le total du nombre dans la liste

        ' compterLesNoms counts rows with a name, so 250 means every row from 1 to 250 is taken.
        If nbInscrits = 250 Then 'si egal alors message et sortie, sinon ajouter un nouveau coureur
            MsgBox(trans("LaListInscrPasDepass") & " " & 250 & " " & trans("pilotVersWPSupprInscr"), vbExclamation)
            Exit Sub
        End If

        Dim pns As Integer 'compte le nombre de groupes de classes

        ' pns ends as the count of leading groups whose first class is set, or 10 when all are.
        For pns = 0 To 9
            If groupeClasses(pns, 0) = "" Then
                Exit For
            End If
        Next pns

        ' Stops at the first group whose pointageManche entry 0 is set, so coureur < pns means at
        ' least one group has entries.
        For coureur = 0 To pns - 1
            If pointageManche(0, 0, coureur) > "" Then
                Exit For
            End If
        Next coureur
        If coureur < pns Then
            Dim membre As Integer
            ' The class in ComboBox4 must then be a member of one of the pns groups; membre stays
            ' within bounds only on a hit, and coureur reaching pns means no group holds it, as
            ' when pns is 2 and the class is in neither.
            For coureur = 0 To pns - 1
                For membre = 0 To groupeClasses.GetUpperBound(1)
                    If groupeClasses(coureur, membre) = Inscriptions.ComboBox4.Text Then
                        Exit For
                    End If
                Next membre
                If membre <= groupeClasses.GetUpperBound(1) Then
                    Exit For
                End If
            Next coureur
            If coureur = pns Then
                MsgBox(trans("ImpossAjouNouvCla") & " " & trans("VousPouvezExporter"), vbExclamation)
                Exit Sub
            End If
        End If

        'on insére un coureur
        For coureur = 1 To 250
            ' Takes the first row from 1 whose columns 1 to 6 are all empty, Nothing counting as
            ' empty for = "", so rows freed by deletion or purging are reused.
            If inscrits(1, coureur) = "" And inscrits(2, coureur) = "" And inscrits(3, coureur) = "" And inscrits(4, coureur) = "" And inscrits(5, coureur) = "" And inscrits(6, coureur) = "" Then
                '--- on a trouve une ligne vide pour enregistrer le nouveau coureur (ligne) "coureur"-------------
                Exit For
            End If
        Next coureur

        'coureur = position du futur nouveau coureur
        inscrits(0, coureur) = coureur
        ' Column 0 gets the row index as its id, and values are normalised as in
        ' modifierlacellule.
        inscrits(1, coureur) = UCase(Inscriptions.TextBox1.Text) 'nom
        inscrits(2, coureur) = UCase(Left(Inscriptions.TextBox2.Text, 1)) & LCase(Mid(Inscriptions.TextBox2.Text, 2))  'prenom 
        inscrits(3, coureur) = Inscriptions.ComboBox4.Text 'classe
        inscrits(4, coureur) = Inscriptions.ComboBox1.Text 'categorie 
        inscrits(5, coureur) = UCase(Inscriptions.TextBox3.Text) 'numéro du voilier
        inscrits(6, coureur) = Inscriptions.ComboBox3.Text 'nom du club



        LogMessages(Now & " " & trans("NouvInscr") & " " & UCase(Inscriptions.TextBox1.Text) & " " & UCase(Left(Inscriptions.TextBox2.Text, 1)) & LCase(Mid(Inscriptions.TextBox2.Text, 2)) & " " & Inscriptions.ComboBox4.Text & " " & Inscriptions.ComboBox1.Text & " " & UCase(Inscriptions.TextBox3.Text) & " " & Inscriptions.ComboBox3.Text)

        ' The undo record holds "inscrire", the row number, an empty field, columns 0 to 6, two
        ' empty fields, the grid ids, 0, 0 and both list box selections; the ids are gathered
        ' before the grid is rebuilt, so the new row is not among them.
        A = "inscrire"
        Ncoureur = coureur
        liste1 = Nothing
        anavig = inscrits(0, coureur)
        art20 = inscrits(1, coureur)
        prenom = inscrits(2, coureur)
        classe = inscrits(3, coureur)
        categorie = inscrits(4, coureur)
        typemod = inscrits(5, coureur)
        parenthese = inscrits(6, coureur)
        O = Nothing
        psupl = Nothing
        cclo = 0
        reponse2 = 0
        liste2 = CStr(CStr(Inscriptions.ListBox1.SelectedIndex).Clone)
        frivol = CStr(CStr(Inscriptions.ListBox2.SelectedIndex).Clone)

        Dim listerecap As String

        listerecap = ""

        For coureur = 0 To Inscriptions.DataGridView1.RowCount - 1

            listerecap = listerecap & "," & CStr(Inscriptions.DataGridView1.Item(0, coureur).Value)

        Next

        listerecap = listerecap.TrimStart(",")
        listerecap = listerecap.Trim(" ")

        HistoriqueAnnulInscriptions(A & ";" & Ncoureur & ";" & liste1 & ";" & anavig & ";" & art20 & ";" & prenom & ";" & classe & ";" & categorie & ";" & typemod & ";" & parenthese & ";" & O & ";" & psupl & ";" & listerecap & ";" & cclo & ";" & reponse2 & ";" & liste2 & ";" & frivol)
        'on nettoie 
        Inscriptions.TextBox1.Clear()
        Inscriptions.TextBox2.Clear()
        Inscriptions.ComboBox4.Text = ""
        Inscriptions.ComboBox1.Text = ""
        Inscriptions.TextBox3.Clear()
        Inscriptions.ComboBox3.Text = ""

        ' The boxes are refreshed first and the grid rebuilt afterwards so the new row appears in
        ' it.
        Inscriptions.actualiserBoxes()
        Inscriptions.regenereDatagridView1()
        Inscriptions.TextBox1.Focus()
        identitecompet.sauvegarde()
    End Sub

    ''' <summary>
    ''' Adds a placeholder row for sail number voile in the first free row from 1 to 250, with
    ''' translated labels in the name, first name, category and club columns; nothing is added when
    ''' every row is taken.
    ''' </summary>
    Public Sub noninscrit(voile As String)

        Dim coureur As Integer

        For coureur = 1 To 250
            If inscrits(1, coureur) = "" And inscrits(2, coureur) = "" And inscrits(3, coureur) = "" And inscrits(4, coureur) = "" And inscrits(5, coureur) = "" And inscrits(6, coureur) = "" Then
                Exit For
            End If
        Next coureur

        If coureur <= 250 Then
            ' When group nGroupe has a single class (slot 1 empty) that class is used directly;
            ' otherwise Dialognoninscrit is shown modally before classenoninscrit is read.
            If groupeClasses(nGroupe, 1) = Nothing Then
                classenoninscrit = groupeClasses(nGroupe, 0)
            Else
                Dialognoninscrit.ShowDialog()
            End If
            inscrits(0, coureur) = coureur
            inscrits(1, coureur) = trans("NONINSCRIT")
            inscrits(2, coureur) = trans("NonInscrit")
            inscrits(3, coureur) = classenoninscrit
            inscrits(4, coureur) = trans("NonInscrit")
            inscrits(5, coureur) = voile
            inscrits(6, coureur) = trans("NonInscrit")
            LogMessages(Now & " " & trans("InscrNonInscrCoursPtge") & " " & voile & "    " & trans("classe") & " " & classenoninscrit)
        End If
    End Sub

    ''' <summary>
    ''' Blanks all ten columns of rows 0 to 250, row 0 included, and empties the grid, so the
    ''' recount then gives 0.
    ''' </summary>
    Sub effacerdatagrid1()
        Dim L, C As Integer

        For L = 0 To 250
            For C = 0 To 9
                inscrits(C, L) = ""
            Next C
        Next L
        Inscriptions.DataGridView1.Rows.Clear()
        LogMessages(Now & " " & trans("EffacTotInscr"))
        compterLesNoms()
    End Sub
    ''' <summary>
    ''' Counts rows from 1 upward whose name column is non-empty, leaving row 0 out;
    ''' Inscrire1Nouveau relies on nbInscrits for the 250 limit, while Label1 shows the grid's own
    ''' row count.
    ''' </summary>
    Public Sub compterLesNoms()
        Dim coureur As Integer

        'compter le nombre d'inscrits si pas vide
        nbInscrits = 0

        For coureur = 1 To inscrits.GetUpperBound(1)
            If inscrits(1, coureur) <> "" Then
                nbInscrits = nbInscrits + 1
            End If
        Next coureur
        Inscriptions.Lblnombrenoms.Text = nbInscrits & " " & (trans("inscrTot"))
        Inscriptions.Lblnombrenoms.ForeColor = Color.Blue

        Inscriptions.Label1.Text = Inscriptions.DataGridView1.RowCount & " " & trans("inscrSelec")
    End Sub
    ''' <summary>
    ''' Blanks columns 0 to 8 of any numbered row (column 0 set) that lacks any of columns 1 to 6,
    ''' so it counts as free; rows without a number are skipped, then names are recounted and the
    ''' form refreshed.
    ''' </summary>
    Public Sub purgerliste()

        Dim Ligne, cellule, colonne As Integer
        For Ligne = 0 To inscrits.GetUpperBound(1)
            If inscrits(0, Ligne) <> Nothing Then
                For cellule = 1 To 6
                    If inscrits(cellule, Ligne) = Nothing Then
                        For colonne = 0 To 8
                            inscrits(colonne, Ligne) = Nothing
                        Next colonne
                    End If
                Next cellule
            End If
        Next Ligne
        compterLesNoms()
        Inscriptions.actualiserBoxes()
    End Sub


End Module
