' Shows, for one race of the current class group, a grid of sail numbers with one column per lap
' count, then lets the user page between races, highlight sails and copy or export the grid.
' afficheTourParTour is the core: it reads the race's scoring order from pointageManche, gets each
' entry's rank and lap count through classementPermanent, fills columns in scoring order and
' shades them. Right and left clicks, the clipboard copy and the spreadsheet export all work on
' the grid it built, using the ToursMax and LignesMax it leaves in the form fields. Option Compare
' Text makes the = and Like tests below case-insensitive.
Option Compare Text

Imports GemBox.Spreadsheet

Public Class tourpartour

    'GEMBOX
    'Nombre compétiteurs
    Dim nbcompte As Integer

    ''' <summary>
    ''' Number of right-click highlights since the last left click; it picks each highlight's
    ''' colour, so each new sail gets the next colour.
    ''' </summary>
    Dim NombreVoilesSurlignées As Integer
    '0 - creation de la listeTourParTour
    'aller chercher les points qui correspondent
    'et les copier dans la liste 
    'groupeclasse et nManche
    'creer une listtourpartour
    Dim nMancheTpT As Integer

    ''' <summary>
    ''' One row per scoring entry: column 0 the sail number (inscrits row 5), column 1 the rank,
    ''' column 2 the lap count, all stored as strings.
    ''' </summary>
    Dim listeTourParTour(,) As String
    Dim ToursMax As Integer
    Dim LignesMax As Integer

    ''' <summary>
    ''' Sets the translated captions, lists the group's ten class slots, then shows the first race
    ''' (index 0, displayed as 1).
    ''' </summary>
    Private Sub tourpartour_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label4.Text = trans("Manches")
        ExportToolStripMenuItem.Text = trans("Export")
        CopierLeTableauPourCollerDansUneApplicationWindowsToolStripMenuItem.Text = trans("CopierTabCollerWin")
        ExporterVerxExcelToolStripMenuItem.Text = trans("CreerFicXls")
        ExporterVersOpenOfficeCalcToolStripMenuItem.Text = trans("CreerFicOOCalc")
        TSMretour.Text = trans("Continuer")
        TSMretour.ToolTipText = trans("RetourMenuPrin")
        Me.Text = trans("TourParTour") & " - WindPointage"

        Label1.Text = trans("Classe(s):") & " " _
        & groupeClasses(nGroupe, 0) & "  " _
        & groupeClasses(nGroupe, 1) & "  " _
        & groupeClasses(nGroupe, 2) & "  " _
        & groupeClasses(nGroupe, 3) & "  " _
        & groupeClasses(nGroupe, 4) & "  " _
        & groupeClasses(nGroupe, 5) & "  " _
        & groupeClasses(nGroupe, 6) & "  " _
        & groupeClasses(nGroupe, 7) & "  " _
        & groupeClasses(nGroupe, 8) & "  " _
        & groupeClasses(nGroupe, 9)

        nMancheTpT = 0
        Label2.Text = trans("Manche:") & " " & nMancheTpT + 1
        compterlesmanches()
        afficheTourParTour()

    End Sub

    ''' <summary>
    ''' Button3 steps back a race and Button5 forward; race 20 is the last index that compteTours'
    ''' second dimension (0 to 19) can hold, so the forward arrow is hidden there.
    ''' </summary>
    Private Sub gestionfleches()

        Select Case nMancheTpT + 1
            Case 1
                'Si Manche 1 alors cacher la flèche de gauche
                Button3.Visible = False

                'Si nombre de manches à afficher >1 et Manche 1 alors afficher la flèche de droite
                If nombreManches = 1 Then
                    Button5.Visible = False
                Else
                    Button5.Visible = True
                End If
            Case 2 To 19
                'Si le nombre de manches à afficher est supérieur à 1 et que l'on est à la manche 2 alors afficher la flèche de gauche et de droite
                Button3.Visible = True

                'Si nombre de manches à afficher = Manche alors cacher la flèche de droite sinon afficher la flèche de droite 
                If nMancheTpT + 1 < nombreManches Then
                    Button5.Visible = True
                Else
                    Button5.Visible = False
                End If
            Case 20
                Button3.Visible = True
                Button5.Visible = False
        End Select
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        nMancheTpT = nMancheTpT - 1
        Label2.Text = trans("Manche:") & " " & nMancheTpT + 1
        afficheTourParTour()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        nMancheTpT = nMancheTpT + 1
        Label2.Text = trans("Manche:") & " " & nMancheTpT + 1
        afficheTourParTour()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for race nMancheTpT: counts the scored entries, collects sail, rank and
    ''' lap count, lays sails into lap columns, then shades each column by how far the leaders had
    ''' already lapped it.
    ''' </summary>
    Private Sub afficheTourParTour()

        Cursor.Current = Cursors.WaitCursor
        ' Fresh buffers for each display: 251 competitors by 20 races, which classementPermanent
        ' and the loop below then use.
        ReDim classeManche(250)
        ReDim compteTours(250, 19)

        DataGridView1.Rows.Clear()

        Dim lignesManquantes() As String


        'def de nomnbre de compétiteurs
        nbcompte = 0
        ' Counts scored entries until the first empty slot, at most 4000.
        Do

            'S'il n'y a plus de points affluer 
            If pointageManche(nbcompte, nMancheTpT, nGroupe) = Nothing Then
                Exit Do
            End If

            nbcompte = nbcompte + 1
        Loop Until nbcompte > 3999

        ' The upper bound is nbcompte itself, so the array has one row more than the entries
        ' counted.
        ReDim listeTourParTour(nbcompte, 2)

        ' Keeps the shared race index nManche equal to the race shown while classementPermanent
        ' runs.
        nManche = nMancheTpT
        For nA = 0 To nbcompte

            listeTourParTour(nA, 0) = inscrits(5, pointageManche(nA, nMancheTpT, nGroupe))
            pointage.classementPermanent(pointageManche(nA, nMancheTpT, nGroupe))

            ' Finds the entry's position in classeManche; that position plus one is its rank, and
            ' its lap count comes from compteTours for this race.
            For nC = 0 To classeManche.GetUpperBound(0)
                If classeManche(nC) = pointageManche(nA, nMancheTpT, nGroupe) Then
                    listeTourParTour(nA, 1) = nC + 1
                    listeTourParTour(nA, 2) = compteTours(classeManche(nC), nMancheTpT)
                End If


            Next
        Next

        'VALEUR MAX DE COLONNES
        ToursMax = 0

        For nA = 0 To nbcompte
            ' Lap counts are stored as strings, so CInt turns them back into numbers to find the
            ' widest column.
            ToursMax = Math.Max(ToursMax, CInt(listeTourParTour(nA, 2)))
        Next

        'NOMBRE DE LIGNES
        LignesMax = CompteInscritsUneClasse(nGroupe)


        ' Row and column 0 stay unused; sails go in rows 1 to LignesMax of the column for their
        ' lap count.
        Dim tableauTPT(LignesMax, ToursMax) As String

        Dim compteurLigne(ToursMax) As Integer

        ' Each lap column has its own next-free-row counter starting at 1, so sails stack in
        ' scoring order: with lap counts 1, 1, 2, the two 1-lap sails fill rows 1 and 2 of column
        ' 1 and the 2-lap sail row 1 of column 2.
        For nA = 1 To ToursMax
            compteurLigne(nA) = 1
        Next


        'CREATION TABLEAU TPT
        For nA = 0 To nbcompte - 1

            tableauTPT(compteurLigne(listeTourParTour(nA, 2)), listeTourParTour(nA, 2)) = listeTourParTour(nA, 0)

            compteurLigne(listeTourParTour(nA, 2)) = compteurLigne(listeTourParTour(nA, 2)) + 1

        Next

        'DECLARER LES COLONNES ET LES CELLULES
        With DataGridView1

            'définition du nombre de colonnes
            .ColumnCount = ToursMax + 1

            ' Column 0 holds the place numbers 1 to LignesMax added below; columns 1 to ToursMax
            ' are the lap counts.
            .Columns(0).Name = trans("Place")
            .Columns(0).Width = 40
            'set d'en-tête des colonnes
            For nA = 1 To ToursMax

                .Columns(nA).Name = trans("Tour") & " " & nA

            Next
            .DefaultCellStyle.Font = New Font(DataGridView1.DefaultCellStyle.Font, FontStyle.Bold)

            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        End With

        ' A one-element row array fills only the Place cell; lap cells are set in the next loop.
        For nA = 1 To LignesMax
            ReDim lignesManquantes(0)
            lignesManquantes(0) = nA
            DataGridView1.Rows.Add(lignesManquantes)
        Next nA

        'ajout des données
        For nA = 1 To LignesMax
            For nB = 1 To ToursMax
                DataGridView1.Item(nB, nA - 1).Value = tableauTPT(nA, nB)
                DataGridView1.Item(nB, nA - 1).Style.BackColor = Color.White
            Next nB
            DataGridView1.Item(0, nA - 1).Style.BackColor = Color.White
            DataGridView1.Item(0, nA - 1).Style.ForeColor = Color.DarkBlue
        Next nA

        DataGridView1.AutoResizeColumns()


        '################################################################

        'COULEURS ####################

        Dim listeCouleursTPT(10) As Color
        listeCouleursTPT(1) = Color.Bisque
        listeCouleursTPT(2) = Color.Tan
        listeCouleursTPT(3) = Color.Silver
        listeCouleursTPT(4) = Color.PaleGoldenrod
        listeCouleursTPT(5) = Color.Moccasin
        listeCouleursTPT(6) = Color.LightSalmon
        listeCouleursTPT(7) = Color.SandyBrown
        listeCouleursTPT(8) = Color.Pink
        listeCouleursTPT(9) = Color.LightSteelBlue
        listeCouleursTPT(10) = Color.White

        ' Colours are given out in a cycle of ten, so lap 11 reuses the colour of lap 1.
        Dim listecouleurs(ToursMax) As Color
        Dim Compt_Couleurs As Integer
        'affectation d'une couleur de la palette à chaque manche
        For nCoul = 1 To ToursMax
            If Compt_Couleurs = 10 Then
                Compt_Couleurs = 0
            End If
            Compt_Couleurs = Compt_Couleurs + 1
            listecouleurs(nCoul) = listeCouleursTPT(Compt_Couleurs)
        Next

        'Coloration suivant le nombre de tour ####################
        Dim Compt_voiles As Integer

        'Si plusieurs voiles 
        '1)comptage des voiles
        For nCoul = 1 To ToursMax - 1

            For nB = 1 To ToursMax - 1
                Compt_voiles = 0
                For nA = 0 To nbcompte
                    'chercher le nombre d'occurences du nombre de manche
                    If listeTourParTour(nA, 2) = nB Then
                        Compt_voiles = Compt_voiles + 1
                    End If
                    ' Leaves the count unchanged and stops the scan at the first sail that is
                    ' nCoul laps ahead; if none exists, the count covers every nB-lap sail.
                    If listeTourParTour(nA, 2) = nB + nCoul Then
                        Compt_voiles = Compt_voiles
                        Exit For
                    End If
                Next

                If Compt_voiles > 0 Then
                    For nC = Compt_voiles To LignesMax - 1
                        DataGridView1.Item(nB, nC).Style.BackColor = listecouleurs(nCoul)
                    Next
                End If

            Next nB

        Next nCoul

        ' Arrow visibility depends on the race just shown, so it is reset after each rebuild.
        gestionfleches()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Puts the grid on the clipboard as tab-separated text: a title line with the race and class
    ''' labels, a header row, then one line per grid row, each cell followed by a tab.
    ''' </summary>
    Private Sub copierliste()

        Clipboard.Clear()

        Dim EcritureCell As String = Nothing
        Dim Tab As Integer = 9

        Dim i, j As Integer
        Dim numLignes, numCols As Integer

        Dim Os As New System.Windows.Forms.DataObject

        Os = Clipboard.GetDataObject()

        Dim CelSelectionnee As String

        numCols = DataGridView1.ColumnCount
        numLignes = DataGridView1.RowCount


        EcritureCell = EcritureCell & Label2.Text & Chr(Tab) & Chr(Tab) & Label1.Text & vbLf

        EcritureCell = EcritureCell & trans("Place") & Chr(Tab)

        For i = 1 To numCols - 1

            EcritureCell = EcritureCell & trans("Tour") & " " & i & Chr(Tab)

        Next
        EcritureCell = EcritureCell & vbLf

        For j = 0 To numLignes - 1
            For i = 0 To numCols - 1
                Application.DoEvents()
                CelSelectionnee = DataGridView1.Item(i, j).Value
                EcritureCell = EcritureCell & CelSelectionnee & Chr(Tab)
                Application.DoEvents()

            Next
            EcritureCell = EcritureCell & vbLf

        Next

        ' Removes the line feed after the last row so pasting adds no empty row.
        EcritureCell = EcritureCell.Trim(vbLf)

        Clipboard.SetDataObject(EcritureCell)
        MsgBox(trans("LeClasstParTourCopPP"))

    End Sub


    ''' <summary>
    ''' Right click highlights every cell holding the clicked value; left click clears all
    ''' highlights by rebuilding the grid.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick


        If e.Button = MouseButtons.Right Then

            ' Right clicks on the header row or the row headers are ignored.
            If e.RowIndex = -1 OrElse e.ColumnIndex = -1 Then
                Exit Sub
            End If

            Dim valeurATrouver As String
            ' The clicked value is used as the Like pattern, so characters such as *, ?, # or [ in
            ' it act as wildcards.
            valeurATrouver = DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value

            For i = 0 To LignesMax - 1
                For j = 1 To ToursMax

                    Dim Cel$
                    Cel$ = DataGridView1.Item(j, i).Value
                    If Not Cel$ Is Nothing Then
                        If Cel$ Like valeurATrouver Then 'Utilisez Like OU =
                            ' Background comes from the highlight counter, so each sail picked in
                            ' turn gets its own colour while the text turns red.
                            DataGridView1.Item(j, i).Style.BackColor = NuméroContreCouleur(NombreVoilesSurlignées) 'ou votre couleur
                            DataGridView1.Item(j, i).Style.ForeColor = Color.Red
                        End If
                    End If

                Next
            Next
            NombreVoilesSurlignées = NombreVoilesSurlignées + 1
        End If


        ' Resetting the counter makes the next highlight start again at the first colour.
        If e.Button = MouseButtons.Left Then
            NombreVoilesSurlignées = 0
            afficheTourParTour()
        End If


    End Sub
    ''' <summary>
    ''' Maps the highlight counter onto nine colours: nb Mod 9 makes counter 9 reuse colour 0, and
    ''' 10 reuse colour 1.
    ''' </summary>
    Private Function NuméroContreCouleur(ByVal nb As Integer) As Color
        'changement couleurs suivant compteur de voiles 
        Dim coulv As Integer = nb Mod 9

        Dim couleurx(9) As Color
        couleurx(0) = Color.Aqua
        couleurx(1) = Color.GreenYellow
        couleurx(2) = Color.LightSkyBlue
        couleurx(3) = Color.Tan
        couleurx(4) = Color.PaleGreen
        couleurx(5) = Color.Yellow
        couleurx(6) = Color.Pink
        couleurx(7) = Color.Wheat
        couleurx(8) = Color.LemonChiffon

        NuméroContreCouleur = couleurx(coulv)

    End Function

    Private Sub CopierLeTableauPourCollerDansUneApplicationWindowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopierLeTableauPourCollerDansUneApplicationWindowsToolStripMenuItem.Click
        'appel procedure de copie vers le presse-papiers
        copierliste()
    End Sub

    ''' <summary>
    ''' Both export items open a save dialog in MyDocuments\WP-data with the event file name plus
    ''' the translated suffix; Cancel stops before anything is written.
    ''' </summary>
    Private Sub ExporterVerxExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterVerxExcelToolStripMenuItem.Click

        Dim fichier = NomFichierSeul & "_" & trans("TPT")

        Inscriptions.SaveFileDialog4.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        Inscriptions.SaveFileDialog4.FileName = fichier
        Dim dd = Inscriptions.SaveFileDialog4.ShowDialog()

        If dd = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        'Appel procédure export XLS version GemBox
        ExportTPTXLS(Inscriptions.SaveFileDialog4.FileName)

    End Sub

    ''' <summary>
    ''' Same as the Excel item but with SaveFileDialog5; the format is still chosen in ExportTPTXLS
    ''' from the extension.
    ''' </summary>
    Private Sub ExporterVersOpenOfficeCalcToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterVersOpenOfficeCalcToolStripMenuItem.Click

        Dim fichier = NomFichierSeul & "_" & trans("TPT")

        Inscriptions.SaveFileDialog5.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        Inscriptions.SaveFileDialog5.FileName = fichier
        Dim dd = Inscriptions.SaveFileDialog5.ShowDialog()

        If dd = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        'Appel procédure export XLS version GemBox
        ExportTPTXLS(Inscriptions.SaveFileDialog5.FileName)

    End Sub

    ''' <summary>
    ''' Builds a one-sheet workbook with GemBox and saves it as ODS when the name ends in .ods, in
    ''' any case, and as XLS otherwise; any failure is shown and logged instead of being thrown.
    ''' </summary>
    Private Sub ExportTPTXLS(ByVal nomXLS As String)

        Try
            'version GEMBOX
            Dim wb As New ExcelFile
            Dim ws As ExcelWorksheetCollection = wb.Worksheets

            XLSTourParTour(ws.Add(trans("TourParTour") & " WP"))
            ' The sheet is made active by looking it up with the same translated name it was
            ' created with.
            ws.ActiveWorksheet = ws(trans("TourParTour") & " WP")

            If nomXLS.EndsWith(".ods", StringComparison.OrdinalIgnoreCase) Then wb.SaveOds(nomXLS) Else wb.SaveXls(nomXLS)
            MsgBox(trans("ExportTerm") & vbLf & trans("Fichier:") & " " & nomXLS, vbInformation)
            wb = Nothing
            ' After the confirmation message, asks the results module to open the new file.
            resultatsXLS.TryToDisplayGeneratedFile(nomXLS)

        Catch ex As Exception
            MsgBox(trans("PbExport") & " " & ex.Message, vbCritical)

            listedeserreurs(ex.Message, trans("ExportParTourXls"))
        End Try

    End Sub
    ''' <summary>
    ''' Copies the grid to the sheet: event details in rows 1 to 4 (zero-based 0 to 3) of column A,
    ''' race and class labels in L2 and L3, column titles in zero-based row 5 and grid rows from row
    ''' 6, keeping each cell's colours.
    ''' </summary>
    Private Sub XLSTourParTour(feuille As ExcelWorksheet)


        Dim nCol, nLig, nColonnes, nLignes As Integer

        'FEUILLE DE COMPTE RENDU CLASSEMENT


        With feuille
            .Cells("A" & 1).Value = laCompet.club
            .Cells("A" & 2).Value = laCompet.ville & "   " & an & "/" & mois & "/" & jour
            .Cells("A" & 3).Value = laCompet.nom
            .Cells("A" & 4).Value = laCompet.titre

            .Cells("L2").Value = Label2.Text

            .Cells("L3").Value = Label1.Text.Trim(" ")

        End With

        'Nombre total de colonnes
        nColonnes = DataGridView1.ColumnCount

        'Nombre total de lignes
        nLignes = CompteInscritsUneClasse(nGroupe)


        For nCol = 0 To nColonnes - 1
            feuille.Cells(5, nCol).Value = DataGridView1.Columns(nCol).Name

            'Decoder la table de resultats et les infos de police de caracteres
            For nLig = 0 To nLignes - 1
                feuille.Cells(nLig + 6, nCol).Value = DataGridView1.Item(nCol, nLig).Value
                ' GemBox font weight 700 is bold; 400 further down sets normal weight.
                feuille.Cells(nLig + 6, nCol).Style.Font.Weight = 700
                feuille.Cells(nLig + 6, nCol).Style.Font.Color = DataGridView1.Item(nCol, nLig).Style.ForeColor
                'bordures
                feuille.Cells(nLig + 6, nCol).Style.Borders.SetBorders(MultipleBorders.Outside, Color.Black, LineStyle.Thin)
                'fond
                feuille.Cells(nLig + 6, nCol).Style.FillPattern.SetPattern(FillPatternStyle.Solid, DataGridView1.Item(nCol, nLig).Style.BackColor, Color.AliceBlue)


            Next nLig
        Next nCol

        For nLig = 0 To 3


            With feuille.Rows(nLig)
                .Style.VerticalAlignment = VerticalAlignmentStyle.Center
                ' GemBox sizes fonts and row heights in twentieths of a point, so 20 * 10 is a
                ' 10-point font and 450 a 22.5-point row.
                .Height = 450
                .Style.Font.Name = "arial"
                .Style.Font.Size = 20 * 10
                .Style.Font.Weight = 700
                .Style.HorizontalAlignment = HorizontalAlignmentStyle.Left

            End With
        Next nLig

        With feuille
            .Cells("L2").Style.HorizontalAlignment = 3
            .Cells("L3").Style.HorizontalAlignment = 3
            .Cells("L2").Style.Font.Color = Color.Black
            .Cells("L3").Style.Font.Color = Color.Black

        End With


        'mise en page des lignes
        For nLig = 4 To nLignes + 5

            With feuille.Rows(nLig)
                .Style.VerticalAlignment = VerticalAlignmentStyle.Center
                .Style.HorizontalAlignment = HorizontalAlignmentStyle.Center
                .Height = 450
                .Style.Font.Name = "arial"
                .Style.Font.Size = 20 * 10

            End With
        Next nLig

        'place en police normale
        For nLig = 5 To nLignes + 5
            feuille.Cells(nLig, 0).Style.Font.Weight = 400
        Next nLig

        'largeur des colonnes
        For nCol = 0 To nColonnes - 1
            ' GemBox column width is in 1/256 of a character, so 2560 is about ten characters.
            feuille.Columns(nCol).Width = 2560
        Next

        With feuille
            ' L1 gets the export date and time, then a fixed program credit line.
            .Cells("L1").Value = Now.ToString("dd/MM/yy") & " - " & Now.ToString("HH:mm") & " - " & "WINDPOINTAGE multilingue" & " " & "Paul MARTIN" & " - 2018 - " & "Rev. Luc GIRARD"
            .Cells("L1").Style.HorizontalAlignment = 3
            .Cells("L1").Style.Font.Size = 16 * 10
            .Cells("L1").Style.Font.Weight = 400
            .Cells("L1").Style.Font.Color = Color.Black

        End With

    End Sub

    Private Sub TSMretour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMretour.Click
        Me.Close()
    End Sub
End Class
