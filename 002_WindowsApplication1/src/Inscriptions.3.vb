' Handles the registrant list of a form: merging one registrant's passages into another's,
' importing spreadsheet rows into the fixed registrant table, undoing an import, and keyboard
' entry of a new registrant. State lives in shared 2-D arrays: inscrits holds registrants in slots
' 1 to 250 with fields in the first dimension, import holds file rows, and pointageManche holds
' registrant numbers indexed by passage (0 to 3999), round (0 to 19) and group (0 to 9). After
' changes, regenereDatagridView1 and actualiserBoxes rebuild the grid and lists from these arrays.
' Option Compare Text makes every string = and Like here case-insensitive.
Option Compare Text
Imports Microsoft.VisualBasic
Imports System.Windows.Forms.Cursors
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32
Imports System
Imports System.Data
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class Inscriptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Merges the selected grid registrant into another one given by sail number. Every passage of
    ''' the selected internal number in its group is rewritten to the target's slot and recorded for
    ''' undo, and the selected registrant is then deleted. This happens only when the target's class
    ''' belongs to the group where the selected number was found.
    ''' </summary>
    Private Sub Regrouper2inscritsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Regrouper2inscritsToolStripMenuItem.Click

        Dim msgreponse As Integer
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        ' The row index is taken before the dialogs and is later stored in the undo record as
        ' ligneMax.
        Dim maLigne As Integer = DataGridView1.CurrentRow.Index
        Dim NVnuméroVoile As String

        msgreponse = MsgBox(trans("CetteComPermetInscrInscr") & vbCr & vbCr &
                    trans("Exemple:") _
                    & vbCr & trans("TartempionInscrit") & vbCr & vbCr & trans("ANAppliquer"),
                    MsgBoxStyle.OkCancel)
        If msgreponse = vbCancel Then
            Beep()
            Exit Sub
        End If
        beepBeep()
        NVnuméroVoile = InputBox(trans("AQuelNumVoilePointages") _
                                 & " " & CStr(DataGridView1.Item(5, DataGridView1.CurrentRow.Index).Value) & trans("?"), "WindPointage")

        If NVnuméroVoile = "" Then Exit Sub
        SeparateurLog()
        LogMessages(Now() & " " & trans("RegroupPtgesChar") _
                    & " " & CStr(DataGridView1.Item(5, DataGridView1.CurrentRow.Index).Value) _
                    & " " & trans("sontAttrChar") _
                    & " " & UCase(NVnuméroVoile))

        Dim indexD2, X1, Y1, Z1 As Integer
        ' This is a linear search of sail numbers. When nothing matches, the For leaves X1 at 251,
        ' which the next test treats as not registered.
        For X1 = 1 To 250
            If inscrits(5, X1) = UCase(NVnuméroVoile) Then Exit For
        Next X1

        If X1 = 251 Then
            beepBeep()
            MsgBox("  " & UCase(NVnuméroVoile) & " " & trans("pasInscr") _
                        & " ")
            LogEnRetrait(UCase(NVnuméroVoile) & " " & trans("neFigurePasListInscr"))
            SeparateurLog()
            Exit Sub
        End If

        Dim ligneaEffacer As Integer, numVoileP As String
        ligneaEffacer = DataGridView1.CurrentRow.Index
        numVoileP = DataGridView1.Item(5, ligneaEffacer).Value
        ' Column 0 of the grid holds the internal registrant number, the value stored in
        ' pointageManche and used as the inscrits slot below.
        Dim numFrançais As Integer = DataGridView1.Item(0, ligneaEffacer).Value


        ' Exit For leaves only the passage loop, so the scan goes on through later rounds and
        ' groups. nGroupe ends as the highest group index containing the number, and if the number
        ' appears nowhere, nGroupe keeps the value it already had.
        For Y1 = 0 To 9
            For Z1 = 0 To 19
                For indexD2 = 0 To 3999
                    If CInt(pointageManche(indexD2, Z1, Y1)) = numFrançais Then
                        nGroupe = Y1
                        Exit For
                    End If
                Next indexD2
            Next Z1
        Next Y1

        ' si la classe d'une ligne de la grille est incluse dans le gestionnaire de classes
        Dim classeNonGérée As Boolean = False
        ' Despite its name, classeNonGérée becomes True when the target's class matches one of the
        ' group's ten entries. Those entries are the right operand of Like, so they act as
        ' patterns.
        For Z1 = 0 To 9
            If inscrits(3, X1) Like groupeClasses(nGroupe, Z1) Then
                classeNonGérée = True
                Exit For
            End If
        Next Z1

        ' ===== Vérifier si le participant est gérée dans le déroulement de la manche en cours ==============
        Select Case classeNonGérée
            Case True
                msgreponse = MsgBox(numVoileP & " " & trans("vaEtreRemplTtesMan") _
                                    & " " & UCase(NVnuméroVoile) & ". " & vbCr & vbCr & _
                                     numVoileP & " " & trans("seraSupprListInscr"), MsgBoxStyle.OkCancel)
                If msgreponse = vbCancel Then
                    LogEnRetrait("*** " & trans("AbanRegrou") & " ***")
                    SeparateurLog()
                    Exit Sub
                End If

                Dim nouveaunuméro, nouveaunumérointerne As String, va As Object
                Dim action As String
                Dim indexP, manche, ligneMax As Integer
                Dim idxj, idxi As Integer
                Dim prénom, nom, sexe, catégorie, classe, nuitée, taille, club, voile, AM As String
                ' Only group nGroupe is rewritten, and occurrences of the number in other groups
                ' stay as they are.
                For idxi = 0 To 19 ' 19 = nbMaxTotalManches - 1 ' Selon l'organisation, le numéro de voile Ref peut se trouver à plusieurs endroits, donc on cherche sur l'année entière
                    For idxj = 0 To 3999
                        If CInt(pointageManche(idxj, idxi, nGroupe)) = numFrançais Then
                            ' The passage now holds the target's slot number X1, not its sail
                            ' number.
                            pointageManche(idxj, idxi, nGroupe) = X1
                            LogEnRetrait(numVoileP & " " & trans("estRemplPar") & " " & UCase(NVnuméroVoile) _
                            & " " & trans("atPassageN") & " " & idxj + 1 _
                            & " " & trans("manche") & " " & idxi + 1 _
                            & " " & trans("classe") & " " & listeClasses(nGroupe))

                            ' Each replaced passage gets its own undo record. It carries the old
                            ' internal number and the removed registrant's fields, so the history
                            ' has what it needs to restore both.
                            action = "regroupe"
                            indexP = idxj
                            nouveaunuméro = X1
                            nouveaunumérointerne = numFrançais
                            nom = inscrits(1, numFrançais)
                            prénom = inscrits(2, numFrançais)
                            classe = inscrits(3, numFrançais)
                            nuitée = inscrits(4, numFrançais)
                            catégorie = inscrits(5, numFrançais)
                            sexe = inscrits(6, numFrançais)
                            club = inscrits(7, numFrançais)
                            taille = inscrits(8, numFrançais)
                            manche = idxi
                            ligneMax = maLigne
                            voile = CStr(ListBox1.SelectedIndex).Clone
                            AM = CStr(ListBox2.SelectedIndex).Clone

                            Dim matableauCoursDEau As String = Nothing
                            ' Builds a comma list of the internal numbers of all grid rows. For
                            ' example, rows 3, 7 and 12 give ",3,7,12", and the TrimStart turns
                            ' this into "3,7,12". Commas keep the list apart from the ";" record
                            ' separator.
                            For v = 0 To DataGridView1.RowCount - 1
                                matableauCoursDEau = matableauCoursDEau & "," & CStr(DataGridView1.Item(0, v).Value)
                            Next
                            'supprimer la premiere virgule
                            matableauCoursDEau = matableauCoursDEau.TrimStart(",")
                            ' supprimer les espaces de début
                            matableauCoursDEau = matableauCoursDEau.Trim(" ")
                            ' The record has 17 fields joined by ";" in a fixed order, and any
                            ' reader of the history must split them in that same order.
                            va = action & ";" & _
                               indexP & ";" & _
                               nouveaunuméro & ";" & _
                                nouveaunumérointerne & ";" & _
                               nom & ";" & _
                               prénom & ";" & _
                               classe & ";" & _
                               nuitée & ";" & _
                               catégorie & ";" & _
                                sexe & ";" & _
                               club & ";" & _
                               taille & ";" & _
                               matableauCoursDEau & ";" & _
                               manche & ";" & _
                               ligneMax & ";" & _
                               voile & ";" & _
                               AM
                            HistoriqueAnnulInscriptions(va)
                        End If
                    Next idxj
                Next idxi

                ' This is logged before deletion, while inscrits still holds the slot's values.
                LogEnRetrait(trans("SupprInscrit") & " " & numVoileP & " " &
                    inscrits(1, numFrançais) & " " &
                    inscrits(2, numFrançais) & " " &
                    inscrits(3, numFrançais) & " " &
                    inscrits(4, numFrançais) & " " & _
                    inscrits(6, numFrançais))

                SeparateurLog()

                ' The Exit Sub that follows means purgerliste and regenereDatagridView1 below run
                ' only on the refused branch.
                SupprimerlaLigne("supprimederegrouper")
                Exit Sub

            ' Reached when the target's class matches none of the group's entries. Nothing is
            ' changed, and only a message and a log entry are produced.
            Case False

                Dim message1 As String
                message1 = trans("PasPossibPtgeDeN") & " " & numVoileP _
                            & " " & trans("to") & " " & NVnuméroVoile & ", " _
                            & trans("ilsNeSontPasInscrEns")
                MsgBox(message1)
                LogEnRetrait(message1)
                LogEnRetrait("*** " & trans("AbanRegrou") & " ***")
                SeparateurLog()

        End Select
        purgerliste()

        ' rafraichir lec juge en cas de mise en place d'une manche avec départs pré-attribués
        regenereDatagridView1()
    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        ' The label count shows the rows left in the grid by rechercher.
        rechercher()
        Label1.Text = (DataGridView1.RowCount & " " & trans("inscrSelec"))
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click

        ' Clears the entry line, then rebuilds the grid from inscrits.
        viderLigneSaisie()
        regenereDatagridView1()
    End Sub

    ''' <summary>
    ''' Clears the six entry controls that the Enter-key chain walks through.
    ''' </summary>
    Public Sub viderLigneSaisie()
        TextBox1.Text = Nothing
        TextBox2.Text = Nothing
        ComboBox4.Text = Nothing
        ComboBox1.Text = Nothing
        TextBox3.Text = Nothing
        ComboBox3.Text = Nothing
    End Sub

    ''' <summary>
    ''' Export, start places and print need at least one grid row, so they are greyed and disabled
    ''' while the grid is empty.
    ''' </summary>
    Public Sub gestionBoutons()
        If DataGridView1.RowCount = 0 Then
            XporterToolStripMenuItem.ForeColor = Color.Gray
            XporterToolStripMenuItem.Enabled = False
            PlacesDeDépartToolStripMenuItem.ForeColor = Color.Gray
            PlacesDeDépartToolStripMenuItem.Enabled = False
            TSBimprimer.ForeColor = Color.Gray
            TSBimprimer.Enabled = False
        Else
            XporterToolStripMenuItem.ForeColor = Color.Black
            XporterToolStripMenuItem.Enabled = True
            PlacesDeDépartToolStripMenuItem.ForeColor = Color.Black
            PlacesDeDépartToolStripMenuItem.Enabled = True
            TSBimprimer.ForeColor = Color.Black
            TSBimprimer.Enabled = True
        End If
    End Sub

    Public Sub formaterVoiles()
        Dim uuZ As Integer
        For uuZ = 0 To import.GetUpperBound(1)
            ' Replace on a Nothing cell would throw, hence the guard. For example, "FRA 123"
            ' becomes "FRA123". The loop starts at row 0, so that row is processed too.
            If import(5, uuZ) Is Nothing = False Then 'sinon erreur qd case vide
                import(5, uuZ) = import(5, uuZ).Replace(" ", "")
            End If
        Next uuZ

    End Sub

    ''' <summary>
    ''' Removes from import every row that repeats the translated column titles or has an empty
    ''' field in columns 1 to 6. Each one is logged before removal.
    ''' </summary>
    Public Sub virerLignesIncompletes()
        Dim uuC As Integer
        For uuC = 1 To import.GetUpperBound(1)
            ' Rows with an empty column 0 are skipped, which also skips the blanked rows that
            ' earlier removals leave at the end.
            If Not import(0, uuC) = Nothing Then
                ' And binds tighter than Or, so this reads as: all three title cells match, or any
                ' of columns 1 to 6 is empty.
                If import(1, uuC) = trans("Nom") And import(2, uuC) = trans("Prenom") And import(3, uuC) = trans("Classe") _
                Or import(1, uuC) = "" Or import(2, uuC) = "" Or import(3, uuC) = "" Or import(4, uuC) = "" Or import(5, uuC) = "" Or import(6, uuC) = "" Then
                    LogMessages(Now() & trans(";") & " " & import(0, uuC) & trans(";") & " " & import(1, uuC) & trans(";") & " " & import(2, uuC) & trans(";") & " " & _
                         import(3, uuC) & trans(";") & " " & import(4, uuC) & trans(";") & " " & import(5, uuC) & trans(";") & " " & import(6, uuC) & trans(";") & "   " & trans("LigneNonImportIncompl"))

                    Dim uu5 As Integer
                    ' Shifts every later row up one over columns 0 to 8, then blanks the last row.
                    ' For example, with rows 1 to 4 and row 2 removed, rows 3 and 4 move to 2 and
                    ' 3, and row 4 is cleared.
                    For uu5 = uuC To import.GetUpperBound(1) - 1
                        Dim uu1 As Integer
                        For uu1 = 0 To 8
                            import(uu1, uu5) = import(uu1, uu5 + 1)
                        Next uu1
                    Next uu5
                    Dim uu6 As Integer
                    For uu6 = 0 To 8
                        import(uu6, import.GetUpperBound(1)) = Nothing
                    Next uu6
                    ' The For bound was fixed on entry, so stepping back re-checks the row that
                    ' just moved into this index.
                    uuC = uuC - 1
                End If
            End If
        Next uuC
    End Sub

    ''' <summary>
    ''' Adds import rows 1 to importmax into free inscrits slots. It skips strict duplicates and
    ''' rows whose sail number already exists in the same class, and stops entirely once 250
    ''' registrants are counted.
    ''' </summary>
    Public Sub dedoublonner()
        formaterVoiles()

        importmax = mesureImport()

        ' compterLesNoms runs before each row, so the limit test sees the slots filled by earlier
        ' rows of this same import.
        For [imports] = 1 To importmax

            '2) Contrôler si une ligne du fichier Excel correspond à 1 ligne du datagrid
            compterLesNoms()

            If nbInscrits = 250 Then
                curseurstart()
                MsgBox(trans("LaListInscrPasDepass") _
                        & " " & 250 & " " & trans("pilotVersWPSupprInscr"), MsgBoxStyle.Exclamation)
                curseurstop()
                Exit Sub
            End If

            ' Vérification des doublons stricts
            Dim ii As Integer
            ' inscrits is the right operand of Like, so its values act as patterns. Characters
            ' such as *, ? or # in a stored value match loosely, and an empty slot only matches an
            ' empty import field.
            For ii = 1 To 250
                If import(1, [imports]) Like inscrits(1, ii) AndAlso import(2, [imports]) Like inscrits(2, ii) _
                    And import(2, [imports]) Like inscrits(2, ii) And import(3, [imports]) Like inscrits(3, ii) _
                    And import(4, [imports]) Like inscrits(4, ii) And import(5, [imports]) Like inscrits(5, ii) Then
                    ' A blank import row matches an empty slot, and leaving with ii below 251
                    ' keeps it from being inserted.
                    If import(2, [imports]) Is Nothing Then Exit For  ' permet de ne pas enregistrer la ligne vide
                    LogMessages(Now() & " " & trans("DoublonInscr") & ",  " & import(1, [imports]) & " " & import(2, [imports]) _
                                & " " & trans("pasImportCarDejaInscr"))
                    Exit For
                End If
            Next ii

            ' Vérification des homonymes ?
            If ii >= 251 Then
                For ii = 1 To 250
                    If import(2, [imports]) Is Nothing Then Exit For  ' permet de ne pas enregistrer la ligne vide
                    ' The same sail number in the same class blocks the row with Exit For. The
                    ' same sail number in a different class only warns and the loop goes on, so ii
                    ' still reaches 251 and the row is inserted.
                    If import(5, [imports]) Like inscrits(5, ii) Then
                        If import(3, [imports]) Like inscrits(3, ii) Then
                            curseurstart()
                            LogMessages(Now() & " " & UCase(import(5, [imports])) & trans(":") & " " & trans("numCharDejaPresentCla") _
                                        & ", " & import(1, [imports]) & " " & trans("pasImportCarDejaInscr"))
                            MsgBox(UCase(import(5, [imports])) & trans(":") & " " & trans("numCharDejaPresentCla") _
                                   & ", " & import(1, [imports]) & " " & trans("pasImportCarDejaInscr"), MsgBoxStyle.Exclamation)
                            curseurstop()
                            Exit For
                        Else
                            curseurstart()
                            LogMessages(Now() & " " & UCase(import(5, [imports])) & " " & trans("estInscrCla") _
                            & " " & import(3, [imports]) & " " & trans("etEnCla") _
                            & " " & inscrits(3, ii) & ". " & trans("PosePbSiClaEns"))
                            MsgBox(UCase(import(5, [imports])) & " " & trans("estInscrCla") _
                            & " " & import(3, [imports]) & " " & trans("etEnCla") _
                            & " " & inscrits(3, ii) & ". " & trans("PosePbSiClaEns"), MsgBoxStyle.Exclamation)
                            curseurstop()
                        End If
                    End If
                Next ii

                ' ii stays below 251 only after a blocked row or a blank row, so only those rows
                ' are left out.
                If ii >= 251 Then
                    For i = 1 To 250
                        ' si la ligne Datagrid est vide
                        If inscrits(1, i) = "" And inscrits(2, i) = "" And inscrits(3, i) = "" And inscrits(4, i) = "" And inscrits(5, i) = "" And inscrits(6, i) = "" Then
                            ' Column 0 of the slot is set to its own index, which is the internal
                            ' number later shown in grid column 0.
                            inscrits(0, i) = i
                            inscrits(1, i) = UCase(import(1, [imports]))
                            ' The first name gets one capital followed by lower case, so "jEAN"
                            ' becomes "Jean". The name and sail number are uppercased.
                            inscrits(2, i) = UCase(Strings.Left(import(2, [imports]), 1)) + LCase(Mid(import(2, [imports]), 2))
                            inscrits(3, i) = import(3, [imports])
                            inscrits(4, i) = import(4, [imports])
                            inscrits(5, i) = UCase(import(5, [imports]))
                            inscrits(6, i) = import(6, [imports])
                            ' Import column 7 goes to inscrits column 9, and inscrits columns 7
                            ' and 8 are not filled here.
                            inscrits(9, i) = import(7, [imports])
                            Exit For
                        End If
                    Next i
                    ' DoEvents lets the form process pending messages between inserted rows during
                    ' a long import.
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
        Next [imports]
        compterLesNoms()
    End Sub

    ''' <summary>
    ''' Counts incomplete import rows for the import dialog, then shows the dialog.
    ''' </summary>
    Private Sub AuditerImport() ' Compare import mais ne modifie pas le fichier import nettoyé
        importmax = mesureImport()

        Dim ignorés As Integer
        DialogImportationInscrits.Label1.Text = " " & trans("WPaTrouve") & " " & importmax & " " & trans("lignesVotreFic")

        Dim u, v As Integer
        For u = 1 To importmax
            ' Exit For counts a row once, however many of its fields 1 to 6 are empty.
            For v = 1 To 6
                If import(v, u) = Nothing Then
                    ignorés += 1
                    Exit For
                End If
            Next v
        Next u

        If ignorés > 0 Then
            DialogImportationInscrits.Label2.Text = ignorés & " " & trans("lignesNonImportIncompl")
        End If

        ''''''''' Contrôler si une ligne du fichier Excel correspond à 1 ligne du datagrid
        For u = 1 To importmax
            For iii = 1 To 250
                If import(1, u) Like inscrits(1, iii) AndAlso import(2, u) Like inscrits(2, iii) _
                   And import(2, u) Like inscrits(2, iii) And import(3, u) Like inscrits(3, iii) _
                   And import(4, u) Like inscrits(4, iii) And import(5, u) Like inscrits(5, iii) Then
                    If import(2, u) Is Nothing Then
                    End If
                End If
            Next iii
        Next u

        ' afficher le tableau d'import-------------------------------------------------------------
        DialogImportationInscrits.ShowDialog()
    End Sub

    ''' <summary>
    ''' Enter in each entry control moves focus to the next one, in the order TextBox1, TextBox2,
    ''' ComboBox4, ComboBox1, TextBox3, ComboBox3. Enter in the last control registers the entry.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case 13 ' Entrée
                TextBox2.Select()
                Exit Sub
            Case Else
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case 13 ' Entrée
                ComboBox4.Select()
                Exit Sub
            Case Else
        End Select
    End Sub

    Private Sub ComboBox4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ComboBox4.KeyDown
        Select Case e.KeyCode
            Case 13 ' Entrée
                ComboBox1.Select()
                Exit Sub
            Case Else
        End Select
    End Sub

    Private Sub ComboBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        Select Case e.KeyCode
            Case 13 ' Entrée
                TextBox3.Select()
                Exit Sub
            Case Else
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case 13 ' Entrée
                ComboBox3.Select()
                Exit Sub
            Case Else
        End Select
    End Sub

    Private Sub ComboBox3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ComboBox3.KeyDown
        Select Case e.KeyCode
            Case 13 ' Entrée
                ' Focus goes back to the first field so the next registrant can be typed at once.
                Inscrire1Nouveau()
                TextBox1.Focus()
                Exit Sub
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Refills both list boxes and the class, category and club combos, so it is called after
    ''' inscrits changes.
    ''' </summary>
    Public Sub actualiserBoxes()
        remplirListBox1()
        remplirListBox2()
        comboBoxClasses()
        comboBoxCategories()
        comboBoxClubs()
    End Sub

    ''' <summary>
    ''' Returns the last index of import's second dimension. Callers loop from 1 to this value, so
    ''' row 0 is not read by those loops.
    ''' </summary>
    Private Function mesureImport() As Integer
        Return import.GetUpperBound(1)
    End Function

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs)
        annulImport()
    End Sub

    ''' <summary>
    ''' Removes from inscrits every slot whose fields 1 to 6 equal an import row, then clears
    ''' import.
    ''' </summary>
    Public Sub annulImport()
        compterLesNoms()
        '''''''''' chercher la ligne dans Datagrid1 et la supprimer -------------------------------------------------
        '''''''''' chercher la ligne dans le tableau INSCRITS et la supprimer car l'annulation ne vaut que jusqu'à la fermeture du programme
        Dim importmax As Integer = mesureImport()

        For o = 1 To importmax

            For p = 1 To nbInscrits
                ' Uses = rather than Like. With Option Compare Text, the case changes made by
                ' dedoublonner (uppercased name and sail, capitalized first name) still match.
                If inscrits(1, p) = import(1, o) And inscrits(2, p) = import(2, o) And inscrits(3, p) = import(3, o) _
                    And inscrits(4, p) = import(4, o) And inscrits(5, p) = import(5, o) And inscrits(6, p) = import(6, o) Then
                    ' retireLigne does not lower nbInscrits, so this loop keeps the bound counted
                    ' by compterLesNoms above.
                    retireLigne(p)
                End If
            Next p

        Next o

        regenereDatagridView1()
        actualiserBoxes()


        ' Clearing import and disabling the menu item go together, so the same import cannot be
        ' undone a second time.
        import = Nothing
        ToolStripMenuItem2.Enabled = False
        ToolStripMenuItem2.ForeColor = Color.Gray
    End Sub

    ''' <summary>
    ''' This shifts slots x+1 to nbInscrits up one over columns 1 to 9 and blanks slot nbInscrits;
    ''' column 0 stays, so each slot keeps its own number as its reference.
    ''' For example, with x = 3 and nbInscrits = 5, slot 4 goes to 3, 5 goes to 4, and 5 is cleared.
    ''' nbInscrits itself is not changed here.
    ''' </summary>
    Public Sub retireLigne(ByVal x As Integer)
        Dim ni, j As Integer
        For ni = x To nbInscrits - 1
            For j = 1 To 9
                inscrits(j, ni) = inscrits(j, ni + 1)
            Next j
        Next ni

        For j = 0 To 9
            inscrits(j, nbInscrits) = Nothing
        Next j
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem2.Click
        annulImport()
    End Sub

    ''' <summary>
    ''' Erases the whole registrant list, but only after two successive OK/Cancel confirmations.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Dim reponse As Integer
        reponse = MessageBox.Show(" " & trans("LaListInscrVidee") & trans("!") & " ", "WindPointage - " & trans("Effacement"), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        ' 2 is the value of DialogResult.Cancel, so either refusal stops before anything is
        ' erased.
        If reponse = 2 Then Exit Sub
        reponse = MessageBox.Show(" " & trans("AttentionDangerListInscr") & trans("!") & " ", "WindPointage - " & trans("Effacement"), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        If reponse = 2 Then Exit Sub

        effacerdatagrid1()
        actualiserBoxes()
    End Sub
End Class
