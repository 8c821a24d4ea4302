' Loads, saves and copies the registrants list shown in DataGridView1. Excel, delimited-text and
' clipboard imports fill the shared array import (field, row), starting at row 1. They replace
' line feeds with non-breaking spaces and trim them, then rebuild the grid through dedoublonner,
' regenereDatagridView1 and actualiserBoxes. The XLS, text and clipboard exports read grid columns
' 1 to 7 in the order name, first name, class, category, number, club, start place. Option Compare
' Text makes the string = and > comparisons below case-insensitive.
Option Compare Text
#Region "imports"
Imports System.Windows.Forms
Imports System.IO
Imports System.Text.RegularExpressions
Imports Bytescout.XLS
#End Region

Partial Public Class Inscriptions
    Inherits System.Windows.Forms.Form

#Region "variables - procédures pour toute la feuille"

#End Region
    
#Region "import"

    ''' <summary>
    ''' Shared end step of the text and clipboard imports: remove duplicates, rebuild the grid,
    ''' restore the cursor, then check classes. It warns when scoring has already begun for a known
    ''' class and a registrant's class is missing from groupeClasses.
    ''' </summary>
    Public Sub importFin()
        dedoublonner()
        DataGridView1.Visible = True
        regenereDatagridView1()
        curseurstart()
        ProgressBar1.Visible = False
        actualiserBoxes()
        'cette procédure vérifie s'il y a un couple écart/classe avec groupe classe non renseigné (dns l'onglet gestion classe), et si c'est le cas, donne un message d'alerte.
        'vérifie s'il y a un couple écart/classe avec groupe classe renseigné dans classes, auquel correspond au moins un inscrit dont la classe n'est pas dans groupeclasses
        Dim a As Integer
        Dim trouve As Boolean
        Dim c As Integer
        Dim indclas As Integer
        ' Counts the filled rows of groupeClasses. If all 10 are filled, the loop ends with
        ' indclas = 10, so indclas is always the count of leading non-empty entries.
        For indclas = 0 To 9
            If groupeClasses(indclas, 0) = "" Then
                Exit For
            End If
        Next

        ' Stops at the first known class with a non-empty pointageManche(0, 0, c). c stays below
        ' indclas only if at least one class already has scoring.
        For c = 0 To indclas - 1
            If pointageManche(0, 0, c) > "" Then
                Exit For
            End If
        Next
        If c < indclas Then
            trouve = False
            ' Registrants are stored from row 1 to nbInscrits, and field 3 holds the class.
            For a = 1 To nbInscrits
                For c = 0 To indclas - 1
                    If groupeClasses(c, 0) = inscrits(3, a) Then
                        Exit For
                    End If
                Next
                ' If the inner loop ran to the end without a match, c equals indclas. Example:
                ' groupeClasses holds "A" and "B" (indclas = 2) and a registrant has class "C", so
                ' c ends at 2 and the warning is raised.
                If c = indclas Then
                    trouve = True

                    Exit For
                End If
            Next
            If trouve = True Then
                'un warning s'affiche à la fin de l'importation d'inscrits
                MsgBox(trans("NouvClaAjouManCourue") & " " & trans("VousPouvezExporter"), MsgBoxStyle.Exclamation)
            End If
        End If

        ' Re-enables the menu item once a list has been loaded.
        ToolStripMenuItem2.Enabled = True
        ToolStripMenuItem2.ForeColor = Color.Black

    End Sub

#End Region
#Region "export XLS avec BytescoutXLS"
    ''' <summary>
    ''' Builds a one-sheet workbook of the list, replaces any existing file of that name, saves it,
    ''' logs the export and opens the result. Any failure in building or saving is reported and
    ''' logged by the outer Catch.
    ''' </summary>
    Public Sub ExporterListeXLSscout(ByVal NomXLS As String)
        Try
            'Creation de l'instance du document

            Dim oDocument As Bytescout.XLS.XLSDocument = New Bytescout.XLS.XLSDocument()
            Dim xlws1 As Worksheet = oDocument.WorkBook.Worksheets.Add(trans("ResultWP"))
            XLSListeInscritscout(xlws1)

            'On controle s'il existe deja un fichier XLS pour l'épreuve
            If System.IO.File.Exists(NomXLS) Then
                Try
                    ' If the old file cannot be deleted (for example, it is open elsewhere), the
                    ' sub stops before SaveAs, so no new file is written.
                    System.IO.File.Delete(NomXLS)
                Catch ex As Exception
                    MsgBox(ex.Message)

                    Exit Sub
                End Try
            End If
            oDocument.SaveAs(NomXLS)
            oDocument.Close()
            MsgBox(trans("ExportTerm") & ControlChars.Lf & trans("Fichier:") & " " & NomXLS, MsgBoxStyle.Information)
            enregistrererreurs.LogMessages(Now & " " & trans("ExportResultFic") & " " & NomXLS)
            'Ouverture automatique du fichier généré
            resultatsXLS.TryToDisplayGeneratedFile(NomXLS)
        Catch ex As Exception
            MsgBox(trans("PbExportXls") & " " & ex.Message, MsgBoxStyle.Critical)
            enregistrererreurs.enregistrevenement(trans("PbExportXls") & " " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Fills the sheet with four competition header lines, a title line, column headings on row 6
    ''' and one row per grid row from row 7. It then sets fonts, borders and column widths by row
    ''' and column index.
    ''' </summary>
    Private Sub XLSListeInscritscout(ByVal feuille As Worksheet)
        Dim maxcol, i, j As Integer
        With feuille
            .Cell("A" & 1).Value = laCompet.club
            .Cell("A" & 2).Value = laCompet.ville & "   " & an & "/" & mois & "/" & jour
            .Cell("A" & 3).Value = laCompet.nom
            .Cell("A" & 4).Value = laCompet.titre
        End With
        With feuille
            .Cell("A" & 5).Value = trans("ListInscr") & "           " & trans("Classe:") & " " & classeaafficher & "          " & trans("Categorie:") & " " & categorieaafficher
            .Cell("A" & 6).Value = trans("Nom")
            .Cell("B" & 6).Value = trans("Prenom")
            .Cell("C" & 6).Value = trans("Classe")
            .Cell("D" & 6).Value = trans("Categorie")
            .Cell("E" & 6).Value = trans("Num")
            .Cell("F" & 6).Value = trans("Club")
            .Cell("G" & 6).Value = trans("PlacesDepart")
        End With
        'import des données de la base de données

        For i = 0 To DataGridView1.RowCount - 1
            With feuille
                .Cell("A" & i + 7).Value = DataGridView1.Item(1, i).Value
                .Cell("B" & i + 7).Value = DataGridView1.Item(2, i).Value
                .Cell("C" & i + 7).Value = DataGridView1.Item(3, i).Value
                .Cell("D" & i + 7).Value = DataGridView1.Item(4, i).Value
                .Cell("E" & i + 7).Value = DataGridView1.Item(5, i).Value
                .Cell("F" & i + 7).Value = DataGridView1.Item(6, i).Value
            End With

            ' A Nothing string compares equal to an empty one, so empty start places are skipped
            ' as well. Filled values get two leading spaces.
            If (CStr(DataGridView1.Item(7, i).Value) <> Nothing) Then
                feuille.Cell("G" & i + 7).Value = "  " & DataGridView1.Item(7, i).Value.ToString
            End If

        Next i
        ' Last row index used by the formatting loops. For example, with 3 grid rows maxcol is 9.
        maxcol = DataGridView1.RowCount + 6
        'entetes
        feuille.Rows(4).Font = New System.Drawing.Font("Arial", 12, FontStyle.Bold)
        feuille.Rows(5).Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold)
        For i = 5 To maxcol
            With feuille
                .Rows(i).AlignmentVertical = Constants.AlignmentVertical.aviCENTERED
                .Rows(i).AlignmentHorizontal = Constants.AlignmentHorizontal.ahCENTERED
                .Rows(i).Height = 30
                ' Only row index 5 is bold, the same row that gets the bold 10-point font just
                ' above.
                .Rows(i).Font = New System.Drawing.Font("Arial", 10, If(i = 5, FontStyle.Bold, FontStyle.Regular))
            End With
        Next i
        For j = 0 To 6
            For i = 5 To maxcol
                With feuille
                    ' Top and bottom borders are applied to columns 0 to 6 of every formatted row.
                    .Cell(i, j).BottomBorderStyle = CType(7, Constants.LineStyle)
                    .Cell(i, j).TopBorderStyle = CType(7, Constants.LineStyle)
                End With
            Next i
        Next j
        ' Width per column is eight units per character of the longest text, plus 2. A longest
        ' value of 10 characters gives a width of 82.
        For i = 0 To 6
            'redefinition manuelle des tailles de colonnes
            feuille.Columns(i).Width = LargeurMaxString(i + 1) * 8 + 2
        Next i


        With feuille
            ' Adds a small right-aligned stamp with the current time and the program label.
            .Cell(4, 6).Value = Now & " WINDPOINTAGE multilingue Jean DUPONT - 2018 - Rev. Paul MARTIN - " & 2018
            .Cell(4, 6).AlignmentHorizontal = Constants.AlignmentHorizontal.ahRIGHT
            .Cell(4, 6).Font = New System.Drawing.Font("Arial", 8, FontStyle.Regular)
        End With
    End Sub

#End Region
#Region "Bytescout"
    ''' <summary>
    ''' Returns the character length of the longest text in grid column col, counting the translated
    ''' heading too, so a column is never narrower than its heading. Example: heading "Nom" (3) with
    ''' values "Li" and "Durand" gives 6. A col outside 1 to 7 starts from 0.
    ''' </summary>
    Private Function LargeurMaxString(ByVal col As Integer) As Integer
        'Paramêtre n° de colonne
        'Taille max des données d'une colonne
        'Déclaration des variables
        Dim TailleMax As Integer
        Dim mot As String = ""
        Select Case col
            Case 1
                mot = trans("Nom")
            Case 2
                mot = trans("Prenom")
            Case 3
                mot = trans("Classe")
            Case 4
                mot = trans("Categorie")
            Case 5
                mot = trans("Num")
            Case 6
                mot = trans("Club")
            Case 7
                mot = trans("PlacesDepart")
        End Select

        'Initialisation des variables
        TailleMax = mot.Length
        For i As Integer = 0 To DataGridView1.RowCount - 1
            ' The cell value is converted to String. Empty or Nothing cells are ignored by the
            ' test below.
            mot = DataGridView1.Item(col, i).Value

            If Not String.IsNullOrEmpty(mot) Then
                If mot.Length > TailleMax Then
                    TailleMax = mot.Length
                End If
            End If

        Next
        Return TailleMax
        'Renvoie la taille maximum des données d'une colonne
    End Function

#End Region
#Region "import - export de fichier"

    ''' <summary>
    ''' Reads the first worksheet of the file. Sheet row i, columns A to G, goes into import(1..7,
    ''' i), and import(0, i) holds i - 1. It then cleans the text, drops incomplete rows and
    ''' rebuilds the grid. Unlike the other imports, it does not go through importFin.
    ''' </summary>
    Public Sub ImporterFichierExcelBytescout(ByVal FichieraOuvrir As String)
        'imports inscrits's data from xls file sans excel par Bytescout
        Try
            Dim oDocument As Bytescout.XLS.XLSDocument = New Bytescout.XLS.XLSDocument(FichieraOuvrir)
            Dim xlWS As Worksheet = oDocument.WorkBook.Worksheets(0)
            Dim i1, i As Integer
            Dim bq, D, P, Cl, NN, PL, Numdos As String
            ' One row past the sheet's last row is read, and the array is sized to match.
            i1 = xlWS.LastRow + 1
            ReDim import(8, i1)

            enregistrererreurs.LogMessages(Now & " " & trans("ImportFic") & trans(":") & " " & FichieraOuvrir)

            For i = 1 To i1
                bq = "A" & i
                D = "B" & i
                P = "C" & i
                Cl = "D" & i
                NN = "E" & i
                PL = "F" & i
                Numdos = "G" & i
                import(0, i) = i - 1
                import(1, i) = xlWS.Cell(bq).Value
                import(2, i) = xlWS.Cell(D).Value
                import(3, i) = xlWS.Cell(P).Value
                import(4, i) = xlWS.Cell(Cl).Value
                import(5, i) = xlWS.Cell(NN).Value
                import(6, i) = xlWS.Cell(PL).Value
                import(7, i) = xlWS.Cell(Numdos).Value

            Next i
            ' A line feed inside a cell becomes a non-breaking space, and those at either end are
            ' trimmed. "Jean" LF "Paul" becomes "Jean" NBSP "Paul", and "Jean" LF becomes "Jean".
            For j = 1 To 7
                For i = 0 To i1
                    If Not (import(j, i) Is Nothing) Then
                        import(j, i) = import(j, i).Replace(ControlChars.Lf, Chr(160))
                        import(j, i) = import(j, i).Trim(Chr(160))
                    End If
                Next i
            Next j
            ' Incomplete rows are removed before the grid is rebuilt and duplicates are removed.
            virerLignesIncompletes()
            DataGridView1.Visible = True

            regenereDatagridView1()
            dedoublonner()
            actualiserBoxes()

            ToolStripMenuItem2.Enabled = True
            ToolStripMenuItem2.ForeColor = Color.Black
            oDocument.Close()

        Catch ex As Exception
            ' Builds the error text as: message, space, possible bad-file hint, two carriage
            ' returns, then the exception text.
            Dim s(4) As String

            s(0) = trans("PbImport")
            s(1) = " "
            s(2) = trans("LeFicPeutEtreIncorrect")
            s(3) = ControlChars.Cr & ControlChars.Cr
            s(4) = ex.Message

            MsgBox(String.Concat(s), MsgBoxStyle.Critical)

            enregistrererreurs.enregistrevenement(trans("PbImport") & " " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Imports a delimited text file into import, one line per row from row 1, with fields 1 to 6
    ''' taken from the first six parts. separateur is a character code, for example 9 for a tab or
    ''' 59 for a semicolon.
    ''' </summary>
    Public Sub importerTXT(ByVal separateur As Integer, ByVal fichierchoisi As String)
        'va importer le fichier de type txt dans le datagridview
        ProgressBar1.Visible = True

        ' The buffer holds 250 rows. A 251st line raises an index error, which the Catch handles,
        ' so the rows read before it are kept.
        ReDim import(8, 250)
        Dim FluxTXT As StreamReader = Nothing
        Try
            FluxTXT = New StreamReader(fichierchoisi, System.Text.Encoding.Default)
            Dim ligneLue As String
            Dim champs() As String
            Dim nblignes As Integer
            nblignes = 1
            While FluxTXT.Peek() <> -1
                ligneLue = FluxTXT.ReadLine()
                ' A line with fewer than six parts raises an index error here, which ends the
                ' reading at that line.
                champs = ligneLue.Split(Chr(separateur))
                import(0, nblignes) = nblignes 'remplissage du numero de ligne 
                import(1, nblignes) = champs(0)
                import(2, nblignes) = champs(1)
                import(3, nblignes) = champs(2)
                import(4, nblignes) = champs(3)
                import(5, nblignes) = champs(4)
                import(6, nblignes) = champs(5)
                nblignes = nblignes + 1
            End While
            FluxTXT.Close()
            enregistrererreurs.LogMessages(trans("ImportFicTxt") & " " & fichierchoisi & " " & trans("dansLaListeInscr"))
        Catch ex As Exception
            ' The reader is closed on failure too, so the file is not left locked.
            If FluxTXT IsNot Nothing Then FluxTXT.Close()
            MsgBox(trans("FormatFicIncorrect") & " " & ex.Message, MsgBoxStyle.Critical)
            enregistrererreurs.listedeserreurs(ex.Message, (trans("Inscriptions") + "." + trans("Importer") + " txt"))
        End Try

        ' Cleaning and importFin run even after a read error, so a partly read file is still
        ' loaded.
        For j = 1 To 7
            For i = 1 To 250
                If Not (import(j, i) Is Nothing) Then
                    import(j, i) = import(j, i).Replace(ControlChars.Lf, Chr(160))
                    import(j, i) = import(j, i).Trim(Chr(160))

                End If
            Next i
        Next j
        importFin()
    End Sub

    ''' <summary>
    ''' Writes each grid row as seven fields joined by Chr(separateur), with no heading line, in the
    ''' system's default encoding. Any existing file is overwritten. The file is then opened for the
    ''' user.
    ''' </summary>
    Public Sub ExporterTXT(ByVal separateur As Integer, ByVal fichierchoisi As String)
        'va créer le fichier de type txt  à partir du contenu du datagridview
        Try
            ' Create the file, or overwrite if the file exists.
            Dim FluxTXT As New StreamWriter(fichierchoisi, False, System.Text.Encoding.Default)
            Dim i As Integer
            Dim club, classe, Nom, prenom, Num, Categorie, numdos As String
            For i = 0 To DataGridView1.RowCount - 1
                ' DoEvents keeps the form responsive while long lists are written.
                Application.DoEvents()
                Nom = DataGridView1.Item(1, i).Value
                prenom = DataGridView1.Item(2, i).Value
                classe = DataGridView1.Item(3, i).Value
                Categorie = DataGridView1.Item(4, i).Value
                Num = DataGridView1.Item(5, i).Value
                club = DataGridView1.Item(6, i).Value
                numdos = DataGridView1.Item(7, i).Value
                Application.DoEvents()
                FluxTXT.WriteLine(Nom & Chr(separateur) & prenom & Chr(separateur) & classe & Chr(separateur) & Categorie & Chr(separateur) & Num & Chr(separateur) & club & Chr(separateur) & numdos)
                Application.DoEvents()
            Next i
            FluxTXT.Close()

            MsgBox(trans("ExportTerm") & ControlChars.Lf & trans("Fichier:") & " " & fichierchoisi, MsgBoxStyle.Information)
            enregistrererreurs.LogMessages(Now & " " & trans("ExportListInscrFic") & " " & fichierchoisi)
            resultatsXLS.TryToDisplayGeneratedFile(fichierchoisi)
        Catch ex As Exception
            MsgBox(trans("PbExport") & " " & ex.Message, MsgBoxStyle.Critical)
            enregistrererreurs.listedeserreurs(ex.Message, (trans("Inscriptions") + ". " + trans("Export") + " txt"))
        End Try

    End Sub

    ''' <summary>
    ''' Copies the list to the clipboard as tab-separated text: a heading line of grid column names
    ''' 1 to 7, then one line per row, ending with line feeds.
    ''' </summary>
    Public Sub copierListe()
        'va copier le contenu du datagridview dans le presse papiers de windows
        'remise de la clipboard à zero
        System.Windows.Forms.Clipboard.Clear()
        'définition des variables locales
        Dim club, classe, Nom, prenom, Num, Cat, numdos As String
        Dim ss As String = Nothing
        Dim i, j As Integer
        ' Character code 9 is the tab separator, so the text pastes into columns in a spreadsheet.
        Dim bq As Integer = 9
        'creation du dataobject
        Dim objDonnees As New DataObject
        objDonnees = System.Windows.Forms.Clipboard.GetDataObject
        For j = 1 To 6
            ss = ss & DataGridView1.Columns.Item(j).Name & Chr(bq)
        Next j
        ss = ss & DataGridView1.Columns.Item(7).Name & ControlChars.Lf
        For i = 0 To DataGridView1.RowCount - 1
            Application.DoEvents()
            Nom = DataGridView1.Item(1, i).Value
            prenom = DataGridView1.Item(2, i).Value
            classe = DataGridView1.Item(3, i).Value
            Cat = DataGridView1.Item(4, i).Value
            Num = DataGridView1.Item(5, i).Value
            club = DataGridView1.Item(6, i).Value
            numdos = DataGridView1.Item(7, i).Value
            Application.DoEvents()
            ss = ss & Nom & Chr(bq) & prenom & Chr(bq) & classe & Chr(bq) & Cat & Chr(bq) & Num & Chr(bq) & club & Chr(bq) & numdos & ControlChars.Lf
            Application.DoEvents()
        Next i
        ' Removes the line feed left after the last row.
        ss = ss.Trim(ControlChars.Lf)
        System.Windows.Forms.Clipboard.SetDataObject(ss)
        MsgBox(trans("LaListInscrCopPPWin"))


    End Sub
    Sub collerhtml()

    End Sub

    Public Shared Function StripHTML(ByVal TexteHTML As String) As String
        StripHTML = Regex.Replace(TexteHTML, "(<[^>]+>)", "@")
    End Function

    ''' <summary>
    ''' Pastes clipboard text of at least six tab-separated columns into import rows 1 to 250. Only
    ''' the first six columns are kept, in fields 1 to 6. The grid is then rebuilt through
    ''' importFin.
    ''' </summary>
    Public Sub coller6col()
        'va permettre de recopier directement des données provenant d'un logiciel intermédiaire dans le datagridview

        ReDim import(8, 250)

        Dim j, max As Integer
        Dim drop As String
        Dim compt As Integer
        compt = 1
        'creation d'une instance dataobject
        Dim objDonnees As New DataObject
        'assigne la grille de données à objDonnees
        objDonnees = System.Windows.Forms.Clipboard.GetDataObject

        Dim TodataGridView1() As String, Temp() As String
        'recupération du tableau
        TodataGridView1 = Split(objDonnees.GetText, ControlChars.Lf)
        ' The part after the last line feed is not read. "a" LF "b" LF gives three parts and max =
        ' 2, so only lines "a" and "b" are processed. At most 250 lines are taken.
        max = UBound(TodataGridView1)
        If max > 250 Then max = 250
        For l = 0 To max - 1 'lignes 0 à...
            j = 0
            Do
                Temp = Split(TodataGridView1(l), Chr(9))
                ' On the first line with fewer than six columns, it beeps, warns, and loads
                ' whatever was gathered so far through importFin, without clearing the clipboard.
                If UBound(Temp) < 5 Then 'il y a moins de 6 colonnes
                    beepBeep()
                    curseurstart()
                    MsgBox(trans("VotreSelec6Col"), MsgBoxStyle.Exclamation)
                    curseurstop()
                    importFin()
                    Exit Sub
                End If
                drop = Temp(j)
                ' Clipboard lines end in carriage return and line feed. The split removed the line
                ' feed, so the carriage return and any non-breaking spaces are trimmed here.
                drop = drop.Trim(ControlChars.Cr)
                drop = drop.Trim(Chr(160))
                import(j + 1, compt) = drop

                j = j + 1
            Loop Until j = 6
            compt = compt + 1
        Next l
        'remise de la clipboard à zero
        System.Windows.Forms.Clipboard.Clear()
        'remplissage du datagridview
        importFin()
    End Sub

    ''' <summary>
    ''' On a right click on a data row, it selects that row and opens the context menu at the mouse
    ''' position. Clicks on the column heading row (index -1) are ignored.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        'gestion du clic droit de la souris dans le datagridview : ouverture du menu contextuel
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.RowIndex = -1 Then Exit Sub
            'ci-dessous : selection de la cellule
            If e.ColumnIndex = -1 Then
                ' A click on the row header has no column, so the first data column cell is
                ' selected instead.
                DataGridView1.Item(1, e.RowIndex).Selected = True
            Else
                DataGridView1.Item(e.ColumnIndex, e.RowIndex).Selected = True
            End If
            'selection de la ligne complete
            DataGridView1.Rows(e.RowIndex).Selected = True
            Cxtmnudatagrid1.Show(Control.MousePosition)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the selected registrant through listesinscrits, then refreshes which buttons are
    ''' enabled.
    ''' </summary>
    Private Sub SupprimerlaligneToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupprimerlaligneToolStripMenuItem.Click
        'action du menu contextuel du datagridview : supprimer la ligne sélectionnée
        listesinscrits.SupprimerlaLigne("supprime")
        gestionBoutons()
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Starts printing. The page content is drawn in PrintDocument1_PrintPage.
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' Paints the grid as it appears on screen onto the printer page, at the top-left and at the
    ''' grid's size. HasMorePages is not set, so one page is printed and anything beyond the visible
    ''' grid area is left out.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim lg As Graphics
        Dim lp As Point
        Dim lr As Rectangle
        Dim lE As PaintEventArgs
        lg = e.Graphics
        lp = New Point(0, 0)
        lr = New Rectangle(lp, Me.DataGridView1.Size)
        lE = New PaintEventArgs(lg, lr)
        Me.InvokePaint(Me.DataGridView1, lE)
    End Sub

    Private Sub Button2_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Starts printing in the same way, through PrintDocument1_PrintPage.
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' After confirmation, clears the start places held in field 8 of inscrits rows 1 to 250 and
    ''' rebuilds the grid. The dialog result is converted to its numeric text, so it compares equal
    ''' to 2 on Cancel.
    ''' </summary>
    Private Sub EffacerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EffacerToolStripMenuItem.Click
        'va effacer la colonne contenussur les places de départ lors du départ
        Dim result As String = MessageBox.Show(" " + trans("LesPlacesDepartEffac") + trans("!") + " ", ("WindPointage" + " - " + trans("Effacement")), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        'Ok = 1
        'Cancel=2
        If result = 2 Then
            Exit Sub
        Else

            Dim a As Integer
            For a = 1 To 250
                inscrits(8, a) = Nothing
            Next a
            regenereDatagridView1()
        End If
    End Sub

End Class
