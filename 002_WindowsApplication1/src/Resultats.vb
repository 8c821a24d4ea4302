' Shows the results of an event in DataGridViewResultats in one of three layouts: the overall
' individual ranking (affichegene), one round (AfficheManche) or clubs with their best members
' (affichequip). Every list box and radio handler writes its choice into shared state in
' declarations (nGroupe, category and class selections, optRegleChar) and then calls
' indivOuEquipe. indivOuEquipe recounts the rounds, rebuilds the ranking tables in
' classementgeneral and, for teams, in classementparequipe, and then picks the layout. Load must
' create the twenty round radios before anything reads them, and FormClosing removes them again.
' Option Compare Text makes string comparisons and Like case-insensitive.
Option Compare Text
Public Class resultats

    Public NomFeuille As String
    ''' <summary>
    ''' Has 21 slots, of which slot 0 is never filled; Load creates slots 1 to 20, and indivOuEquipe
    ''' checks slot 20 to know whether Load has run yet.
    ''' </summary>
    Public RadioButtonManche(20) As RadioButton

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Retour au menu principal
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds a 27-column grid: place, number, first name, last name, twenty round columns, total,
    ''' penalty and club. It fills one row per row of classementgeneral.compilmanches, then colours
    ''' red the unregistered pilots and each pilot's discarded round scores. indivOuEquipe calls it
    ''' only when nombreManches is above 0, after classementgeneral.general has run.
    ''' </summary>
    Public Sub affichegene()
        ' Affiche le classement individuel général
        Dim ligne As Integer
        Dim colonne As Integer
        Dim indimanche As Integer
        Dim compteur As Integer
        Dim rangemin As Integer
        Dim arr() As Integer

        ' Fixes the menu width and the form's client area at 1024 by 768.
        MenuStrip1.Size = New System.Drawing.Size(1024, 24)
        ClientSize = New System.Drawing.Size(1024, 768)

        ' Compte les manches en vue du classement
        '===========================================
        classementgeneral.compterlesmanches()

        LabelNbChars.Text = declarations.nombreAClasser & " " & declarations.trans("pilotes")

        ' Clearing columns as well as rows drops the layout of any earlier view, so all 27 columns
        ' are rebuilt.
        DataGridViewResultats.Rows.Clear()
        DataGridViewResultats.Columns.Clear()

        With DataGridViewResultats
            ' Création et formatage des colonnes
            .ColumnCount = 27
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).Name = declarations.trans("Place")
            .Columns(0).Width = 36
            .Columns(1).Name = declarations.trans("Num")
            .Columns(1).DefaultCellStyle.Font = New Font(DataGridViewResultats.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(1).Width = 50
            .Columns(2).Name = declarations.trans("Prenom")
            .Columns(2).Width = 76
            .Columns(3).Name = declarations.trans("Nom")
            .Columns(3).Width = 112
            ' Grid columns 4 to 23 hold rounds 1 to 20, named from the translated "M" followed by
            ' the round number, so the fifth round column is M5.
            For colonne = 0 To 19
                .Columns(colonne + 4).Name = declarations.trans("M") & Format(colonne + 1, "###")
                .Columns(colonne + 4).Width = 32
            Next colonne
            .Columns(24).Name = declarations.trans("Total")
            .Columns(24).DefaultCellStyle.Font = New Font(DataGridViewResultats.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(24).Width = 50
            .Columns(25).Name = declarations.trans("Penal.")
            .Columns(25).Width = 38
            .Columns(26).Name = declarations.trans("Club")
            .Columns(26).Width = 136

            .AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
        End With

        ' Masque les colonnes à partir de la manche suivante la dernière disputée
        For indimanche = 4 + declarations.nombreManches To 23
            DataGridViewResultats.Columns(indimanche).Visible = False
        Next indimanche

        'Remplissage avec les pilotes
        For ligne = 0 To declarations.nombreAClasser - 1
            ' place , numéro, prénom, nom,
            ' manches (tri)
            ' total et pénal (tri)
            Dim row0(26) As Object
            ' In compilmanches, column 0 is the pilot's row in declarations.inscrits, columns 1 to
            ' 20 are round points, 21 is the total and 22 is the place.
            row0(0) = classementgeneral.compilmanches(ligne, 22)
            row0(1) = declarations.inscrits(5, classementgeneral.compilmanches(ligne, 0))
            row0(2) = declarations.inscrits(2, classementgeneral.compilmanches(ligne, 0))
            row0(3) = declarations.inscrits(1, classementgeneral.compilmanches(ligne, 0))
            For indimanche = 1 To 20
                row0(3 + indimanche) = classementgeneral.compilmanches(ligne, indimanche)
            Next indimanche
            row0(24) = classementgeneral.compilmanches(ligne, 21)
            row0(25) = declarations.inscrits(7, classementgeneral.compilmanches(ligne, 0)) ' pénal
            row0(26) = declarations.inscrits(6, classementgeneral.compilmanches(ligne, 0)) ' club
            DataGridViewResultats.Rows.Add(row0)
        Next ligne

        ' Pilotes non inscrits : rouge
        '==============================
        For ligne = 0 To declarations.nombreAClasser - 1
            ' Like treats the translated text as a pattern, and Option Compare Text ignores case.
            If CStr(DataGridViewResultats.Item(3, ligne).Value) Like declarations.trans("NONINSCRIT") Then
                DataGridViewResultats.Item(3, ligne).Style.ForeColor = Color.Red
                DataGridViewResultats.Item(2, ligne).Style.ForeColor = Color.Red
                DataGridViewResultats.Item(1, ligne).Style.ForeColor = Color.Red
            End If
        Next ligne

        ' Points non attribués au classement : rouge
        ReDim arr(declarations.nombreManches - 1)
        For ligne = 0 To DataGridViewResultats.RowCount - 1
            For indimanche = 4 To 3 + declarations.nombreManches
                arr(indimanche - 4) = CInt(DataGridViewResultats.Item(indimanche, ligne).Value)
            Next indimanche
            ' Sorting ascending and then reversing puts the largest, that is the worst, point
            ' scores first, so the first rangemin entries are the scores left out of the total.
            Array.Sort(arr) ' Trier par ordre croissant
            Array.Reverse(arr)
            ' Example: 5 rounds with 4 counted gives rangemin 1. Scores 3, 7, 2, 9, 4 sort to 9,
            ' 7, 4, 3, 2, and only the cell holding 9 turns red.
            rangemin = declarations.nombreManches - classementgeneral.nombreManchesACompter
            For compteur = 0 To rangemin - 1
                ' Scans from the last played round back to the first, so among equal scores the
                ' later round is marked first. The red check stops one cell being marked twice:
                ' with two 9s and rangemin 2, the second pass skips the red 9 and marks the
                ' earlier one.
                For colonne = 3 + declarations.nombreManches To 4 Step (-1)
                    If CInt(DataGridViewResultats.Item(colonne, ligne).Value) = arr(compteur) AndAlso Not DataGridViewResultats.Item(colonne, ligne).Style.ForeColor = Color.Red Then
                        DataGridViewResultats.Item(colonne, ligne).Style.ForeColor = Color.Red
                        Exit For
                    End If
                Next colonne
            Next compteur
        Next ligne

        DataGridViewResultats.Show()
    End Sub

    ''' <summary>
    ''' Returns the index of the first round slot whose first entry for the current group equals
    ''' Nothing, which is the number of rounds stored before it; returns 20 when no slot is empty.
    ''' </summary>
    Private Function CombienDeManches() As Integer
        ' Renvoie la manche la plus élevée disputée 0 = aucune
        Dim manchetmp As Integer = 0
        For manchetmp = 0 To 19
            If declarations.pointageManche(0, manchetmp, declarations.nGroupe) = Nothing Then
                Return manchetmp
            End If
        Next manchetmp
        Return 20
    End Function

    ''' <summary>
    ''' Lists each club as a bold header row (place, name, points), followed by up to three member
    ''' rows. Short teams are padded with "Absent" rows, and a blank row separates each club.
    ''' Depends on classementparequipe.recenserlesclubs and remplircompilclubs having run after
    ''' classementgeneral.general.
    ''' </summary>
    Public Sub affichequip()
        '================================
        ' Affiche le Classement par Équipes
        '=================================

        ' Compte les manches en vue du classement
        '===========================================
        classementgeneral.compterlesmanches()

        LabelNbChars.Text = declarations.nombreAClasser & " " & declarations.trans("pilotes")

        ' Réinitialise les colonnes
        DataGridViewResultats.Rows.Clear()

        Dim indiv As Integer
        Dim indiclasse As Integer
        Dim ote As Integer

        ' Création et formatage

        With DataGridViewResultats
            ' Création et formatage des colonnes
            .ColumnCount = 3
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).Name = declarations.trans("Place")
            .Columns(0).Width = 30
            .Columns(1).Name = declarations.trans("Club")
            .Columns(1).DefaultCellStyle.Font = New Font(DataGridViewResultats.DefaultCellStyle.Font, FontStyle.Regular)
            .Columns(1).Width = 250
            .Columns(2).Name = declarations.trans("Points")
            .Columns(2).Width = 50
        End With

        'Remplissage avec les pilotes
        For indiclasse = 1 To classementparequipe.nombreclubs
            indiv = 0
            Dim row0 As Object() = New Object() {classementparequipe.compilclubs(indiclasse, 0), classementparequipe.listeclubs(classementparequipe.compilclubs(indiclasse, 1)), classementparequipe.compilclubs(indiclasse, 2)}
            DataGridViewResultats.Rows.Add(row0)
            ' Lets the form process pending messages between clubs.
            System.Windows.Forms.Application.DoEvents()

            ' Walks pilots in compilmanches row order and keeps the first three whose club text
            ' equals this club's name, showing "first last" and the pilot's total from column 21.
            For i = 0 To declarations.nombreAClasser - 1
                If declarations.inscrits(6, classementgeneral.compilmanches(i, 0)) = classementparequipe.listeclubs(classementparequipe.compilclubs(indiclasse, 1)) Then
                    Dim row1 As Object() = New Object() {"", declarations.inscrits(2, classementgeneral.compilmanches(i, 0)) & " " & declarations.inscrits(1, classementgeneral.compilmanches(i, 0)), classementgeneral.compilmanches(i, 21)}
                    DataGridViewResultats.Rows.Add(row1)
                    indiv += 1
                    If indiv = 3 Then Exit For
                End If
            Next i
            ' ote is the number of rounds scored for a missing member, chosen by round count and
            ' by optRegleChar. Example: 12 rounds gives 10 with rule 0, 12 - 12\4 = 9 with rule 1,
            ' and 12 - 14\6 = 10 otherwise. nombreManches is between 1 and 20 here, so one case
            ' always matches.
            Select Case declarations.nombreManches
                Case 1 To 3
                    ote = declarations.nombreManches
                Case 4 To 7
                    ote = declarations.nombreManches - 1
                Case 8 To 9 'octav
                    If declarations.optRegleChar = 2 Then ' Blokart
                        ote = declarations.nombreManches - 1
                    Else                            ' Toutes variations de Mini4
                        ote = declarations.nombreManches - 2
                    End If
                Case 10 To 20
                    If declarations.optRegleChar = 0 Then
                        ote = declarations.nombreManches - 2
                    ElseIf declarations.optRegleChar = 1 Then
                        ote = declarations.nombreManches - declarations.nombreManches \ 4
                    Else
                        ote = declarations.nombreManches - (declarations.nombreManches + 2) \ 6
                    End If
            End Select

            ' Each missing member costs ote times (nombreAClasser + 1), one place worse than the
            ' last ranked pilot in every counted round. Example: ote 9 and 30 pilots gives 279. A
            ' club with no member found gets no padding rows.
            If indiv = 2 Then
                Dim row1 As Object() = New Object() {Nothing, declarations.trans("Absent"), ote * (declarations.nombreAClasser + 1)}
                DataGridViewResultats.Rows.Add(row1)
            End If
            If indiv = 1 Then
                Dim row1 As Object() = New Object() {Nothing, declarations.trans("Absent"), ote * (declarations.nombreAClasser + 1)}
                DataGridViewResultats.Rows.Add(row1)
                DataGridViewResultats.Rows.Add(row1)
            End If

            Dim row2 As Object() = New Object() {Nothing, "", ""}
            DataGridViewResultats.Rows.Add(row2)
        Next indiclasse

        ' Only club header rows have a place value. Member rows hold "" and padding rows hold
        ' Nothing, and CStr of either compares equal to Nothing, so those rows keep the default
        ' style.
        For x = 0 To DataGridViewResultats.RowCount - 1
            If CStr(DataGridViewResultats.Item(0, x).Value) <> Nothing Then
                With DataGridViewResultats
                    .Item(0, x).Style.Font = New Font(DataGridViewResultats.DefaultCellStyle.Font, FontStyle.Bold)
                    .Item(0, x).Style.BackColor = Color.Azure
                    .Item(2, x).Style.Font = New Font(DataGridViewResultats.DefaultCellStyle.Font, FontStyle.Bold)
                    .Item(2, x).Style.BackColor = Color.Azure
                    .Item(1, x).Style.Font = New Font(DataGridViewResultats.DefaultCellStyle.Font, FontStyle.Bold)
                    .Item(1, x).Style.BackColor = Color.Azure
                End With
            End If
        Next x

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the selected categories into declarations.selectionCategories, which is cleared
    ''' first, and joins them into the space-separated declarations.categorieAClasser for the label.
    ''' It then refreshes the ranking. The first list entry is "all categories" whenever there are
    ''' several categories, so a selection starting at index 0 shows that label instead.
    ''' </summary>
    Private Sub ListBoxCateg_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxCateg.SelectedIndexChanged
        ' Affiche le classement par catégories
        ' Mise à jour des restrictions éventuelles
        '******************************************
        Dim strCat As Object
        Dim indcat As Integer
        Dim indcat1 As Integer
        ' Clears slots 0 to 8, so no category from an earlier selection remains in those slots.
        Array.Clear(declarations.selectionCategories, 0, 9)
        declarations.categorieAClasser = Nothing
        indcat = 0
        For Each strCat In ListBoxCateg.SelectedItems
            declarations.selectionCategories(indcat) = strCat
            indcat = indcat + 1
            System.Windows.Forms.Application.DoEvents()
        Next
        ' Loops up to indcat, one past the last filled slot, so the slot after the selection
        ' (cleared above) is also appended.
        For indcat1 = 0 To indcat
            declarations.categorieAClasser = declarations.categorieAClasser & " " & declarations.selectionCategories(indcat1)
        Next indcat1
        If ListBoxCateg.SelectedIndex = 0 Then
            LabelCateg.Text = declarations.trans("ToutesCateg")
        Else
            LabelCateg.Text = declarations.trans("Categorie:") & declarations.categorieAClasser
        End If
        indivOuEquipe()
    End Sub

    ''' <summary>
    ''' Same flow as the category handler, for classes: it fills selectionClasses and classeAClasser
    ''' and then refreshes. Index 0 is "Scratch" when the group has several classes, and in that
    ''' case the label lists all ten class slots of the current group.
    ''' </summary>
    Private Sub ListBoxClasses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxClasses.SelectedIndexChanged
        ' Affiche le classement par classes
        ' Mise à jour des restrictions éventuelles
        '******************************************
        Dim strCla As Object
        Dim indcla As Integer
        Dim indcla1 As Integer
        Array.Clear(declarations.selectionClasses, 0, 9)
        declarations.classeAClasser = Nothing
        indcla = 0
        For Each strCla In ListBoxClasses.SelectedItems
            declarations.selectionClasses(indcla) = strCla
            indcla = indcla + 1
            System.Windows.Forms.Application.DoEvents()
        Next
        For indcla1 = 0 To indcla
            declarations.classeAClasser = declarations.classeAClasser & " " & declarations.selectionClasses(indcla1)
        Next indcla1
        If ListBoxClasses.SelectedIndex = 0 Then
            LabelClasse.Text = declarations.trans("Classe:") & " " & declarations.groupeClasses(declarations.nGroupe, 0) & "  " & declarations.groupeClasses(declarations.nGroupe, 1) & "  " & declarations.groupeClasses(declarations.nGroupe, 2) & "  " & declarations.groupeClasses(declarations.nGroupe, 3) & "  " & declarations.groupeClasses(declarations.nGroupe, 4) & "  " & declarations.groupeClasses(declarations.nGroupe, 5) & "  " & declarations.groupeClasses(declarations.nGroupe, 6) & "  " & declarations.groupeClasses(declarations.nGroupe, 7) & "  " & declarations.groupeClasses(declarations.nGroupe, 8) & "  " & declarations.groupeClasses(declarations.nGroupe, 9)
        Else
            LabelClasse.Text = declarations.trans("Classe:") & declarations.classeAClasser
        End If
        indivOuEquipe()
    End Sub

    ''' <summary>
    ''' Switching group resets everything that depends on it. It recounts rounds, re-enables the
    ''' round radios and refills the class and category lists for the new group. Setting
    ''' SelectedItem on the lists runs their handlers, and each of those calls indivOuEquipe before
    ''' the final call here.
    ''' </summary>
    Private Sub ListBoxGroupes_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBoxGroupes.SelectedIndexChanged
        ' Affiche le classement par groupe
        ' Mise à jour des restrictions éventuelles
        '******************************************

        declarations.nGroupe = ListBoxGroupes.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected, for example while the list is being
        ' cleared; group 0 is used then.
        If declarations.nGroupe < 0 Then declarations.nGroupe = 0
        declarations.categorieAClasser = declarations.trans("ToutesCateg")
        ' Compte les manches de cette épreuve pour le groupe sélectionné
        classementgeneral.compterlesmanches()
        GestionRadioManches()
        remplirListBoxClasses()
        remplirListBoxCateg()
        ' Mise à jour des labels et des listes
        ListBoxCateg.SelectedItem = ListBoxCateg.Items(0)
        ListBoxClasses.SelectedItem = ListBoxClasses.Items(0)
        ListBoxGroupes.SelectedItem = ListBoxGroupes.Items(declarations.nGroupe)
        LabelCateg.Text = declarations.trans("ToutesCateg")
        ' Joins the ten class slots of the group with two spaces each and strips Chr(160)
        ' characters from both ends.
        LabelClasse.Text = (declarations.trans("Classe:") & " " & declarations.groupeClasses(declarations.nGroupe, 0) & "  " & declarations.groupeClasses(declarations.nGroupe, 1) & "  " & declarations.groupeClasses(declarations.nGroupe, 2) & "  " & declarations.groupeClasses(declarations.nGroupe, 3) & "  " & declarations.groupeClasses(declarations.nGroupe, 4) & "  " & declarations.groupeClasses(declarations.nGroupe, 5) & "  " & declarations.groupeClasses(declarations.nGroupe, 6) & "  " & declarations.groupeClasses(declarations.nGroupe, 7) & "  " & declarations.groupeClasses(declarations.nGroupe, 8) & "  " & declarations.groupeClasses(declarations.nGroupe, 9)).Trim(Chr(160))
        LabelGroupe.Text = declarations.trans("GroupeCla:") & " " & declarations.listeClasses(declarations.nGroupe)
        RadioButtonGeneral.Checked = True
        indivOuEquipe()
    End Sub

    ''' <summary>
    ''' Single entry point for refreshing the grid, called by almost every handler. With no round
    ''' played it empties the grid. Otherwise it rebuilds the tables through
    ''' classementgeneral.general and shows the overall view, the checked round, or the team view.
    ''' </summary>
    Public Sub indivOuEquipe()
        ' Actualise l'affichage des résultats en fonction du type du classement et du choix du mode d'affichage
        '==========================================================================================================
        Dim compteur As Integer
        ' The designer's checked radios call this before Load has made the round radios: nothing to show yet.
        If RadioButtonManche(20) Is Nothing Then Exit Sub
        ' The cursor is hidden while tables and grid are rebuilt and shown again at the end.
        Cursor.Hide()

        ' Compte les manches à inclure dans le classement
        '================================================
        classementgeneral.compterlesmanches()

        If declarations.nombreManches > 0 Then
            If RadioButtonIndiv.Checked Then
                ' Génération du tableau propice au classement individuel
                ' Cf. genemanche.vb
                '=========================================================
                classementgeneral.general()

                If RadioButtonGeneral.Checked Then
                    ' Affichage du classement des manches disputées par catégorie et par classe
                    affichegene()
                End If
                ' Affichage du classement de la manche sélectionnée
                For compteur = 1 To 20
                    ' All round radios sit in GroupBoxManches, so at most one of them is checked
                    ' at a time.
                    If RadioButtonManche(compteur).Checked Then
                        AfficheManche(compteur)
                    End If
                Next compteur
            ElseIf RadioButtonEquipe.Checked Then
                ' Génération du tableau propice au classement des équipes
                ' Cf. genemanche.vb
                '=========================================================
                classementgeneral.general()
                ' Clubs must be listed before compilclubs is filled, and affichequip reads both.
                classementparequipe.recenserlesclubs()
                classementparequipe.remplircompilclubs()
                affichequip()
            End If
        Else
            DataGridViewResultats.Rows.Clear()
            DataGridViewResultats.Columns.Clear()
        End If

        Cursor.Current = Cursors.Default
        Cursor.Show()
    End Sub

    ''' <summary>
    ''' Asks Inscriptions.recenserCategories to fill declarations.listCategories and counts the
    ''' leading non-empty entries, up to 250. One category is listed alone; several are listed after
    ''' an "all categories" entry, so 3 categories give 4 items. With none, the list stays empty.
    ''' </summary>
    Private Sub remplirListBoxCateg()
        ' Met à jour la listBox des catégories.
        ListBoxCateg.Items.Clear()
        ' Récupère les catégories existantes
        Inscriptions.recenserCategories()

        Dim indCate As Integer
        Dim indCate1 As Integer

        For indCate = 0 To 249
            If declarations.listCategories(indCate, 0) = Nothing Then
                Exit For
            End If
        Next indCate

        If indCate = 1 Then
            ListBoxCateg.Items.Add(declarations.listCategories(0, 0))
        End If
        If indCate > 1 Then
            ListBoxCateg.Items.Add(declarations.trans("ToutesCateg"))
            For indCate1 = 0 To indCate - 1
                ListBoxCateg.Items.Add(declarations.listCategories(indCate1, 0))
            Next indCate1
        End If
    End Sub

    ''' <summary>
    ''' Counts the filled class slots of the current group, scanning slots 1 to 9 and taking slot 0
    ''' as filled. Example: slots 0 to 2 filled and slot 3 empty gives indCla 3, so the list is
    ''' Scratch followed by three classes. A single class is listed without Scratch, and with all
    ''' ten slots filled indCla ends at 10.
    ''' </summary>
    Private Sub remplirListBoxClasses()
        ' Met à jour la listBox des classes.
        ListBoxClasses.Items.Clear()
        Dim indCla As Integer
        Dim indCla1 As Integer
        ' Recherche des classes disputées dans cette épreuve
        For indCla = 1 To 9
            If declarations.groupeClasses(declarations.nGroupe, indCla) = Nothing Then
                Exit For
            End If
        Next indCla

        If indCla = 1 Then
            ListBoxClasses.Items.Add(declarations.groupeClasses(declarations.nGroupe, 0))
        End If
        If indCla > 1 Then
            'Cf. lexique : trans("Scratch") = "Scratch"
            ListBoxClasses.Items.Add(declarations.trans("Scratch"))
            For indCla1 = 0 To indCla - 1
                ListBoxClasses.Items.Add(declarations.groupeClasses(declarations.nGroupe, indCla1))
            Next indCla1
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The local counter stops at the first of rows 1 to 9 of declarations.groupeClasses whose slot
    ''' 0 is empty, and row 0 is taken as filled. Example: rows 1 and 2 filled gives 3 groups, whose
    ''' names are taken from declarations.listeClasses.
    ''' </summary>
    Private Sub remplirListBoxGroupes()
        ' Met à jour la listBox des groupes.
        ListBoxGroupes.Items.Clear()
        Dim groupeClasses As Integer
        Dim indicegroupes As Integer
        ' Recherche des classes disputées dans cette épreuve
        For groupeClasses = 1 To 9
            If declarations.groupeClasses(groupeClasses, 0) = Nothing Then
                Exit For
            End If
        Next groupeClasses

        For indicegroupes = 0 To groupeClasses - 1
            ListBoxGroupes.Items.Add(declarations.listeClasses(indicegroupes))
        Next indicegroupes
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows the progress bar and starts BackgroundWorker1; RunWorkerAsync throws
    ''' InvalidOperationException if the worker is still busy.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Exportation en XLS
        ProgressBar1.Visible = True
        outils.curseurstop()
        enregistrer.Protbelvinia()
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both on the radio that loses its check and on the one that gains it, so
    ''' a switch can refresh the grid twice.
    ''' </summary>
    Private Sub RadioButtonEquipe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonEquipe.CheckedChanged
        indivOuEquipe()
    End Sub

    ''' <summary>
    ''' Same branching as TSBimprimer_Click, but it calls enregistrer.Protbelvinia first and leaves
    ''' declarations.marqProclam as it is.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Imprimer
        enregistrer.Protbelvinia()
        If RadioButtonIndiv.Checked Then
            If RadioButtonGeneral.Checked Then
                ' Classement individuel général
                impressionsresultatsindiv.impression()
            Else
                ' Classement individuel d'une seule manche
                impressionunemanche.impression()
                System.Windows.Forms.Application.DoEvents()
            End If
        Else
            ' Classement par équipes
            impressionsresultatsequip.impression()
        End If
    End Sub

    ''' <summary>
    ''' Load creates and adds a new set of round radios each time it runs. Removing them here stops
    ''' the group box from keeping older ones next to the new ones.
    ''' </summary>
    Private Sub resultats_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Supprimer les radios manches
        '================================================
        For i = 1 To 20
            Me.GroupBoxManches.Controls.Remove(Me.RadioButtonManche(i))
        Next i

    End Sub

    ''' <summary>
    ''' Order matters here. The round radios must exist before GestionRadioManches and indivOuEquipe
    ''' use them, and rounds must be counted before the radios are enabled. The lists must be filled
    ''' before their first items are selected. Selecting those items, and checking a rule radio,
    ''' runs handlers that refresh the grid before the final call.
    ''' </summary>
    Private Sub resultats_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Création des tooltips.
        ' Et, sert, aussi, à cette occasion, à mettre les chaînes de caractères selon la langue à afficher à l'écran.
        ToolTip1.SetToolTip(LabelCateg, declarations.trans("CatSelec"))
        ToolTip1.SetToolTip(LabelClasse, declarations.trans("ClassSelec"))
        ToolTip1.SetToolTip(ListBoxCateg, declarations.trans("CatAff"))
        ToolTip1.SetToolTip(LabelNbChars, declarations.trans("NbPilotSelecClaCat"))
        RadioButtonIndiv.Text = declarations.trans("individuel")
        RadioButtonEquipe.Text = declarations.trans("parEquipe")
        ToolTip1.SetToolTip(LabelGroupe, declarations.trans("ClassSelec"))
        RadioButtonGeneral.Text = declarations.trans("general")
        Proclamer.Text = declarations.trans("Proclamer")

        '   Crée les radios manches
        '================================================
        For I = 1 To 20
            RadioButtonManche(I) = New System.Windows.Forms.RadioButton
            RadioButtonManche(I).AutoSize = True
            ' Two columns of ten radios: column (I-1)\10 sets x to 8 or 88, and row (I-1) mod 10
            ' sets y to 44 plus 24 per row. Round 13 lands at (88, 92).
            RadioButtonManche(I).Location = New System.Drawing.Point(8 + ((I - 1) \ 10) * 80, 44 + ((I - 1) - ((I - 1) \ 10) * 10) * 24)
            RadioButtonManche(I).TabStop = True
            RadioButtonManche(I).Text = declarations.trans("manche") & " " & CStr(I)
            RadioButtonManche(I).UseVisualStyleBackColor = True

            GroupBoxManches.Controls.Add(RadioButtonManche(I))
            ' The handler is attached after the radio is created, so no radio fires it while the
            ' set is being built.
            AddHandler RadioButtonManche(I).CheckedChanged, AddressOf RadioButtonManche_CheckedChanged

        Next I

        GroupBoxTypeDeComptage.Text = declarations.trans("TypeDeComptage")
        RadioButtonAutres.Text = declarations.trans("Autres")
        GroupBoxIndOuEqu.Text = declarations.trans("Classement")
        GroupBoxManches.Text = declarations.trans("Classement")
        ExporterToolStripMenuItem.Text = declarations.trans("Exporter")
        CopierLaListeDansLePressePapierToolStripMenuItem.Text = declarations.trans("CopierListPressPap")
        CréerFichierExcelToolStripMenuItem.Text = declarations.trans("CreerFicXls") & " (.xls)"
        ToolStripMenuItem1.Text = declarations.trans("CreerFicOOCalc") & " (.ods)"
        PageWebToolStripMenuItem.Text = declarations.trans("CreerPageWeb") & " (.html)"
        VersFichierTXTséparateurTabulationToolStripMenuItem.Text = declarations.trans("CreerFicTxt") & " (.txt " & declarations.trans("ou") & " .csv)"
        VersFichierTXTséparateurTabulationToolStripMenuItem.ToolTipText = declarations.trans("txtSepTabCsv")
        CréerUnNouveauFichierWindPointageToolStripMenuItem.Text = declarations.trans("CreerFicWPPilotAff")
        TSBimprimer.Text = declarations.trans("Imprimer")
        TSBimprimer.ToolTipText = declarations.trans("ImprimListAff")
        TSMretour.Text = declarations.trans("Continuer")
        TSMretour.ToolTipText = declarations.trans("RetourMenuPrin")
        SaveFileDialog1.Filter = declarations.trans("fichierWeb") & " *.html | *.html"
        SaveFileDialog2.Filter = declarations.trans("fichierExcel") & " *. xls |*.xls"
        SaveFileDialog3.Filter = declarations.trans("fichierCalc") & " *. ods |*.ods"
        SaveFileDialog4.Filter = declarations.trans("fichierXml") & " *. xml |*.xml"
        Me.Text = declarations.trans("Resultats") & " - WindPointage"

        ' Rempli les ComboBoxes catégories et classes et groupes
        classementgeneral.compterlesmanches()
        GestionRadioManches()
        remplirListBoxCateg()
        remplirListBoxClasses()
        remplirListBoxGroupes()
        ' Sélectionne toutes les catégories
        ListBoxCateg.SelectedItem = ListBoxCateg.Items(0)
        ListBoxClasses.SelectedItem = ListBoxClasses.Items(0)
        ListBoxGroupes.SelectedItem = ListBoxGroupes.Items(0)

        ' Mise en valeur des sélections en couleur bleue
        LabelNbChars.ForeColor = Color.Blue
        LabelCateg.ForeColor = Color.Blue
        LabelClasse.ForeColor = Color.Blue
        LabelGroupe.ForeColor = Color.Blue
        LabelCateg.Text = declarations.trans("ToutesCateg")
        LabelClasse.Text = (declarations.trans("Classe:") & " " & declarations.groupeClasses(declarations.nGroupe, 0) & "  " & declarations.groupeClasses(declarations.nGroupe, 1) & "  " & declarations.groupeClasses(declarations.nGroupe, 2) & "  " & declarations.groupeClasses(declarations.nGroupe, 3) & "  " & declarations.groupeClasses(declarations.nGroupe, 4) & "  " & declarations.groupeClasses(declarations.nGroupe, 5) & "  " & declarations.groupeClasses(declarations.nGroupe, 6) & "  " & declarations.groupeClasses(declarations.nGroupe, 7) & "  " & declarations.groupeClasses(declarations.nGroupe, 8) & "  " & declarations.groupeClasses(declarations.nGroupe, 9)).Trim(Chr(160))
        LabelGroupe.Text = declarations.trans("GroupeCla:") & " " & declarations.listeClasses(declarations.nGroupe)

        ' The checked radio's handler stores 1, 2 or 0 in optRegleChar (no radio is checked before,
        ' so the rule read from the file is kept). Any value other than 1 or 2 comes out as 0.
        Select Case declarations.optRegleChar
            Case 1
                RadioButtonMini4.Checked = True
            Case 2
                RadioButtonBlokart.Checked = True
            Case Else
                RadioButtonAutres.Checked = True
        End Select

        indivOuEquipe()
    End Sub

    ''' <summary>
    ''' Enables and blackens the radios of played rounds and greys out the rest. With 3 rounds,
    ''' radios 1 to 3 are enabled and 4 to 20 are disabled; with 0 rounds, all are disabled.
    ''' nombreManches must not exceed 20, the last slot of RadioButtonManche.
    ''' </summary>
    Public Sub GestionRadioManches() ' 2321nov
        Dim manche As Integer
        For manche = 1 To declarations.nombreManches
            RadioButtonManche(manche).ForeColor = Color.Black
            RadioButtonManche(manche).Enabled = True
        Next manche
        For manche = declarations.nombreManches + 1 To 20
            RadioButtonManche(manche).ForeColor = Color.Gray
            RadioButtonManche(manche).Enabled = False
        Next manche
    End Sub

    ''' <summary>
    ''' Shows one round: each pilot's points and laps for that round plus class, category and club.
    ''' Rows are sorted by points, lowest first, and a place is then written for each row. Rows must
    ''' number nombreAClasser, as the place loop assumes.
    ''' </summary>
    Public Sub AfficheManche(manche As Integer)
        ' Affiche le classement général d'une manche'
        '=========================================
        Dim Cella As Integer

        Dim chainejou As String
        chainejou = declarations.trans("Manche") & " " & CStr(manche)

        ' Mise à jour du Texte indiquant le nombre de pilotes classés
        LabelNbChars.Text = declarations.nombreAClasser & " " & declarations.trans("pilotes")

        ' Réinitialise les colonnes
        DataGridViewResultats.Rows.Clear()

        ' Création et formatage les colonnes
        With DataGridViewResultats
            .ColumnCount = 9
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).Name = declarations.trans("Place")
            .Columns(0).Width = 50
            .Columns(1).Name = declarations.trans("Num")
            .Columns(1).DefaultCellStyle.Font = New Font(DataGridViewResultats.DefaultCellStyle.Font, FontStyle.Bold)
            .Columns(1).Width = 50
            .Columns(2).Name = declarations.trans("Prenom")
            .Columns(2).Width = 80
            .Columns(3).Name = declarations.trans("Nom")
            .Columns(3).Width = 120
            .Columns(4).Name = declarations.trans("Points") & " " & declarations.trans("manche") & " " & CStr(manche)
            .Columns(4).Width = 80
            .Columns(5).Name = declarations.trans("Tours")
            .Columns(5).Width = 70
            .Columns(6).Name = declarations.trans("Classe")
            .Columns(6).Width = 120
            .Columns(7).Name = declarations.trans("Categorie")
            .Columns(7).Width = 120
            .Columns(8).Name = declarations.trans("Club")
            .Columns(8).Width = 160
            .AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
        End With

        ' Setting ColumnCount to 9 keeps the first nine columns of an earlier overall view, and
        ' affichegene may have hidden some of them. With 2 rounds played, columns 6 to 8 would
        ' otherwise stay hidden.
        For Cella = 0 To 8
            DataGridViewResultats.Columns(Cella).Visible = True ' 2321nov
            System.Windows.Forms.Application.DoEvents()
        Next Cella

        'Remplissage avec les pilotes
        For indPil = 0 To declarations.nombreAClasser - 1
            ' Laps come from declarations.compteTours, indexed by the pilot's inscrits(0) value
            ' and the zero-based round.
            Dim row0 As Object() = New Object() {classementgeneral.compilmanches(indPil, 22), declarations.inscrits(5, classementgeneral.compilmanches(indPil, 0)), declarations.inscrits(2, classementgeneral.compilmanches(indPil, 0)), declarations.inscrits(1, classementgeneral.compilmanches(indPil, 0)), classementgeneral.compilmanches(indPil, manche), declarations.compteTours(CInt(declarations.inscrits(0, classementgeneral.compilmanches(indPil, 0))), manche - 1), declarations.inscrits(3, classementgeneral.compilmanches(indPil, 0)), declarations.inscrits(4, classementgeneral.compilmanches(indPil, 0)), declarations.inscrits(6, classementgeneral.compilmanches(indPil, 0))}
            DataGridViewResultats.Rows.Add(row0)
        Next indPil

        ' Pilotes non inscrits : rouge
        '==============================
        For indPil = 0 To declarations.nombreAClasser - 1
            If CStr(DataGridViewResultats.Item(3, indPil).Value) Like declarations.trans("NONINSCRIT") Then
                DataGridViewResultats.Item(3, indPil).Style.ForeColor = Color.Red
                DataGridViewResultats.Item(2, indPil).Style.ForeColor = Color.Red
                DataGridViewResultats.Item(1, indPil).Style.ForeColor = Color.Red
            End If
        Next indPil

        ' The rest of this method relies on the sorted order, with lower points ranking higher.
        DataGridViewResultats.Sort(DataGridViewResultats.Columns(4), System.ComponentModel.ListSortDirection.Ascending)
        ' Place les points par manche (déjà triés par ordre décroissant de points réalisés)

        If DataGridViewResultats.RowCount > 0 Then
            ' A pilot with zero laps gets "NP" instead of a place.
            If CInt(DataGridViewResultats(5, 0).Value) = 0 Then
                DataGridViewResultats(0, 0).Value = declarations.trans("NP")
            Else
                DataGridViewResultats(0, 0).Value = 1
            End If
            ' A tie with the row above copies that row's place; otherwise the place is the points
            ' value itself. Points 1, 2, 2, 4 give places 1, 2, 2, 4.
            For compteur = 1 To declarations.nombreAClasser - 1
                If CInt(DataGridViewResultats(5, compteur).Value) > 0 Then
                    If CInt(DataGridViewResultats(4, compteur).Value) = CInt(DataGridViewResultats(4, compteur - 1).Value) Then
                        DataGridViewResultats(0, compteur).Value = DataGridViewResultats(0, compteur - 1).Value  ' ex aequo
                    Else
                        DataGridViewResultats(0, compteur).Value = DataGridViewResultats(4, compteur).Value  ' rang réel
                    End If
                Else
                    DataGridViewResultats(0, compteur).Value = declarations.trans("NP")
                End If
            Next compteur
        End If

        DataGridViewResultats.Show()
    End Sub

    ''' <summary>
    ''' Checking it re-enables the team option, which a round radio disabled, and refreshes.
    ''' Unchecking it checks RadioButtonIndiv, whose own handler then refreshes.
    ''' </summary>
    Private Sub RadioButtonGeneral_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonGeneral.CheckedChanged
        If RadioButtonGeneral.Checked = True Then
            RadioButtonEquipe.Enabled = True
            RadioButtonEquipe.ForeColor = Color.Black
            indivOuEquipe()
        Else
            RadioButtonIndiv.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Finds the round radio that is now checked, disables the team option because a single round
    ''' is shown per pilot, and builds that round's view.
    ''' </summary>
    Private Sub RadioButtonManche_CheckedChanged(sender As Object, e As System.EventArgs)
        Dim compteur As Integer
        For compteur = 1 To 20
            If RadioButtonManche(compteur).Checked Then
                RadioButtonEquipe.Enabled = False
                RadioButtonEquipe.ForeColor = Color.Gray
                AfficheManche(compteur)
            End If
        Next compteur
    End Sub

    Private Sub VersExcelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        ProgressBar1.Visible = True
        outils.curseurstop()
        enregistrer.Protbelvinia()
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem1.Click
        resultatsXLS.ODSResultats()
    End Sub

    Private Sub CopierLaListeDansLePressePapierToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopierLaListeDansLePressePapierToolStripMenuItem.Click
        copierresultats()
    End Sub

    ''' <summary>
    ''' Builds tab-separated text from the grid, with a header line of column names and one line per
    ''' row joined by line feeds. It then puts the text on the clipboard. Hidden columns are copied
    ''' too, so the overall view always yields all 27 columns. Any exception is shown and logged
    ''' through enregistrererreurs.listedeserreurs.
    ''' </summary>
    Public Sub copierresultats()
        ' Place dans le presse-papiers le classement affiché
        Try
            Dim intRow As Integer
            Dim intColumn As Integer

            ' Crée une variable du type DataObject pour contenir les données du presse-papiers.
            Dim dataObject As DataObject

            Dim strBuffer As String

            Dim Ct As Integer

            Clipboard.Clear()
            strBuffer = Nothing
            ' Chr(9) is the tab character used between fields.
            Ct = 9
            dataObject = New DataObject

            ' Assigne le contenu du presse-papiers à la variable dataObject
            dataObject = Clipboard.GetDataObject()

            For intColumn = 0 To DataGridViewResultats.ColumnCount - 2
                strBuffer = strBuffer & DataGridViewResultats.Columns(intColumn).Name & Chr(Ct)
            Next intColumn
            strBuffer = strBuffer & DataGridViewResultats.Columns(DataGridViewResultats.ColumnCount - 1).Name & vbLf

            Dim internevColCount As Integer
            For intRow = 0 To DataGridViewResultats.RowCount - 1
                ' 31 slots is more than the 27 columns of the widest layout; an empty cell
                ' converts to Nothing, which concatenates as empty text.
                Dim objSplit(30) As String
                Application.DoEvents()
                For internevColCount = 0 To DataGridViewResultats.ColumnCount - 1
                    objSplit(internevColCount) = DataGridViewResultats(internevColCount, intRow).Value
                Next internevColCount
                For intColumn = 0 To DataGridViewResultats.ColumnCount - 2
                    strBuffer = strBuffer & objSplit(intColumn) & Chr(Ct)
                    Application.DoEvents()
                Next intColumn
                strBuffer = strBuffer & objSplit(DataGridViewResultats.ColumnCount - 1) & vbLf
            Next intRow
            ' Removes the line feed left after the last row.
            strBuffer = strBuffer.Trim(vbLf)


            ' Remplace le contenu du presse-papiers par la variable strBuffer
            Clipboard.SetDataObject(strBuffer)
            ' Informe l'utilisateur que les données ont été copiées
            MsgBox(declarations.trans("LesResAffCopPressPap"))
        Catch ex As Exception
            MsgBox(declarations.trans("PbCopiePressPap") & " " & ex.Message, MsgBoxStyle.Critical)
            enregistrererreurs.listedeserreurs(ex.Message, " " & declarations.trans("CopieResultPressPap"))
        End Try
    End Sub

    Private Sub PageWebToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PageWebToolStripMenuItem.Click
        ' Créer une page Web
        resultatsHTML.HTMLResultats()
    End Sub

    Private Sub CréerFichierExcelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CréerFichierExcelToolStripMenuItem.Click
        resultatsXLS.XLSResultats()
    End Sub

    Private Sub VersFichierTXTséparateurTabulationToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles VersFichierTXTséparateurTabulationToolStripMenuItem.Click
        resultatsTXT.ResultatsTXT()
    End Sub
    Private Sub TSMretour_Click(sender As System.Object, e As System.EventArgs) Handles TSMretour.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' marqProclam must be reset before printing, because Proclamer_Click sets it and the print
    ''' modules share it through declarations.
    ''' </summary>
    Private Sub TSBimprimer_Click(sender As System.Object, e As System.EventArgs) Handles TSBimprimer.Click
        ' Imprimer
        declarations.marqProclam = False
        If RadioButtonIndiv.Checked Then
            If RadioButtonGeneral.Checked Then
                ' Classement individuel général
                impressionsresultatsindiv.impression()
            Else
                ' Classement individuel d'une seule manche
                impressionunemanche.impression()
                System.Windows.Forms.Application.DoEvents()
            End If
        Else
            ' Classement par équipes
            impressionsresultatsequip.impression()
        End If
    End Sub

    Private Sub CréerUnNouveauFichierWindPointageToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CréerUnNouveauFichierWindPointageToolStripMenuItem.Click
        Dim REPOK As DialogResult
        ' Cancel leaves without creating a file; OK goes on to resultatsWPF.CreerWPF.
        REPOK = MessageBox.Show(declarations.trans("CetteComGenereFic"), "WindPointage", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk)
        If REPOK = DialogResult.Cancel Then Exit Sub
        ' 2394 réouverture Février 2018
        resultatsWPF.CreerWPF()
    End Sub

    ''' <summary>
    ''' The three rule handlers share one body. Each one reads every rule radio instead of the
    ''' sender, so whichever radio fires gets the same result: Mini4 gives 1, Blokart gives 2 and
    ''' anything else gives 0.
    ''' </summary>
    Private Sub RadioButtonMini4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonMini4.CheckedChanged
        If RadioButtonMini4.Checked Then
            declarations.optRegleChar = 1
        Else
            If RadioButtonBlokart.Checked Then
                declarations.optRegleChar = 2
            Else
                declarations.optRegleChar = 0
            End If
        End If
        indivOuEquipe()
    End Sub

    Private Sub RadioButtonBlokart_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonBlokart.CheckedChanged
        If RadioButtonMini4.Checked Then
            declarations.optRegleChar = 1
        Else
            If RadioButtonBlokart.Checked Then
                declarations.optRegleChar = 2
            Else
                declarations.optRegleChar = 0
            End If
        End If
        indivOuEquipe()
    End Sub

    Private Sub RadioButtonAutres_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonAutres.CheckedChanged
        If RadioButtonMini4.Checked Then
            declarations.optRegleChar = 1
        Else
            If RadioButtonBlokart.Checked Then
                declarations.optRegleChar = 2
            Else
                declarations.optRegleChar = 0
            End If
        End If
        indivOuEquipe()
    End Sub

    Private Sub RadioButtonIndiv_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonIndiv.CheckedChanged
        indivOuEquipe()
    End Sub

    ''' <summary>
    ''' Sets marqProclam before printing and always prints the overall individual ranking, whatever
    ''' view is on screen.
    ''' </summary>
    Private Sub Proclamer_Click(sender As System.Object, e As System.EventArgs) Handles Proclamer.Click
        ' Proclamation des résultats
        declarations.marqProclam = True
        impressionsresultatsindiv.impression()
    End Sub
End Class
