' Main menu form of a race scoring program. Each button opens a modal dialog and then calls grise,
' which re-enables or disables the buttons from shared state that is not declared here
' (nbInscrits, groupeClasses, pointageManche, laCompet, inscrits). On load it reads a language
' code from lg.txt, builds the sorted message table through chargeTraduc, and registers file
' associations and shortcuts when the .wpf class is missing and the user is an administrator. It
' then starts the timers and opens any file named on the command line. A timer autosaves, and
' closing asks whether to save unless a round is still being scored.
Option Compare Text
Option Explicit On
Imports Microsoft.Win32
Imports IWshRuntimeLibrary

Public Class principal
    ''' <summary>
    ''' Set True at the start of InstalleIcone and cleared by either of its Catch blocks; Load reads
    ''' it to pick the success or failure message.
    ''' </summary>
    Dim marqInstallOK As Boolean

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonFicWP.Click
        identitecompet.ShowDialog()

        ' Called after the dialog closes so that button states reflect whatever the dialog
        ' changed.
        grise()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonInscriptions.Click
        Inscriptions.ShowDialog()

        grise()
    End Sub
    Private Sub Bouton_grouper_classes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonGrouperClasses.Click
        ' Refreshes nbInscrits before the test, so a competition with no registrants only gets its
        ' buttons refreshed and no grouping dialog.
        compterLesNoms()

        If nbInscrits < 1 Then
            grise()
            Exit Sub
        End If

        Inscriptions.recenserLesClasses()
        ' The limit of 10 matches the 0 to 9 loops over groupeClasses elsewhere. With 13 classes
        ' the message asks to remove 3, and the registration dialog reopens instead of the
        ' grouping dialog.
        If nombreClasses > 10 Then
            MessageBox.Show(trans("WPGereMax") & " " & 10.ToString & " " & trans("classes") &
                             "." & vbLf & vbLf & trans("Retirez") & " " & nombreClasses - 10 & " " & trans("classes") & ".",
                            "WindPointage", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Inscriptions.ShowDialog()
            Exit Sub
        End If

        classes.ShowDialog()

        grise()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonPointage.Click
        Inscriptions.recenserLesClasses()
        ' An empty second group slot means at most one group exists, so group 0 is chosen without
        ' asking the user.
        If groupeClasses(1, 0) = Nothing Then
            nGroupe = 0
            pointage.ShowDialog()
            grise()
        Else
            Dim j As Integer
            ' After the loop j is the number of filled group slots, counted from slot 0, or 10 if
            ' all are filled. A value of 0 means slot 0 is empty.
            For j = 0 To 9
                If groupeClasses(j, 0) = Nothing Then
                    Exit For
                End If
            Next
            Select Case j
                Case 0
                    beepBeep()
                    MsgBox(trans("LesClaPasValidees"))
                Case Else
                    Dialogchoixclasse.ShowDialog()
                    ' Cancelling returns without scoring and without calling grise.
                    If Dialogchoixclasse.DialogResult = DialogResult.Cancel Then Exit Sub
                    pointage.ShowDialog()
                    grise()
            End Select
        End If
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonFeuil100.Click
        ' With one group, the sheet opens for group 0 without the round-count check. With several,
        ' compterlesmanches sets nombreManches for the chosen group, and zero rounds gives a
        ' warning instead of the sheet.
        If groupeClasses(1, 0) = Nothing Then
            nGroupe = 0
            feuillede100.ShowDialog()
        Else
            Dialogchoixclasse.ShowDialog()
            If Dialogchoixclasse.DialogResult = DialogResult.Cancel Then Exit Sub
            classementgeneral.compterlesmanches()
            If nombreManches = 0 Then
                MsgBox(trans("PasEncoreManCla"), MsgBoxStyle.Exclamation)
            Else
                feuillede100.ShowDialog()
                grise()
            End If
        End If
    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonParTour.Click
        ' Same flow as the sheet button above, but it opens the round-by-round view.
        If groupeClasses(1, 0) = Nothing Then
            nGroupe = 0
            tourpartour.ShowDialog()
        Else
            Dialogchoixclasse.ShowDialog()
            If Dialogchoixclasse.DialogResult = DialogResult.Cancel Then Exit Sub
            classementgeneral.compterlesmanches()
            If nombreManches = 0 Then
                MsgBox(trans("PasEncoreManCla"), MsgBoxStyle.Exclamation)
            Else
                tourpartour.ShowDialog()
                grise()
            End If
        End If
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonPenalites.Click
        penalisation.ShowDialog()
        grise()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonSupprManche.Click
        Inscriptions.recenserLesClasses()
        ' This path is chosen from nombreClasses rather than from groupeClasses(1, 0), and it
        ' returns without calling grise.
        If nombreClasses = 1 Then
            nGroupe = 0
            suppression.ShowDialog()
            Exit Sub
        End If

        Dim j As Integer
        For j = 0 To 9
            If groupeClasses(j, 0) = Nothing Then
                Exit For
            End If
        Next
        Select Case j
            Case 0
                beepBeep()
                MsgBox(trans("LesClaPasValidees"))
                Exit Sub
            Case Else
                Dialogchoixclasse.ShowDialog()
                If Dialogchoixclasse.DialogResult = DialogResult.Cancel Then Exit Sub
        End Select
        classementgeneral.compterlesmanches()
        If nombreManches = 0 Then
            MsgBox(trans("PasEncoreManCla"), MsgBoxStyle.Exclamation)
        Else
            suppression.ShowDialog()
            grise()
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonResultats.Click
        ' Results always open with nGroupe reset to 0, whatever group was chosen before.
        nGroupe = 0
        resultats.ShowDialog()
        grise()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonQuitter.Click
        Me.Close()
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The DoEvents calls on both sides of the autosave let pending UI messages run. Each tick
        ' writes a log line and then saves.
        Application.DoEvents()
        LogMessages(Now & " " & trans("EnrDemTimer"))
        identitecompet.sauvegarde()
        Application.DoEvents()
    End Sub
    Private Sub principal_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires again whenever a modal dialog closes and focus returns, so the buttons
        ' are re-evaluated then too.
        grise()
    End Sub
    Private Sub principal_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' marqQuitter is set during Load when installation cannot finish, so that close skips both
        ' the guard and the save prompt.
        If marqQuitter Then Exit Sub
        ' Closing is refused while a round is being scored.
        If pointagEnCours Then
            MsgBox(trans("LePtgeManCoursClore"), MsgBoxStyle.Exclamation, trans("FermWP"))
            e.Cancel = True
            Exit Sub
        End If

        ' Yes saves and logs, No only logs, and Cancel sets e.Cancel to keep the form open.
        Select Case MsgBox(trans("VoulezVousEnrModif"), MsgBoxStyle.YesNoCancel, trans("FermWP"))

            Case MsgBoxResult.No
                LogMessages(Now & " " & trans("FinSessionSansSauv"))
            Case MsgBoxResult.Yes
                LogMessages(Now & " " & trans("EnrDemBoutonQuitter"))
                identitecompet.SauvegardeSurDemande()
                LogMessages(Now & " " & trans("FinSessionSauv"))
            Case MsgBoxResult.Cancel
                e.Cancel = True
                Exit Sub
        End Select
    End Sub
    Private Sub principal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        grise()
        ' Runs the same 10-class check as the grouping button. Here the registration form is shown
        ' modeless with Show, and the limit is logged as well.
        Inscriptions.recenserLesClasses()
        If nombreClasses > 10 Then
            MessageBox.Show(trans("WPGereMax") & " " & 10.ToString & " " & trans("classes") & "." & vbLf & vbLf &
                                trans("Retirez") & " " & nombreClasses - 10 & " " & trans("classes") & ".",
                            "WindPointage", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogMessages(Now & " " & trans("WPGereMax") & " " & 10.ToString & " " & trans("classes") & ". " &
                                trans("Retirez") & " " & nombreClasses - 10 & " " & trans("classes") & ".")
            Inscriptions.Show()
            Exit Sub
        End If
    End Sub
    Private Sub principal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control Then
            ' Ctrl+S triggers an on-demand save.
            If e.KeyCode = Keys.S Then
                identitecompet.SauvegardeSurDemande()
            End If
        End If
    End Sub
    Private Sub principal_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Leave also triggers the plain save used by the timer.
        identitecompet.sauvegarde()
    End Sub
    Private Sub principal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        optRegleChar = 0

        Dim langue As String
        ' Only the first line of lg.txt counts, cut to 4 characters, so "[fr] extra" gives "[fr]".
        ' A shorter line or a missing file gives "", which matches no language, and chargeTraduc
        ' then returns 1.
        If FileIO.FileSystem.FileExists(FileIO.SpecialDirectories.MyDocuments & "\WP-data\lg.txt") Then
            Dim SR As New IO.StreamReader(FileIO.SpecialDirectories.MyDocuments & "\WP-data\lg.txt")
            langue = SR.ReadLine
            If Len(langue) < 4 Then
                langue = ""
                MsgBox("lg.txt : must be like ""[en]"", ""[fr]"", etc.")
            Else
                langue = Microsoft.VisualBasic.Left(langue, 4)
            End If
            SR.Close()
        Else
            langue = ""
            MsgBox("lg.txt : file not found.")
        End If
        Dim langueDefaut As Integer = 1
        ' chargeTraduc returns a 1-based language column while the combo index is 0-based, hence
        ' the minus 1. Setting SelectedIndex raises SelectedIndexChanged, which rewrites lg.txt
        ' and calls chargeTraduc again.
        langueDefaut = chargeTraduc(langue)
        ToolStripComboBoxLangue.Width = 40
        For i = 0 To nbLangues - 1
            ToolStripComboBoxLangue.Items.Add("    " & tLangue(i))
        Next
        ToolStripComboBoxLangue.SelectedIndex = langueDefaut - 1

        ' The data folder is created only after lg.txt and messages.txt have been looked for in
        ' it.
        If Not FileIO.FileSystem.DirectoryExists((FileIO.SpecialDirectories.MyDocuments & "\WP-data\").ToString) Then _
            FileIO.FileSystem.CreateDirectory((FileIO.SpecialDirectories.MyDocuments & "\WP-data\").ToString)
        marqQuitter = False

        Dim keyApp As Object
        ' The program counts as installed when the default value of HKEY_CLASSES_ROOT\.wpf is
        ' "WP_race". Or evaluates both sides, but valApp stays "" when the key is missing, so the
        ' comparison still works.
        keyApp = My.Computer.Registry.ClassesRoot.OpenSubKey(".wpf")
        Dim valApp As String = ""
        If keyApp IsNot Nothing Then
            valApp = My.Computer.Registry.ClassesRoot.OpenSubKey(".wpf").GetValue("").ToString
        End If
        If keyApp Is Nothing Or Not valApp = "WP_race" Then
            ' Writing under HKEY_CLASSES_ROOT needs administrator rights. Without them the form is
            ' flagged to close in Shown.
            If JeSuisAdmin() Then
                InstalleIcone()
                If marqInstallOK Then
                    MsgBox(trans("InstallWPOK"))
                Else
                    MsgBox(trans("InstallWPNon"))
                End If
            Else
                MsgBox(trans("PourTermInstallAdmin"))
                marqQuitter = True
            End If
        End If

        ' Timer1 drives the periodic autosave handled above.
        Timer1.Start()
        Timer2.Start()

        Threading.Thread.Sleep(0)
        grise()
        ' The date picker of the competition form is set to today before any command-line file is
        ' loaded.
        identitecompet.DateTimePicker1.Value = Now
        chargefichier()

        ' The menu check mirrors the saved setting. Setting Checked raises CheckedChanged, which
        ' writes the same value back.
        If My.Settings.LanceAutoApp = True Then
            LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.Checked = True
        Else
            LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.Checked = False
        End If

        AdapteEcran()
    End Sub
    Function JeSuisAdmin() As Boolean
        ' The result depends on whether the current Windows token holds the built-in
        ' Administrators role.
        Dim wi As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent()
        Dim wp As Security.Principal.WindowsPrincipal = New Security.Principal.WindowsPrincipal(wi)

        If wp.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
            Return True
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the text before the first tab and removes it and the tab from lin, which is ByRef.
    ''' For "a&lt;tab&gt;b" the first call returns "a" and leaves "b", the next returns "b" and
    ''' leaves "", and the next returns "%". An empty field between two tabs returns "", not "%".
    ''' </summary>
    Public Function messSui(ByRef lin As String) As String
        ' [Cle => zone][tex => zone],[Cle => zone][tex => zone],...,[Cle => zone][tex => zone].
        If lin = "" Then Return "%"
        Dim p As Integer
        p = InStr(lin, Chr(9), CompareMethod.Text)
        If p = 0 Then
            messSui = lin
            lin = ""
            Exit Function
        End If
        messSui = Microsoft.VisualBasic.Left(lin, p - 1)
        lin = Microsoft.VisualBasic.Right(lin, Len(lin) - p)
    End Function

    Sub chargefichier()
        ' Arguments are joined with one space after each, so a path split at a space is rebuilt.
        ' The args "C:\My" and "race.wpf" give "C:\My race.wpf " with a trailing space.
        If My.Application.CommandLineArgs.ToString <> "" Then
            Dim c0 As String = ""
            For c = 0 To My.Application.CommandLineArgs.Count - 1
                c0 = c0 & My.Application.CommandLineArgs.Item(c).ToString & " "
            Next
            If c0 <> "" Then
                identitecompet.chargerfichier(c0)
            End If
        End If
    End Sub
    Sub grise()
        Dim verifPresence As Boolean = False
        compterLesNoms()
        ' verifPresence becomes True if any pointageManche(0, i, k) is filled for i 0 to 19 and k
        ' 0 to 9. Exit For leaves only the inner loop, but once set the flag stays True.
        For k = 0 To 9 '      provisoire
            For i = 0 To 19
                If pointageManche(0, i, k) <> Nothing Then
                    verifPresence = True
                    Exit For
                End If
            Next
        Next

        ' Registration stays disabled until the competition has a town.
        If laCompet.ville = "" Then
            BoutonInscriptions.Enabled = False
        Else
            BoutonInscriptions.Enabled = True
        End If

        If nbInscrits = 0 Then
            BoutonGrouperClasses.Enabled = False
            BoutonPenalites.Enabled = False
        Else
            BoutonGrouperClasses.Enabled = True
            BoutonPenalites.Enabled = True
        End If
        ' Start places can be drawn only once group slot 0 is filled.
        If groupeClasses(0, 0) = Nothing Then
            BoutonPlacesDepart.Enabled = False
        Else
            BoutonPlacesDepart.Enabled = True
        End If

        ' Scoring is enabled only when the inscrits entry at (8, 1) is filled.
        If inscrits(8, 1) = Nothing Then
            BoutonPointage.Enabled = False
        Else
            BoutonPointage.Enabled = True
        End If

        ' The sheet, lap view, round deletion and results all need at least one scored entry found
        ' above.
        If verifPresence = False Then
            BoutonFeuil100.Enabled = False
            BoutonParTour.Enabled = False
            BoutonSupprManche.Enabled = False
            BoutonResultats.Enabled = False
        Else
            BoutonFeuil100.Enabled = True
            BoutonParTour.Enabled = True
            BoutonSupprManche.Enabled = True
            BoutonResultats.Enabled = True
        End If

        Protbelvinia()
    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonPlacesDepart.Click
        ' The draw runs directly, with no dialog, and the buttons are refreshed afterwards.
        tirageausort.TirageAuSort()
        grise()
    End Sub
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        visualisation.ShowDialog()
    End Sub
    Private Sub InstalleIcone()
        ' The two Try blocks are independent, so a failure in the first still lets the program
        ' shortcut be created. Either failure logs a line and clears marqInstallOK.
        Dim objShell As New WshShell
        Dim chaine As String
        Dim strDesktop As String
        Dim objShortcut As WshShortcut
        Dim s As IO.StreamWriter
        Dim mesDocuments As String

        strDesktop = objShell.SpecialFolders("Desktop")
        mesDocuments = FileIO.SpecialDirectories.MyDocuments & "\WP-data\"
        marqInstallOK = True

        Try

            ' .wpf files open with this executable, while .wpt and .wpe open in Notepad.
            Association(".wpf", "WP_race", Application.ExecutablePath)
            Application.DoEvents()
            Association(".wpt", "WP_mess", "c:\windows\notepad.exe")
            Application.DoEvents()
            Association(".wpe", "WP_exch", "c:\windows\notepad.exe")
            Application.DoEvents()

            ' A desktop shortcut points to the data folder and uses the red icon from the startup
            ' folder.
            objShortcut = objShell.CreateShortcut(strDesktop & "\WP-data.lnk")
            objShortcut.TargetPath = mesDocuments
            objShortcut.IconLocation = Application.StartupPath & "/wpcharicorouge.ico"
            objShortcut.Save()

            ' An existing desktop.ini is reset to normal attributes before it is overwritten,
            ' because its hidden and system flags would block the StreamWriter.
            If FileIO.FileSystem.FileExists(mesDocuments & "desktop.ini").ToString Then
                SetAttr(mesDocuments & "desktop.ini", vbNormal)
            End If
            s = New IO.StreamWriter(mesDocuments & "desktop.ini")
            s.WriteLine("[.ShellClassInfo]")
            s.WriteLine("IconFile=" & Application.StartupPath & "/wpcharicorouge.ico")
            s.WriteLine("IconIndex=0")
            s.WriteLine("ConfirmFileOp=0")
            s.WriteLine("InfoTip=" & trans("Dossier") & " WP-data")
            s.Close()

            ' Explorer applies the desktop.ini of a folder only when the folder has the System
            ' attribute. The ini itself is marked hidden and system.
            SetAttr(mesDocuments, vbSystem)
            SetAttr(mesDocuments & "desktop.ini", vbHidden + vbSystem)

        Catch

            LogMessages(Now & " " & trans("EchecInstalRaccRepWP"))
            marqInstallOK = False

        End Try

        Try


            chaine = strDesktop & "\WindPointage.lnk"

            objShortcut = objShell.CreateShortcut(chaine)
            objShortcut.TargetPath = Application.ExecutablePath
            objShortcut.IconLocation = Application.StartupPath & "/wpcharico.ico"
            objShortcut.Save()

        Catch

            LogMessages(Now & " " & trans("EchecInstalRaccExeWP"))
            marqInstallOK = False

        End Try

    End Sub
    Sub Association(ByVal ext As String, ByVal nomExt As String, ByVal FileName As String)

        ' On Error Resume Next skips any failing registry call silently, so errors here never
        ' reach the Catch in InstalleIcone.
        On Error Resume Next


        Dim KeyName As String
        Dim KeyValue As String

        KeyName = ext

        KeyValue = nomExt
        My.Computer.Registry.ClassesRoot.CreateSubKey(KeyName)
        ' The extension key's default value names the class, for example .wpf to WP_race. The
        ' class key then holds the icon, the default verb and the command.
        My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\" & KeyName, "", KeyValue, RegistryValueKind.String)

        KeyName = nomExt & "\DefaultIcon"
        KeyValue = Chr(34) & Application.StartupPath & "\wpcharico.ico" & Chr(34)
        My.Computer.Registry.ClassesRoot.CreateSubKey(KeyName)
        My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\" & KeyName, "", KeyValue, RegistryValueKind.String)

        KeyName = nomExt & "\shell" 'ouverture auto du fichier pointage.wpf par simple clic
        KeyValue = "open"
        My.Computer.Registry.ClassesRoot.CreateSubKey(KeyName)
        My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\" & KeyName, "", KeyValue, RegistryValueKind.String)

        KeyName = nomExt & "\shell\open\command"
        ' Gives "c:\windows\notepad.exe" "%1" for .wpt. Windows replaces %1 with the path of the
        ' file being opened. No CreateSubKey is needed here, since Registry.SetValue creates
        ' missing keys.
        KeyValue = Chr(34) & FileName & Chr(34) & " " & Chr(34) & "%1" & Chr(34)
        My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\" & KeyName, "", KeyValue, RegistryValueKind.String)


    End Sub

    Private Sub IconeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ÀProposToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ÀProposToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

    Private Sub PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem_Click(
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem.Click
        Dialogpersotouches.ShowDialog()
    End Sub

    Private Sub LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.CheckedChanged
        If LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.Checked Then
            My.Settings.LanceAutoApp = True
        Else
            My.Settings.LanceAutoApp = False
        End If

    End Sub

    Private Sub principal_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Closing happens in Shown, after the form is displayed. FormClosing then returns at once
        ' because marqQuitter is True.
        If marqQuitter Then Me.Close()
    End Sub

    ''' <summary>
    ''' Reads messages.txt as tab-separated columns. The header row lists the languages, and each
    ''' later row holds a key followed by one text per language. Returns the 1-based column of
    ''' langue, or 1 if no column matches.
    ''' </summary>
    Private Function chargeTraduc(ByVal langue As String) As Integer
        Dim i, j, k, lng As Integer
        Dim c, s As String
        Dim temp As MessMulti
        nbMess = 0

        If FileIO.FileSystem.FileExists(FileIO.SpecialDirectories.MyDocuments & "\WP-data\messages.txt") Then
            Dim SR As New IO.StreamReader(FileIO.SpecialDirectories.MyDocuments & "\WP-data\messages.txt", System.Text.Encoding.Default)
            'on charge les langues
            c = SR.ReadLine
            lng = 1
            ' Field 0 of the header is skipped, and fields 1 and up fill tLangue from index 0. For
            ' "key<tab>[en]<tab>[fr]" the loop stops at i = 3, so nbLangues is 2. With 21 or more
            ' fields it ends at i = 21 and nbLangues is 20.
            For i = 0 To 20
                s = messSui(c)
                If s = "%" Then Exit For
                If i > 0 Then tLangue(i - 1) = s
                If i > 0 And s = langue Then
                    lng = i
                End If
            Next
            nbLangues = i - 1
            'charge les messages dans tMess
            Do
                c = SR.ReadLine
                ' The first blank line, or the end of the file, ends the message list.
                If c = "" Then Exit Do
                tMess(nbMess).cle = messSui(c)
                tMess(nbMess).tex = ""

                ' The first language's text is the default and is replaced by the chosen column
                ' only when that column is non-empty. With lng = 2, the row
                ' "Quitter<tab>Quit<tab>" keeps "Quit".
                For i = 1 To lng
                    s = messSui(c)
                    If s = "%" Then Exit For
                    If i = 1 Then
                        tMess(nbMess).tex = s
                    End If
                    If i = lng And s > "" Then
                        tMess(nbMess).tex = s
                    End If
                Next i
                nbMess = nbMess + 1

            Loop
            SR.Close()
        Else
            MsgBox("messages.txt : file not found. No translation available")
        End If

        ' Insertion sort: each key that is smaller than the one before it is swapped backwards
        ' until it is in order, so tMess ends up sorted by cle. Equal keys are reported to the
        ' user, not merged. Keys compare case-sensitively, as trans matches them.
        For i = 1 To nbMess - 1
            ' k below 0 means this key sorts before the previous one under binary comparison.
            k = StrComp(tMess(i).cle, tMess(i - 1).cle, CompareMethod.Binary)
            If k < 0 Then
                'un erreur : l'ordre est faux
                For j = i To 1 Step -1
                    temp = tMess(j - 1)
                    tMess(j - 1) = tMess(j)
                    tMess(j) = temp
                    ' At j = 1 the entry has reached index 0, and there is no j - 2 to compare.
                    If j = 1 Then Exit For
                    k = StrComp(tMess(j - 2).cle, tMess(j - 1).cle, CompareMethod.Binary)
                    If k = 0 Then
                        'deux messages avec la même cle
                        MsgBox("messages.txt has two identical keys: " & tMess(j - 1).cle)
                    End If
                    ' The stop test uses CompareMethod.Text, which ignores case, unlike the binary
                    ' comparisons above.
                    k = StrComp(tMess(j - 2).cle, tMess(j - 1).cle, CompareMethod.Text)
                    If k < 0 Then
                        'est revenu dans l'ordre
                        Exit For
                    End If
                Next
            ElseIf k = 0 Then
                'deux messages avec la même cle
                MsgBox("messages.txt has two identical keys: " & tMess(i).cle)
            End If
        Next

        ÀProposToolStripMenuItem.Text = trans("AProposDe") & " WindPointage"
        ' Captions are reset on every call, so switching language relabels the menu, buttons and
        ' tooltips at once.
        Me.Text = trans("MenuPrin") & " - " & "WindPointage"
        PréférencesToolStripMenuItem.Text = trans("Preferences")
        LancementAutomatiqueDesApplicationsLorsDesExportsToolStripMenuItem.Text = trans("LancementAutoApp")
        PersonaliserLesTouchesDuPavéNumériqueToolStripMenuItem.Text = trans("PersonnalisTouPave")
        Button16.Text = trans("Reseau")
        BoutonFicWP.Text = trans("FichierCompet")
        BoutonInscriptions.Text = trans("Inscriptions")
        BoutonGrouperClasses.Text = trans("GrouperCla")
        BoutonPlacesDepart.Text = trans("PlacesDepart")
        BoutonPointage.Text = trans("Pointage")
        BoutonFeuil100.Text = trans("Feuil100")
        BoutonParTour.Text = trans("TourParTour")
        BoutonPenalites.Text = trans("Penalites")
        BoutonSupprManche.Text = trans("SupprUneMan")
        BoutonResultats.Text = trans("Resultats")
        BoutonQuitter.Text = trans("Quitter")
        Label2.Text = trans("PtgeEtClaCompChar")
        Label3.Text = trans("ConfReglesFISLY")
        ToolTip1.SetToolTip(BoutonFicWP, trans("EnrOuvNomCompet"))
        ToolTip1.SetToolTip(BoutonInscriptions, trans("ListInscrEdit"))
        ToolTip1.SetToolTip(BoutonGrouperClasses, trans("DefDifClassEns"))
        ToolTip1.SetToolTip(BoutonPlacesDepart, trans("TirerSortPlDep"))
        ToolTip1.SetToolTip(BoutonPointage, trans("PointerMan"))
        ToolTip1.SetToolTip(BoutonFeuil100, trans("ControlerCorrecPtge"))
        ToolTip1.SetToolTip(BoutonParTour, trans("AffPointParTour"))
        ToolTip1.SetToolTip(BoutonPenalites, trans("GererPenal"))
        ToolTip1.SetToolTip(BoutonSupprManche, trans("SupprUneMan"))
        ToolTip1.SetToolTip(BoutonResultats, trans("EditImprExpClassts"))
        ToolTip1.SetToolTip(BoutonQuitter, trans("FermWP"))
        ToolTip1.SetToolTip(Button16, trans("VisualPtgeAutreOrdi"))

        ' Load uses this value to select the matching combo entry.
        Return lng
    End Function

    Private Sub ToolStripComboBoxLangue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBoxLangue.SelectedIndexChanged
        Dim langue As String
        ' The combo index is 0-based, like tLangue, so it maps straight to the language code.
        langue = tLangue(ToolStripComboBoxLangue.SelectedIndex)

        If FileIO.FileSystem.FileExists(FileIO.SpecialDirectories.MyDocuments & "\WP-data\lg.txt") Then
            ' lg.txt is rewritten only when it already exists, so the choice is not kept if the
            ' file is missing.
            Dim SW As New IO.StreamWriter(FileIO.SpecialDirectories.MyDocuments & "\WP-data\lg.txt")
            SW.WriteLine(langue)
            SW.Close()
        Else
            MsgBox("lg.txt : file not found.")
        End If
        ' Reloading rebuilds tMess and relabels the form, and Refresh repaints it with the new
        ' captions.
        chargeTraduc(langue)
        Refresh()
        BoutonFicWP.Focus()

    End Sub
End Class
