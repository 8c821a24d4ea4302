Imports System.Runtime.InteropServices

Module declarations
    ''' <summary>
    ''' The Ansi declaration with the "A" alias marshals the string arguments as single-byte ANSI
    ''' text.
    ''' </summary>
    Public Declare Ansi Function RegCreateKey Lib "advapi32.dll" Alias "RegCreateKeyA" _
        (ByVal hkey As Long, ByVal lpszSubKey As _
        String, ByRef lphKey As Long) As Long

    '  Declaration pour écrire dans la base de registre
    Public Declare Ansi Function RegSetValue Lib "advapi32.dll" Alias "RegSetValueA" _
        (ByVal hkey As Long, ByVal lpszSubKey As _
        String, ByVal fdwType As Long, ByVal lpszValue As String, ByVal _
        dwLength As Long) As Long

    Public Const HKEY_CLASSES_ROOT As Long = &H80000000
    Public Const HKEY_LOCAL_MACHINE As Long = &H80000002
    Public Const MAX_PATH As Long = 256
    Public Const REG_SZ As Long = 1

    '"laCompet" définit les données de la compétition "STRUCTURE DE DONNEES.
    '     date1, date2 sont les date de début et de fin de la compétition
    '     nom est le nom de la compétition
    '     titre est le complément du nom s'il y en a un
    '     ville, club sont la ville et le club organisateurs
    '     classes et catégories indiquent le ou les classes et catégories. Aujourd'hui seul les classes sont pris en compte.
    <Serializable()> _
    Public Structure competition
        Dim date1 As Date
        Dim date2 As Date
        Dim nom As String
        Dim titre As String
        Dim ville As String
        Dim club As String
        Dim classes As String
        Dim categories As String
    End Structure
    ''' <summary>
    ''' Competition data shared by every form. The structure is Serializable so it can be written
    ''' and read as a whole.
    ''' </summary>
    Public laCompet As competition

    Public Const MILLESIME As Integer = 2018
    Public Const WP_VERSION As String = "WINDPOINTAGE multilingue Jean DUPONT - 2018 - Rev. Paul DURAND"
    Public Const NM_LG As Integer = 20  ' Pour les noms et prénoms
    Public Const NM_MESS As Integer = 1000 ' Pour les messages multilingues
    ''' <summary>
    ''' Sets the first dimension of pointageManche: passage rows run from 0 to 3999.
    ''' </summary>
    Public Const NM_PASSAGES As Integer = 4000 ' capacité maxi d'une manche de course pour l'enregistrement des tours. C'est aussi la dimension la plus élevée de tab
    Public Const NM_INSCRITS As Integer = 250 ' Contient la liste des inscrits à la course
    Public Const NM_CLASSES As Integer = 10 ' Nb maxi de classes dans un groupe \ bloc
    Public Const NM_GROUPES As Integer = 10 ' Nombre maxi de groupes
    Public Const NM_CATEG As Integer = 10
    Public Const NM_MANCHES As Integer = 20
    '
    Public nbMess As Integer    'Nb de messages de la base notamment en Français
    Public nbLangues As Integer ' Nb de langues
    ''' <summary>
    ''' Holds message slots 0 to 999. trans reads entries from 0 to nbMess inclusive.
    ''' </summary>
    Public tMess(NM_MESS - 1) As MessMulti ' Contient les messages en toutes les langues
    Public tLangue(NM_LG - 1) As String 'Contient les noms des langues chargés de la base des messages
    ' explication de " Public inscrits(NM_CLASSES, NM_INSCRITS) As String" la structure de données:
    '               1ière dimension zone 1 (indice 0): n° d'inscription sur la ligne de départ
    '                                 zone 2 (indice 1): Nom
    '                                 zone 3 (indice 2): Prénom
    '                                 zone 4 (indice 3): Classe
    '                                 zone 5 (indice 4): Classification
    '                                 zone 6 (indice 5): N° de voile
    '                                 zone 7 (indice 6): Club
    '                                 zone 8 (indice 7): Points de pénalité de la dernière manche
    '                                 zone 9 (indice 8): Place à l'arrivée de la dernière manche
    '                                 zone 10 (indice 9): Licence FFV ou transpondeur
    '               2ième dimension: contient l'enregistrement de chaque  inscrit.
    Public inscrits(NM_CLASSES, NM_INSCRITS) As String
    Public nbInscrits As Integer    ' nombre de concurrents inscrits, calculé
    Public nombreAClasser As Integer    ' nombre de concurrent à classer pour le tirage et l'affichage --- A SUPPRIMER
    ' explications de "  Public pointageManche(NM_PASSAGES, NM_MANCHES, NM_CLASSES) As String"
    '   pointageManche(x,y,z) : x indique la position du pointage, y indique la manche(groupe) et z la classe
    '    Structure du tableau:
    '               Zone 1(indice x=0): Rangée 1er
    '                -la classe n'est pas renseigné ici sauf arrivée à 0 sur la ligne de départ
    '                 ou classe non partante si le "pointage" est supérieur  à 3999
    '               Zone 2 (indice 1): N° du voile
    '               Zone 3 (indice 2): Indicatif de tour (lettre du tour)
    '               Zone 4 (indice 3): Heure de pointage
    '               Zone 5 (indice 4): Temps sur le tour
    '               Zone 6 (indice 5): Temps depuis le départ
    '               Zone 7 (indice 6): Pénalité
    Public pointageManche(NM_PASSAGES - 1, NM_MANCHES - 1, NM_CLASSES - 1) As String
    Public nombreManches As Integer 'Nombre de manches pour la groupe en cours de classement - Calculée automatiquement en lisant la matrice point
    Public classeManche(NM_INSCRITS) As Integer                     ' Classe des inscrits
    Public nManche As Integer
    Public nGroupe As Integer
    Public numCategorie As Integer
    Public nombreCategories As Integer
    Public nombreClasses As Integer
    Public categorie As String
    Public numPageFeuille100 As Integer
    Public categorieAClasser As String
    Public classeAClasser As String
    '
    ' structure temporaire utilisée la tableau compteTours
    ' compteTours(x,y) x indique le n° du voile et y contient le nombre de tour du concurrent
    ' cette structure remplace la structure de donnée ancienne: tours(x,y,z)
    Public compteTours(NM_INSCRITS, NM_MANCHES - 1) As Integer
    Public lettre As String ' lettre correspondant à un tour
    Public triClasses(NM_INSCRITS) As String ' Classes pour classer résultats
    Public listClasses(NM_INSCRITS) As String
    Public listCategories(NM_INSCRITS, 1) As String
    ''' <summary>
    ''' Indexed as (group, class slot). The code only reads slots 0 to 9, and a group ends at its
    ''' first empty slot.
    ''' </summary>
    Public groupeClasses(NM_GROUPES, NM_CLASSES) As String
    Public pointagEnCours As Boolean
    Public selectionClasses(NM_CLASSES) As String
    Public selectionCategories(NM_CATEG) As String
    '
    'Ces variables entières sont utilisées par la fenêtre modale "Dialog zibo" qui lui
    ' permet de les retourner en mode "global"
    Public mois As String
    Public an As String
    Public jour As String
    Public tirageOK As Boolean
    Public marqQuitter As Boolean
    Public marqProclam As Boolean
    Public optRegleChar As Integer 'sert à choisir la politique du caractères par défaut
    'nom du fichier seul sans le chemin d'accès
    Public NomFichierSeul As String
    'nom de fichier avec détail du cheminement complet depuis la racine
    Public DetailNomFichier As String

    Structure MessMulti
        Dim cle As String
        Dim tex As String
    End Structure
    ''' <summary>
    ''' Returns the text of the first entry whose key matches, so a duplicate key later in the table
    ''' is never reached. An empty text, or a key that is not found, returns the key itself, so
    ''' callers always get something to display.
    ''' </summary>
    Public Function trans(ByVal cle As String) As String
        For i As Integer = 0 To nbMess
            If tMess(i).cle = cle Then
                trans = tMess(i).tex
                If trans = "" Then trans = cle
                Return trans
            End If
        Next
        Return cle
    End Function

    ''' <summary>
    ''' Field indices into the first dimension of inscrits. VoileVersReference uses the literal 3,
    ''' which is C_CLASSE.
    ''' </summary>
    Public Const C_REF As Integer = 0
    Public Const C_NOM As Integer = 1
    Public Const C_PRENOM As Integer = 2
    Public Const C_CLASSE As Integer = 3
    Public Const C_CATEG As Integer = 4
    Public Const C_NUM_CHAR As Integer = 5
    Public Const C_CLUB As Integer = 6
    Public Const C_PENAL As Integer = 7
    Public Const C_PL_DEP As Integer = 8
    Public Const C_TRANSPON As Integer = 9
    '
    Public Const TM_PLACE As Integer = 3
    Public Const TM_NOM As Integer = 28
    Public Const TM_NUM As Integer = 6
    '
    Public Const TM_PLACES = 24
    Public Const TM_POINTS = 3
    Public Const TM_POINTS_G As Integer = 6
    Public Const TM_CLASSE = 9
    Public Const TM_CLASSE_G = 15
    Public Const TM_CATEG = 9
    Public Const TM_CATEG_G = 15
    Public Const TM_CLUB = 20
    Public Const TM_CLUB_G As Integer = 30
    '
    Public Const TM_TOTAL = 5
    Public Const TM_PENAL = 3
    Public Const TM_PENAL_G = 6
    '
    Public Const TM_TOURS = 7
    '
    Public Const COEF_G = 9
    Public Const COEF_GG = 11
    '
    Public Function beepBeep() As String
        Dim temp As Single = 0
        While temp <= 1
            Beep()
            System.Threading.Thread.Sleep(200)
            temp = temp + 1
        End While

        beepBeep = ""

    End Function
    ''' <summary>
    ''' Pads one-digit values to two characters, for example "7" becomes "07" and "12" stays "12".
    ''' Text that is not numeric makes CInt throw.
    ''' </summary>
    Public Function ajoutZero(ByVal nb As String) As String
        If CInt(nb) < 10 Then nb = "0" & nb
        ajoutZero = nb

    End Function
    ''' <summary>
    ''' Both functions return the primary screen working area, which excludes the taskbar, as a
    ''' string.
    ''' </summary>
    Public Function ResolutionAffichageHauteur() As String
        ResolutionAffichageHauteur = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height.ToString()
    End Function
    Public Function ResolutionAffichageLargeur() As String
        ResolutionAffichageLargeur = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width.ToString()
    End Function
    ''' <summary>
    ''' Below 800 px the forms follow the screen height. For example, a 768 px working area gives
    ''' Inscriptions a height of 692, its grid 500 and the results grid 616. The results form width
    ''' reuses NM_MESS, so changing the message capacity also resizes that form.
    ''' </summary>
    Public Sub AdapteEcran()
        Dim scnHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        If scnHeight < 800 Then ' on ajuste la taille de l'écran pour une résolution de 640 X 480
            Inscriptions.Size = New System.Drawing.Size(932, scnHeight - 76)

            Inscriptions.DataGridView1.Size = New System.Drawing.Size(880, scnHeight - 268)
            resultats.Size = New System.Drawing.Size(NM_MESS, scnHeight - 76)
            resultats.DataGridViewResultats.Size = New System.Drawing.Size(824, scnHeight - 152)
            resultats.GroupBoxManches.Location = New System.Drawing.Point(848, 106)
        Else ' Hauteur 800 ou supérieure
            Inscriptions.Size = New System.Drawing.Size(932, 724)

            Inscriptions.DataGridView1.Size = New System.Drawing.Size(880, 532)

            resultats.Size = New System.Drawing.Size(NM_MESS, 724)
            resultats.DataGridViewResultats.Size = New System.Drawing.Size(824, 648)
            resultats.GroupBoxManches.Location = New System.Drawing.Point(848, 106)
        End If
    End Sub

    ''' <summary>
    ''' Matches the Name property of each open form, not its caption.
    ''' </summary>
    Public Function FormOuverte(ByVal fenetre As String) As Boolean
        ' permet de savoir si une fenêtre de nom "fenetre" est ouverte
        For Each fm As Form In My.Application.OpenForms
            If fm.Name = fenetre Then
                FormOuverte = True
                Exit Function
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Row 0 is skipped. Returns the number of filled rows before the first empty name, for example
    ''' 12 when rows 1 to 12 are filled and row 13 is empty. Returns -1 when no row from 1 to 250 is
    ''' empty.
    ''' </summary>
    Public Function CompteInscrits() As Integer
        Dim i As Integer
        For i = 1 To inscrits.GetUpperBound(1)
            If inscrits(C_NOM, i) = Nothing Then
                Return (i - 1)
            End If
        Next
        Return (-1)
    End Function

    ''' <summary>
    ''' The parameter is a group index into groupeClasses. Unlike CompteInscrits, this scans every
    ''' row and does not stop at the first gap.
    ''' </summary>
    Public Function CompteInscritsUneClasse(ByVal ClasseCherche As Integer) As Integer
        ' retourne le nombre de concurrent appartenant à la classe ou au groupe passé en paramètre "ClasseCherche"
        Dim i, j, nb As Integer
        nb = 0

        For i = 1 To inscrits.GetUpperBound(1)
            If inscrits(C_NOM, i) <> "" Then
                For j = 0 To 9 ' nombre maxi de classes compatibles dans un groupe pour un tour mixte
                    If inscrits(C_CLASSE, i) = groupeClasses(ClasseCherche, j) Then
                        nb = nb + 1
                        Exit For
                    End If
                Next
            End If
        Next
        Return nb
    End Function


    ''' <summary>
    ''' Races are taken as contiguous from 0, and a race exists when its passage row 0 is filled.
    ''' Returns 20 when every race is filled.
    ''' </summary>
    Public Function CompteManches(ByVal classe As Integer) As Integer
        Dim i As Integer

        For i = 0 To NM_MANCHES - 1
            If pointageManche(0, i, classe) = Nothing Then Return i
        Next
        Return NM_MANCHES

    End Function

    ''' <summary>
    ''' Counts contiguous passages from row 0, up to 4000. DoEvents runs on every row, so other
    ''' event handlers can run, and change pointageManche, while the count is going on.
    ''' </summary>
    Public Function nbPointagesSurManche(ByVal Manche As Integer, ByVal Classe As Integer) As Integer
        ' retourne le nombre de pointages sur une manche
        Dim i As Integer
        i = 0

        While i <= NM_PASSAGES - 1
            System.Windows.Forms.Application.DoEvents()
            If pointageManche(i, Manche, Classe) = Nothing Then Exit While
            i = i + 1
        End While

        Return i

    End Function

    ''' <summary>
    ''' A match needs both the sail number and a class from the given group, so the same sail number
    ''' can appear in different groups. The first matching row from 1 to 250 wins.
    ''' </summary>
    Public Function VoileVersReference(ByVal Voile As String, ByVal Classe As Integer) As Integer
        ' retourne le n° de la ligne où se trouve le voile passé en argument
        ' retourne -1 si le voile n'est pas trouvé
        Dim a, i As Integer
        a = 1
        While a <= NM_INSCRITS
            If inscrits(C_NUM_CHAR, a) = Voile Then
                If inscrits(3, a) = groupeClasses(Classe, 0) Or inscrits(3, a) = groupeClasses(Classe, 1) Or
                    inscrits(3, a) = groupeClasses(Classe, 2) Or inscrits(3, a) = groupeClasses(Classe, 3) Or inscrits(3, a) = groupeClasses(Classe, 4) _
                    Or inscrits(3, a) = groupeClasses(Classe, 5) Or inscrits(3, a) = groupeClasses(Classe, 6) Or inscrits(3, a) = groupeClasses(Classe, 7) _
                    Or inscrits(3, a) = groupeClasses(Classe, 8) Or inscrits(3, a) = groupeClasses(Classe, 9) Then
                    Return a

                End If

            End If
            Application.DoEvents()
            a = a + 1
        End While
        Return -1

    End Function


    ''' <summary>
    ''' Joins the classes with two spaces and stops at the first empty slot. For example, a group
    ''' holding "A", "B" and then an empty slot gives "A  B".
    ''' </summary>
    Public Function listeClasses(ByVal NumeroDeGroupe As Integer) As String
        'Pour une énumération de syntaxe "énum.énum.énum.énum.énum..." 
        Dim i As Integer
        listeClasses = groupeClasses(NumeroDeGroupe, 0)
        i = 1
        While i <= 9
            If groupeClasses(NumeroDeGroupe, i) = Nothing Then Exit While
            listeClasses = listeClasses & "  " & groupeClasses(NumeroDeGroupe, i)
            i = i + 1
        End While
        Return listeClasses

    End Function


    ''' <summary>
    ''' Compares the argument with single cells, checking slot 0 of every group before slot 1. The
    ''' first group holding an equal cell wins, and -1 means no group holds it.
    ''' </summary>
    Public Function NumeroDeGroupe(ByVal listeClasses As String) As Integer
        ' fonction qui retourne le n° de groupe associé à un groupe de classes à partir d'une chaine du type:
        ' "classe1.classe2. etc..."
        Dim j, i As Integer
        i = 0
        While (i <= 9)
            j = 0
            While j <= 9
                If groupeClasses(j, i) = listeClasses Then  'ou à la place on met Split()(o)
                    Return j ' retourne le numéro du groupe concerné
                End If
                j = j + 1
            End While
            i = i + 1
        End While
        Return -1

    End Function

    Public Sub MessageCapacitéPointage()

        ' The message box is shown first, then the log line is written with the current time and
        ' the capacity.
        MsgBox(trans("LeNbMaxPtgeManEst") & " " & NM_PASSAGES, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "WindPointage")
        SeparateurLog()
        LogMessages(Now & "  " & NM_PASSAGES & " " & trans("passages") _
                    & ". " & trans("LeNbMaxPtgeManAtteint"))
    End Sub
End Module
