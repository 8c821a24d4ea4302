Option Compare Text


Partial Public Class feuillede100
    Inherits System.Windows.Forms.Form

    Private importParPressePapier As Boolean

#Region "Création du fichier Excel"

    ''' <summary>
    ''' Writes the titles, the 12 column headings and grid rows 0 to 24 of DataGridView1 into
    ''' feuille, then styles the sheet. The grid must have at least 12 columns and 25 rows.
    ''' </summary>
    Private Sub XLSFeuille100(ByVal feuille As GemBox.Spreadsheet.ExcelWorksheet)
        'Création du fichier Excel puis copier de feuille de 100
        Dim ligne As Integer
        Dim col As Integer
        Dim j As Integer

        With feuille
            .Cells("A" & 1).Value = laCompet.club
            ' Day, month and year always appear in that order; only the separator goes through
            ' trans.
            .Cells("A" & 2).Value = laCompet.ville & "   " & jour & trans("/") & mois & trans("/") & an
            .Cells("A" & 3).Value = laCompet.nom
            .Cells("A" & 4).Value = laCompet.titre
            .Cells("L2").Value = Me.Label1.Text.Trim(" "c)
            .Cells("L3").Value = Me.Label2.Text
            ' + binds tighter than &, so the zero-based page index is shown plus one: index 0
            ' prints "Page 1".
            .Cells("L4").Value = trans("Page") & " " & numPageFeuille100 + 1
        End With

        'En-têtes des colonnes
        For j = 0 To 11
            ' Cells(row, column) is zero-based, so row 4 is Excel row 5. It sits between the four
            ' title rows and the data starting at Excel row 6.
            feuille.Cells(4, j).Value = DataGridView1.Columns(j).Name
        Next
        'Affichage des 100 inscrits
        For ligne = 0 To 24
            With feuille
                'Écrire le n° de pointage
                .Cells("A" & ligne + 6).Value = DataGridView1.Item(0, ligne).Value
                'Si colonne "dossard affecté", il y a un n° de dossard et un nom
                If CStr(DataGridView1.Item(1, ligne).Value) <> vbNullString Then
                    'écrire le nom du licencié
                    .Cells("B" & ligne + 6).Value = DataGridView1.Item(1, ligne).Value
                    'écrire le dossard affecté
                End If
                If CStr(DataGridView1.Item(2, ligne).Value) <> vbNullString Then
                    .Cells("C" & ligne + 6).Value = CInt(DataGridView1.Item(2, ligne).Value)
                End If
                'écrire le n° club
                .Cells("D" & ligne + 6).Value = DataGridView1.Item(3, ligne).Value
                'Si colonne n° dossard club ou n° de ligue ou n° de licence
                '*************************************************************************
                'tables de pointage de type overflower
                '*************************************************************************
                If CStr(DataGridView1.Item(4, ligne).Value) <> vbNullString Then
                    .Cells("E" & ligne + 6).Value = DataGridView1.Item(4, ligne).Value
                End If
                'écrire le temps
                If CStr(DataGridView1.Item(5, ligne).Value) <> vbNullString Then
                    .Cells("F" & ligne + 6).Value = CInt(DataGridView1.Item(5, ligne).Value)
                End If
                'écrire les points
                .Cells("G" & ligne + 6).Value = DataGridView1.Item(6, ligne).Value
                'écrire le numéro de perche
                If CStr(DataGridView1.Item(7, ligne).Value) <> vbNullString Then
                    .Cells("H" & ligne + 6).Value = DataGridView1.Item(7, ligne).Value
                End If
                'écrire le mal inscrit
                If CStr(DataGridView1.Item(8, ligne).Value) <> vbNullString Then
                    .Cells("I" & ligne + 6).Value = CInt(DataGridView1.Item(8, ligne).Value)
                End If
                'écrire le repère n° dossard
                .Cells("J" & ligne + 6).Value = DataGridView1.Item(9, ligne).Value
                'écrire le repère saisie temps
                If CStr(DataGridView1.Item(10, ligne).Value) <> vbNullString Then
                    .Cells("K" & ligne + 6).Value = DataGridView1.Item(10, ligne).Value
                End If
                'écrire le repère saisie personnalisée points
                If CStr(DataGridView1.Item(11, ligne).Value) <> vbNullString Then
                    .Cells("L" & ligne + 6).Value = CInt(DataGridView1.Item(11, ligne).Value)
                End If
            End With
        Next
        ' Index of the last data row. Rows 5 to 29 (Excel rows 6 to 30) hold the 25 grid lines
        ' written above and get borders on all twelve columns.
        ligne = 29
        For col = 0 To 11
            For j = 5 To ligne
                feuille.Cells(j, col).Style.Borders.SetBorders(GemBox.Spreadsheet.MultipleBorders.Top Or _
                                                 GemBox.Spreadsheet.MultipleBorders.Bottom Or _
                                                 GemBox.Spreadsheet.MultipleBorders.Left Or _
                                                 GemBox.Spreadsheet.MultipleBorders.Right, _
                                                 Color.Black, GemBox.Spreadsheet.LineStyle.Thin)
            Next
        Next

        'Mise en forme de la ligne des en-têtes de colonnes
        feuille.Rows(4).Style.Font.Weight = 700
        'Mise en forme des 4 1ères lignes de l'en-tête (dont la date du jour)
        For j = 0 To 3
            With feuille
                .Rows(j).Style.VerticalAlignment = GemBox.Spreadsheet.VerticalAlignmentStyle.Center
                ' Row height is also in twentieths of a point, so 450 gives 22.5 pt.
                .Rows(j).Height = 450
                .Rows(j).Style.Font.Name = "arial"
                ' GemBox font sizes are in twentieths of a point: 200 is 10 pt, and the 160 used
                ' below is 8 pt. A weight of 700 is bold and 400 is normal.
                .Rows(j).Style.Font.Size = 200
                .Rows(j).Style.Font.Weight = 700
                .Rows(j).Style.HorizontalAlignment = GemBox.Spreadsheet.HorizontalAlignmentStyle.Left
            End With
        Next
        With feuille
            'Alignement texte à droite pour les lignes 2 à 4
            .Cells("L2").Style.HorizontalAlignment = GemBox.Spreadsheet.HorizontalAlignmentStyle.Right
            .Cells("L3").Style.HorizontalAlignment = GemBox.Spreadsheet.HorizontalAlignmentStyle.Right
            .Cells("L4").Style.HorizontalAlignment = GemBox.Spreadsheet.HorizontalAlignmentStyle.Right
            'Couleur du texte en noir pour les lignes 2 à 4
            .Cells("L2").Style.Font.Color = Color.Black
            .Cells("L3").Style.Font.Color = Color.Black
            .Cells("L4").Style.Font.Color = Color.Black
        End With
        For j = 4 To ligne
            'Mise en forme des cellules pour l'affichage des données du tableau
            'Alignement vertical et horizontal de toutes les cellules
            With feuille
                .Rows(j).Style.VerticalAlignment = GemBox.Spreadsheet.VerticalAlignmentStyle.Center
                .Rows(j).Style.HorizontalAlignment = GemBox.Spreadsheet.HorizontalAlignmentStyle.Center
                'Hauteur des cellules
                .Rows(j).Height = 450
                'Nom et taille de la police
                .Rows(j).Style.Font.Name = "arial"
                .Rows(j).Style.Font.Size = 200
            End With
        Next
        'Taille de la police des intitulés de colonne
        feuille.Rows(4).Style.Font.Size = 160
        'Colonne intitulé de la case à cocher en rouge pour tout le tableau sauf l'en-tête
        For col = 1 To 11 Step 3
            feuille.Columns(col).Style.Font.Color = Color.Red
            feuille.Columns(col).Style.Font.Weight = 700
        Next
        'Colonne candidat en vert pour tout le tableau sauf l'en-tête
        For col = 2 To 11 Step 3
            feuille.Columns(col).Style.Font.Color = Color.Green
        Next
        'Largeur des colonnes
        For col = 0 To 11
            ' Width is in 1/256 of a character, so 2560 is about 10 characters per column.
            feuille.Columns(col).Width = 2560
        Next

        With feuille
            'Imprime la date et l'heure du pointage
            .Cells("L1").Value = Now.ToString("dd/MM/yy") & " - " & Now.ToString("HH:mm") & " - WINDPOINTAGE multilingue Jean DUPONT - 2018 - Rev. Paul DURAND"
            .Cells("L1").Style.HorizontalAlignment = GemBox.Spreadsheet.HorizontalAlignmentStyle.Right
            .Cells("L1").Style.Font.Size = 160
            .Cells("L1").Style.Font.Weight = 400
            .Cells("L1").Style.Font.Color = Color.Black
        End With
    End Sub

