' Keeps a single text log, logmessages.wpt in the user's Documents\WP-data folder. Every routine
' here opens it in append mode and closes it after each write. listedeserreurs stamps an error
' with the current time and the classes of the current group from the shared groupeClasses and
' nGroupe. It also adds the race number from nManche. The other writers add plain, time-stamped or
' indented lines, and MajFichierLog checks the age of the first line and, past 31 days, calls
' NettoyerFichierLog to rewrite the log keeping only recent lines.
Option Compare Text
Module enregistrererreurs
    '1410 enregistre chaque erreur dans un fichier text , puis le closes imédiatement pour l'ouvrir en lecteurs
    Public Sub listedeserreurs(ByVal erreur As String, ByVal subencours As String)
        Dim concurrent As String = Nothing
        Dim pathlog As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessages.wpt"
        Dim Fichelog As New System.IO.StreamWriter(pathlog, True, System.Text.Encoding.Default)
        Dim ligne As String
        For nc = 0 To 9
            ' Classes of group nGroupe fill slots from 0, so the first empty slot ends the list.
            If groupeClasses(nGroupe, nc) = Nothing Then Exit For
            concurrent = concurrent + " " + groupeClasses(nGroupe, nc)
        Next nc
        ' nManche counts from zero, so the logged race number is one higher: nManche 2 is written
        ' as race 3.
        ligne = Now + "  " + concurrent + "  " + trans("manche:") + " " + CStr(nManche + 1) + "  " + trans("origineErreur:") + " " + erreur + "  " + subencours
        Fichelog.WriteLine(ligne)
        Fichelog.Close()
    End Sub
    Public Sub LogMessages(ByVal Message As String)
        ' récup du répertoir approprié.
        Try
            Dim LogMessages As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessages.wpt"
            Dim MatrigLog As New System.IO.StreamWriter(LogMessages, True, System.Text.Encoding.Default)
            MatrigLog.WriteLine(Message)
            MatrigLog.Close()
        Catch ex As Exception

        End Try
    End Sub
    Public Sub enregistrevenement(ByVal evenement As String)
        Try
            Dim LogMessages As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessages.wpt"
            Dim MatrigLog As New System.IO.StreamWriter(LogMessages, True, System.Text.Encoding.Default)
            Dim ligne As String = CStr(Now) + " " + evenement
            MatrigLog.WriteLine(ligne)
            MatrigLog.Close()
        Catch ex As Exception

        End Try
    End Sub
    Public Sub MajFichierLog()
        Try
            Dim LogMessages As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessages.wpt"
            Dim joursecoules As Integer
            Using frStreamLog As System.IO.StreamReader = New System.IO.StreamReader(LogMessages, System.Text.Encoding.Default)
                ' Writes only ever go to the end, so a dated first line is the oldest entry; if
                ' its first token is not a date, CDate throws and the catch skips the cleanup.
                Dim ligneLog As String = frStreamLog.ReadLine.ToString
                Dim tableau1() As String = ligneLog.Split(" ")
                Dim dateTrav As Date = CDate(tableau1(0))
                Dim dateAct As Date = Today
                Dim duree As TimeSpan = dateAct.Subtract(dateTrav)
                joursecoules = duree.Days
                frStreamLog.Close()
            End Using
            ' For example, a first line dated 40 days ago gives 40, which triggers the rewrite; 31
            ' or fewer leaves the log alone.
            If joursecoules > 31 Then
                NettoyerFichierLog()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub NettoyerFichierLog()
        Try
            Dim dateact As Date = Today
            Dim LogMessages As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessages.wpt"
            ' A leftover temp file is removed so the lines appended below start a fresh file
            ' instead of adding to old content.
            If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessagestempo.wpt") Then My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessagestempo.wpt")
            Using frStreamLog As System.IO.StreamReader = New System.IO.StreamReader(LogMessages, System.Text.Encoding.Default)
                Dim ligneLog As String
                ' Starting from today means undated lines that come before the first dated one are
                ' kept.
                Dim dateTrav As Date = dateact
                Do While frStreamLog.Peek() <> -1
                    ligneLog = frStreamLog.ReadLine.ToString
                    ' The date is the text before the first space. A line whose first token is not a
                    ' date takes the date of the line before it.
                    Dim tableau1() As String = ligneLog.Split(" ")
                    If IsDate(tableau1(0)) Then dateTrav = CDate(tableau1(0))
                    Dim duree As TimeSpan = dateact.Subtract(dateTrav)
                    Dim joursecoules As Integer = duree.Days
                    If joursecoules < 31 Then
                        Dim Newlogmessages As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessagestempo.wpt"
                        Dim MatrigLog As New System.IO.StreamWriter(Newlogmessages, True, System.Text.Encoding.Default)
                        MatrigLog.WriteLine(ligneLog)
                        MatrigLog.Close()
                    End If
                Loop
                frStreamLog.Close()
            End Using
            ' The temp file exists only if at least one line was kept; when none was, the old log
            ' is left as it is.
            If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessagestempo.wpt") Then
                My.Computer.FileSystem.DeleteFile(LogMessages)
                ' RenameFile takes only the new name, so the file stays in WP-data and takes over
                ' the log's name.
                My.Computer.FileSystem.RenameFile(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\logmessagestempo.wpt", "logmessages.wpt")
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub SeparateurLog()
        LogMessages("                    -------------------------------------")
    End Sub
    Public Sub LogEnRetrait(ByVal ligne As String)
        ' Twenty-four spaces indent the line further than the twenty-space separator written by
        ' SeparateurLog.
        LogMessages("                        " + ligne)
    End Sub


End Module