#End Region

#Region "Créer un fichier de la feuille de 100 au format Excel"

    Private Sub VersFichierOpenOfficeCalcToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersFichierOpenOfficeCalcToolStripMenuItem.Click
        Dim nomdefichier As String
        Dim resultatDialog As DialogResult
        'Proposition du nom de fichier à sauvegarder
        nomdefichier = NomFichierSeul & " - " & trans("Pointage") & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("manche") & " " & nManche + 1 & " " & trans("page") & " " & numPageFeuille100 + 1
        'Fixer les valeurs du dialogue sauvegarde
        resultats.SaveFileDialog3.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
        resultats.SaveFileDialog3.FileName = nomdefichier
        'Ouverture du dialogue de sauvegarde
        resultatDialog = resultats.SaveFileDialog3.ShowDialog()  ' Show the dialog.
        ' Cancel leaves without writing a file. Otherwise the chosen path is passed as is to
        ' ExportF100XLS.
        If resultatDialog = DialogResult.Cancel Then  ' Test result.
            Exit Sub
        End If
        'Appel de la procédure de sauvegarde
        ExportF100XLS(resultats.SaveFileDialog3.FileName)

    End Sub

#End Region


#Region "Import des inscrits 1 colonne par copier coller depuis une autre application Windows"
    Private Sub CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem.Click

        'Proposer le choix entre ajouter à la suite de la liste existante ou remplacer la liste
        Dialogimportationf100.ShowDialog()
        'Si clique sur bouton "OK", alors lancer l'ajout ou le remplacement
        If Dialogimportationf100.DialogResult = DialogResult.OK Then
            ' Dialogimportationf100 is the default form instance. ShowDialog hides it rather than
            ' disposing it, so the last choice is still selected the next time it opens.
            ' RadioButton1 checked means replace.
            If Dialogimportationf100.RadioButton1.Checked Then
                CollerUneColonneF100("remplace")
            Else
                CollerUneColonneF100("ajoute")
            End If
        End If
        'Si clique sur bouton "ANNULER", alors quitter
        If Dialogimportationf100.DialogResult = DialogResult.Cancel Then
            Exit Sub
        End If
    End Sub


    Public Sub CollerUneColonneF100(ByVal TypeImport As String)
        'Variables locales
        'Création et class de l'objet DataObject
        Dim dataObjetPP As DataObject
        Const separateurLigne As String = vbLf
        Const separateurColonne As String = vbTab
        Dim ResponseLigneMulti As Integer
        Dim LaListeInscrF100() As String
        Dim LaListeColonne() As String
        Dim LaListeLigne() As String
        Dim debutligne As Integer
        Try
            SeparateurLog()
            LogMessages(Now() & " " & trans("ImportListNumPPMan") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe))
            ' redimensionne la liste d'import
            ReDim LaListeInscrF100(3999)
            dataObjetPP = New DataObject
            dataObjetPP = Clipboard.GetDataObject()
            LaListeLigne = Split(dataObjetPP.GetText, separateurLigne)
            ' Text with no line feed splits into a single element; it is reported as empty only
            ' when that element holds nothing.
            If UBound(LaListeLigne) = 0 AndAlso LaListeLigne(0) = vbNullString Then
                'S'il n'y a aucune ligne de données dans la liste
                MsgBox(trans("LePressPapVide") & "," & vbCr & vbCr & " " & trans("pasElemImport"), MsgBoxStyle.Critical)
                LogEnRetrait(trans("LePressPapVide") & ", " & trans("pasElemImport"))
                Exit Sub
            End If
            'Isoler la 1ère colonne dans la liste
            For debutligne = 0 To UBound(LaListeLigne) - 1
                If LaListeLigne(debutligne).Contains(separateurColonne) Then
                    ResponseLigneMulti = MessageBox.Show(trans("LePressPapPlusColDon") & " " & vbCr & vbCr & trans("SeulePremCol"), "WindPointage", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                    If ResponseLigneMulti = 2 Then
                        LogEnRetrait(trans("LePressPapPlusColDon") & " " & trans("ImportAnnulUtilis"))
                        Exit Sub
                    End If
                    Exit For
                Else
                    Exit For
                End If
            Next
            For debutligne = 0 To UBound(LaListeLigne)
                ' Only column 0 of each line is kept; a line without a tab is kept whole.
                LaListeColonne = Split(LaListeLigne(debutligne), separateurColonne)
                LaListeLigne(debutligne) = LaListeColonne(0)
                LaListeInscrF100(debutligne) = LaListeLigne(debutligne)
                LaListeInscrF100(debutligne) = LaListeInscrF100(debutligne).Replace(Chr(30), "")
                ' Windows text ends lines with CR LF, and the split on LF leaves the CR, which is
                ' trimmed here. Chr(160), the non-breaking space, is trimmed only at the ends,
                ' while Chr(30) is removed everywhere.
                LaListeInscrF100(debutligne) = LaListeInscrF100(debutligne).Trim(vbCr)
                LaListeInscrF100(debutligne) = LaListeInscrF100(debutligne).Trim(Chr(160))
            Next
            importParPressePapier = True
            ImportDeListes(TypeImport, LaListeInscrF100) 'lance le processus d'ajout ou de remplacement
            importParPressePapier = False
            Exit Sub
        Catch ex As Exception
            MsgBox(trans("PbImport") & " " & ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, trans("PbImportCollFeuil100"))
        End Try
    End Sub

    Private Sub FichierTXTToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FichierTXTToolStripMenuItem1.Click

        'Proposer le choix entre ajouter à la suite de la liste existante ou remplacer la liste
        Dialogimportationf100.ShowDialog()
        'Si clique sur bouton "OK", alors lancer l'ajout ou le remplacement
        If Dialogimportationf100.DialogResult = DialogResult.OK Then
            If Dialogimportationf100.RadioButton1.Checked Then
                ImporterF100TXT(9, "remplace")
            Else
                ImporterF100TXT(9, "ajoute")
            End If
        End If
        'Si clique sur bouton "ANNULER", alors quitter
        If Dialogimportationf100.DialogResult = DialogResult.Cancel Then
            Exit Sub
        End If
    End Sub


    'Procédure pour lire un fichier au format défini par l'utilisateur et
    'insérer les données lues dans la feuille de pointage
    '**************************************************************************************
    '1 - Choisir dans la liste de dossiers le fichier à intégrer à la liste des inscrits;
    '2 - Le caractère respté comme séparateur (tabulation, point-virgule, virgule...
    'doit obligatoirement être le même caractère 
    Private Sub ImporterF100TXT(ByVal separateur As Integer, ByVal TypeImport As String)
        'Variable locale du nom complet du fichier et du nom raccourci
        Dim num As Integer
        Dim nomCompletFic As String
        Dim nomraccourciFic As String
        Dim lignelue As String
        Dim ChampsDeLaLigne() As String
        Dim LaListeInscrF100() As String

        Try
            ReDim LaListeInscrF100(3999)
            'Alimenter le dialogue avec le dosier par défaut et le filtre
            Inscriptions.OpenFileDialog4.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\WP-data\").ToString
            Inscriptions.OpenFileDialog4.Filter = trans("FichiersSepTab") & " (*.txt) |*.txt|" & trans("FichiersSepPtVirg") & " (*.csv) |*.csv"
            Inscriptions.SaveFileDialog3.Filter = trans("FichiersSepTab") & " (*.txt) |*.txt|" & trans("FichiersSepPtVirg") & " (*.csv) |*.csv"
            'Ouvrir le dialogue et récupérer la réponse oui on annuler
            num = Inscriptions.OpenFileDialog4.ShowDialog()

            'Si pressé sur annuler, alors sortie de la procedure
            If num = 2 Then Exit Sub
            'Nom complet du fichier et nom court
            nomCompletFic = Inscriptions.OpenFileDialog4.FileName
            nomraccourciFic = Inscriptions.OpenFileDialog4.SafeFileName
            SeparateurLog()
            LogMessages(Now() & " " & trans("ImportListNumFic") & " " & nomCompletFic & " " & trans("versLaMan") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe))
            'Initialisation du fichier en lecture
            num = 0
            ' Encoding.Default is the system ANSI code page, not UTF-8.
            Using MyReader As New IO.StreamReader(nomCompletFic, System.Text.Encoding.Default)
                'Boucle de lecture des lignes du fichier
                Do While MyReader.Peek() <> -1 AndAlso num < 4000
                    lignelue = MyReader.ReadLine()
                    ' separateur is a character code, and the callers pass 9, a tab. A line with no
                    ' separator is kept whole as the first field.
                    ChampsDeLaLigne = lignelue.Split(Chr(separateur))
                    LaListeInscrF100(num) = ChampsDeLaLigne(0)
                    num += 1
                Loop
            End Using
            ' num is the number of lines read, so the last line read is at index num - 1.
            ' Nothing entries are skipped because Trim on them would throw.
            For i = 0 To num - 1
                If LaListeInscrF100(i) Is Nothing Then
                Else
                    LaListeInscrF100(i) = LaListeInscrF100(i).Trim(" "c)
                    ' Spaces inside a value are removed too, so "12 34" is imported as "1234".
                    LaListeInscrF100(i) = LaListeInscrF100(i).Replace(" ", vbNullString)
                End If
            Next

            ImportDeListes(TypeImport, LaListeInscrF100) 'lance le processus d'ajout ou de remplacement
            Exit Sub
        Catch ex As Exception
            MsgBox(trans("PbImport") & " " & ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, trans("PbImportFeuil100"))
        End Try

    End Sub

    Private Sub ImportDeListes(ByVal typeimport As String, ByVal ImportF100 As String())
        Dim TotalEffaces As Integer
        Dim NumDeClassement As Integer
        Dim NumRetirePointage As Integer
        Dim Total As Integer
        Dim ResponseE As Integer
        Dim compteur As Integer
        Try
            For compteur = 0 To 3999
                ' Counts every non-empty entry, and among them those for which ControleInscription
                ' returns False. Both totals are shown for confirmation before anything changes.
                If ImportF100(compteur) <> vbNullString Then
                    TotalEffaces += 1
                    If ControleInscription(ImportF100(compteur)) = False Then
                        NumDeClassement += 1
                    End If
                End If
            Next

            'Demander si on continue ou non l'ajout
            ResponseE = MessageBox.Show(trans("LaListImportComprend") & " " & TotalEffaces & " " & trans("numDont") & " " & NumDeClassement & " " & trans("neSontPasInscrCetteCou") & vbLf & vbLf & " " & trans("VoulezVousPoursImport"), _
                                        " WindPointage ", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            LogEnRetrait(trans("LaListImportComprend") & " " & TotalEffaces & " " & trans("numDont") & " " & NumDeClassement & " " & trans("neSontPasInscrCetteCou"))
            'Si clique sur Non alors tracer l'annulation et sortir
            If ResponseE = 7 Then
                LogEnRetrait(trans("ImportAnnulUtilis"))
                Exit Sub
            End If
            ' Reached only after the user answers Yes, and before any pass is added or removed.
            SauverManche()

            'Selon qu'il s'agit d'un ajout ou d'un remplacement de la liste
            Select Case typeimport
                Case "ajoute"
                    'acquérir le nombre actuel de pointages sur la manche et la catégorie courantes
                    Total = nbPointagesSurManche(nManche, nGroupe)
                    For compteur = 0 To 3999
                        ' Checked before each addition. Once the round holds 4000 passes, the rest
                        ' of the list is dropped with a message.
                        If nbPointagesSurManche(nManche, nGroupe) = 4000 Then
                            'Arrêt de la saisie à la capacité de pointage voulue
                            MessageCapacitéPointage()
                            LogEnRetrait(trans("ArretImportCapPtgeMax") & " " & 4000)
                            Exit For
                        End If
                        ' An empty entry ends the import, so numbers after a blank line in the
                        ' source are not added. Entries are added in list order.
                        If ImportF100(compteur) = vbNullString Then 'Les lignes du fichier importé sont pointées dans l'ordre et termine en fin de fichier
                            Exit For
                        Else
                            'Mise à jour de la liste de pointage
                            InscrireALaFinF100(ImportF100(compteur), Total)
                        End If
                    Next

                Case "remplace" 'remplace les pointages existants par les données de la liste importée
                    'repartir du début de la liste de pointages
                    Total = 0
                    ' Total is zero here, so the closing log reports pass 1 as the start.
                    ' NumRetirePointage is the index of the last pass, count minus one.
                    NumRetirePointage = nbPointagesSurManche(nManche, nGroupe) - 1
                    LogEnRetrait(trans("EffacListRemplMan") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & ", " & NumRetirePointage + 1 & " " & trans("numRetirPtge"))
                    'effagage des pointages sur la manche et la catégorie concernée
                    For compteur = NumRetirePointage To 0 Step -1

                        'Trace le retrait dans l'historique
                        HistoImport(inscrits(5, pointageManche(compteur, nManche, nGroupe)), compteur, NumRetirePointage, "retire", "importliste")
                        'Retire le pointage
                        pointageManche(compteur, nManche, nGroupe) = Nothing
                    Next

                    ' Ajoute de la liste à partir du début
                    For compteur = 0 To 3999
                        If nbPointagesSurManche(nManche, nGroupe) = 4000 Then
                            'Arrêt de la saisie à la capacité de pointage voulue
                            MessageCapacitéPointage()
                            LogEnRetrait(trans("Arrêt de l'importation à la capacité de pointage maximum") & " " & 4000)
                            Exit For
                        End If
                        If ImportF100(compteur) = vbNullString Then
                            Exit For
                        Else
                            InscrireALaFinF100(ImportF100(compteur), Total)
                        End If
                    Next
            End Select

            MarquagePremier(0)
            ' The array is passed ByVal, so Erase only clears this procedure's reference; the
            ' caller's variable keeps its array.
            Erase ImportF100
            LogMessages(Now() & " " & trans("AjoutListManN") & " " & nManche + 1 & " " & trans("classe") & " " & listeClasses(nGroupe) & " " & trans("aPartirDuPassN") & " " & Total + 1 & ", " & trans("termine"))
            SeparateurLog()
            identitecompet.sauvegarde()
            SeparateurLog()
            ' The clipboard is cleared only for clipboard imports. On
            ' success, the lines after End Try run as well. After an error, Exit Sub skips them
            ' and the clipboard is kept.
            If importParPressePapier Then Clipboard.Clear()
            MsgBox(trans("ImportFeuil100Term"), MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox(trans("PbImport") & " " & ex.Message, MsgBoxStyle.Critical)
            listedeserreurs(ex.Message, " " & trans("PbImportFeuil100"))
            Exit Sub
        End Try
        If importParPressePapier Then Clipboard.Clear()
        Erase ImportF100
    End Sub

    ' Retirer les non-inscrits et fermer la feuille
    '***********************************************************
    Private Sub TSMretour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMretour.Click
        'sauvegarder inscriptions
        Inscriptions.RetirerLesNonInscrits()

        'Fermer la feuille
        System.Windows.Forms.Application.DoEvents()
        Me.Close()

    End Sub


#End Region

End Class
