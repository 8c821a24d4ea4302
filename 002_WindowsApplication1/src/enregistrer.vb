Option Compare Text
Module enregistrer
    '########################  programme fabrique deux fichiers contenant les inscrits :
    '                          le premier avec un rang par manche
    '                          le second avec un rang par inscrit ####################
    Public Sub sauveinscritstxt(ByVal nomfichier As String)
        ' Runs before nbInscrits is written into the header and used as the entrant count in the
        ' loop below.
        listesinscrits.compterLesNoms()
        Dim Ficheinscrits As System.IO.StreamWriter
        Ficheinscrits = New System.IO.StreamWriter(nomfichier + ".wp1", False, System.Text.Encoding.Default)
        ' Header fields are city, date, time, name, title, club and entrant count. The importer
        ' reads the count from field 6 to know how many entrant lines follow, so this field order
        ' must not change.
        Ficheinscrits.WriteLine(laCompet.ville + Chr(9) + Today + Chr(9) + TimeOfDay + Chr(9) + laCompet.nom + Chr(9) + laCompet.titre + Chr(9) + laCompet.club + Chr(9) + CStr(nbInscrits))
        Dim nombreGroupes As Integer
        nombreGroupes = 0
        ' Counts groups up to the first one whose first class is empty. There are at most 10,
        ' because the loop stops once the count reaches 10.
        Do
            If groupeClasses(nombreGroupes, 0) = Nothing Then Exit Do
            nombreGroupes = nombreGroupes + 1
        Loop While nombreGroupes <= 9
        Dim telGroupeClasse(9) As String
        For j = 0 To nombreGroupes - 1
            Dim leGroupe As String = Nothing
            Dim i As Integer = 0
            ' Each group follows the same rule: its classes end at the first empty slot, with at
            ' most 10.
            Do
                If groupeClasses(j, i) = Nothing Then Exit Do
                i = i + 1
            Loop While i <= 9
            For nc = 0 To i - 1
                leGroupe = leGroupe + "," + groupeClasses(j, nc)
            Next
            ' The join puts a comma before every class, so the leading one is dropped. Classes A
            ' and B give ",A,B", then "A,B".
            leGroupe = leGroupe.TrimStart(",")
            telGroupeClasse(j) = leGroupe
        Next
        Dim telGroupeStr As String = Nothing
        For m = 0 To nombreGroupes - 1
            ' Groups are tab-separated, and a tab also follows the last one. On import, that
            ' trailing tab gives an empty group string. The empty-slot tests treat it as Nothing,
            ' because VB string comparison counts Nothing and "" as equal.
            telGroupeStr = telGroupeStr + telGroupeClasse(m) + Chr(9)
        Next m
        Ficheinscrits.WriteLine(telGroupeStr)
        ' Entrants are indexed from 1. Each line carries exactly columns 0 to 9, and the importer
        ' splits them back by position.
        For nb = 1 To nbInscrits
            Ficheinscrits.WriteLine(inscrits(0, nb) + Chr(9) + inscrits(1, nb) + Chr(9) + inscrits(2, nb) + Chr(9) + inscrits(3, nb) + Chr(9) + inscrits(4, nb) + Chr(9) + inscrits(5, nb) + Chr(9) + inscrits(6, nb) + Chr(9) + inscrits(7, nb) + Chr(9) + inscrits(8, nb) + Chr(9) + inscrits(9, nb))
        Next
        Ficheinscrits.Close()
    End Sub
    Public Sub sauvemanchestxt(ByVal nomfichier As String)
        Dim Fichemanches As System.IO.StreamWriter
        Fichemanches = New System.IO.StreamWriter(nomfichier + ".wp2", False, System.Text.Encoding.Default)
        Fichemanches.WriteLine(laCompet.ville + Chr(9) + Today + Chr(9) + TimeOfDay + Chr(9) + laCompet.nom + Chr(9) + laCompet.titre + Chr(9) + laCompet.club + Chr(9) + CStr(nbInscrits))
        '\0Identification des groupes 
        '\1cherche le nombre de groupes:
        Dim nombreGroupes As Integer
        nombreGroupes = 0
        Do
            If groupeClasses(nombreGroupes, 0) = Nothing Then Exit Do
            nombreGroupes = nombreGroupes + 1
        Loop While nombreGroupes <= 9
        '\2Créer une variable "telGroupeClasse" ayant comme valeur la liste des classes du groupe avec laquelle on la remplace à chaque tour de boucle\i
        Dim telGroupeClasse(9) As String
        For j = 0 To nombreGroupes - 1
            Dim leGroupe As String = Nothing
            '\3 chercher la liste des classes du groupe en programGroupeClasse, au niveau des groupes\i
            Dim i As Integer = 0
            Do
                If groupeClasses(j, i) = Nothing Then Exit Do
                i = i + 1
            Loop While i <= 9
            For nc = 0 To i - 1
                leGroupe = leGroupe + "," + groupeClasses(j, nc)
            Next nc
            leGroupe = leGroupe.TrimStart(",")
            telGroupeClasse(j) = leGroupe
        Next j
        Dim telGroupeStr As String = Nothing
        For m = 0 To nombreGroupes - 1
            telGroupeStr = telGroupeStr + telGroupeClasse(m) + Chr(9)
        Next m
        Fichemanches.WriteLine(telGroupeStr)
        ' Writes all 4000 heat rows, filled or not. Each row holds 10 blocks of 10 entrants, and
        ' every value is followed by a tab, giving 100 fields per line.
        For nm = 0 To 3999
            Dim Manche(10) As String
            For nj = 0 To 9
                ' pointageManche holds entrant indexes, but the file stores the entrant's column 5
                ' instead. The importer has to find that value again in column 5.
                Manche(nj) = inscrits(5, pointageManche(nm, 0, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 1, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 2, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 3, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 4, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 5, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 6, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 7, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 8, nj)) + Chr(9) + inscrits(5, pointageManche(nm, 9, nj))
            Next
            Fichemanches.WriteLine(Manche(0) + Chr(9) + Manche(1) + Chr(9) + Manche(2) + Chr(9) + Manche(3) + Chr(9) + Manche(4) + Chr(9) + Manche(5) + Chr(9) + Manche(6) + Chr(9) + Manche(7) + Chr(9) + Manche(8) + Chr(9) + Manche(9) + Chr(9))
        Next
        Fichemanches.Close()
    End Sub
    ''' <summary>
    ''' Loads a .wp1 file written by sauveinscritstxt and replaces the groups and entrants in
    ''' memory. Cancelling the dialog beeps and changes nothing.
    ''' </summary>
    Public Sub importerinscritstxt()
        Dim reponse As Integer = identitecompet.OpenFileDialog2.ShowDialog()
        If reponse = Windows.Forms.DialogResult.Cancel Then
            Beep()
            Exit Sub
        End If
        '######################## lit le premier fichier ( listinscrits)###########################
        Dim Ficheinscrits As System.IO.StreamReader
        Dim groupes As String = Nothing
        Dim compet() As String
        Dim nomfichier As String = identitecompet.OpenFileDialog2.FileName
        Ficheinscrits = New System.IO.StreamReader(nomfichier, System.Text.Encoding.Default)
        compet = (Ficheinscrits.ReadLine.ToString).Split(Chr(9))
        groupes = (Ficheinscrits.ReadLine.ToString)
        Dim tabGroupes() As String = groupes.Split(Chr(9))
        '312 copie dans le programme les infos de la "ligne compet( du fichier listinscrits)" avec réduction des classes
        '### Le fichier text doit pourvoir être lu par une autre application qui n'aura pas accès au programme de réduction des classes ####################
        'compet réel ne change pas
        laCompet.ville = compet(0)
        laCompet.date1 = compet(1)
        laCompet.nom = compet(3)
        laCompet.titre = compet(4)
        laCompet.club = compet(5)
        'efface groupeClasses:
        For j = 0 To 9
            For i = 0 To 9
                groupeClasses(j, i) = Nothing
            Next
        Next
        For j = 0 To tabGroupes.GetUpperBound(0)
            Dim tabLeGroupe() As String = tabGroupes(j).Split(",")
            For i = 0 To tabLeGroupe.GetUpperBound(0)
                groupeClasses(j, i) = tabLeGroupe(i)
            Next
        Next
        '3112 Vigilance: l'ordre des infos entre classe et groupes doit être le même dans les deux fichiers ( classe text et classe réel)
        'vider le fichier temporaire 
        For j = 0 To 9
            ' Row 0 is left untouched, because entrants start at index 1.
            For i = 1 To inscrits.GetUpperBound(1)
                inscrits(j, i) = Nothing
            Next
        Next
        '3112 importe le fichier text dans le fichier temporaire: inscrits(9, nbinscrits)
        Dim leTxt(compet(6)) As String
        For i = 1 To CInt(compet(6))
            leTxt(i) = Ficheinscrits.ReadLine
        Next
        Ficheinscrits.Close()
        '*****************************************
        Dim tableau_2 As String(,) = New String(10, compet(6)) {}
        'lire les noms,rangs, cde de inscrits, des It(i)me
        For i = 1 To CInt(compet(6))
            ' Each entrant line needs at least 10 tab-separated fields, or the index below throws.
            Dim tabInfos() As String = leTxt(i).Split(Chr(9))
            For j = 0 To 9
                tableau_2(j, i) = tabInfos(j)
            Next
        Next
        '*****************************************
        For j = 0 To 9
            For i = 1 To CInt(compet(6))
                inscrits(j, i) = tableau_2(j, i)
            Next
        Next
        MessageBox.Show(trans("ChargtTerm"), "WindPointage - " & trans("Import"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
    ''' <summary>
    ''' Loads a .wp2 file written by sauvemanchestxt. Its header and group lines are read and skipped.
    ''' </summary>
    Public Sub importermanchestxt()
        Dim reponse1 As String = identitecompet.OpenFileDialog2.ShowDialog()
        If reponse1 = Windows.Forms.DialogResult.Cancel Then
            Beep()
            Exit Sub
        End If
        '######################## prepare les données de la competition en cours, pareil que l'import de liste des inscrits ######################################################################################
        '######################## prepare les données de la competition en cours, pareil que l'import de liste des inscrits ######################################################################################
        '######################## prepare les données de la competition en cours, pareil que l'import de liste des inscrits ######################################################################################
        '######################## lit le second fichier contenant le pointage des manches( listemanches)###########################
        Dim Fichemanches As System.IO.StreamReader
        Dim limanche As String = Nothing
        Dim telmanchecour() As String
        Dim nomfichier As String = identitecompet.OpenFileDialog2.FileName
        Fichemanches = New System.IO.StreamReader(nomfichier, System.Text.Encoding.Default)
        limanche = (Fichemanches.ReadLine.ToString)
        ' le fichier manches n'est pas réduit en fonction de la suppression des groupes
        telmanchecour = limanche.Split(Chr(9))
        limanche = Fichemanches.ReadLine.ToString
        Dim telgroupes() As String = limanche.Split(Chr(9))
        'groupe non utilisé car il provient du fichier liste des inscrits , qui a été modifié par la réduction des groupes
        'aussi le fichier manchestxt ne comprend lui-même que leur nombre et leurs noms
        'vider pointageManche()
        For j = 0 To 9
            For i = 0 To 19
                For k = 0 To 3999
                    pointageManche(k, i, j) = Nothing
                Next
            Next
        Next
        For m = 0 To 3999
            limanche = Fichemanches.ReadLine.ToString
            Dim telmanchecour2() As String = limanche.Split(Chr(9))
            For f = 0 To 99
                If telmanchecour2(f) = Nothing Then Continue For
                For n = 1 To 250
                    ' Field f of line m is race f Mod 10 of group f \ 10, as sauvemanchestxt lays
                    ' them out. It is matched against column 5 of entrants 1 to 250, and the first
                    ' match goes into slot (m, race, group). Column 5 therefore has to be unique for
                    ' each entrant.
                    If inscrits(5, n) = telmanchecour2(f) Then
                        '###### point critique (la zone utilisée..) le remplissage de chaque colonne par les concurrents, en fonction des tournants, se redupliquera de manière identique à chaque tour de groupe
                        pointageManche(m, f Mod 10, f \ 10) = n
                        Application.DoEvents()
                        Exit For
                    End If
                Next
            Next
        Next
        Fichemanches.Close()
        MessageBox.Show(trans("ChargtTerm"), "WindPointage - " & trans("Import"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        '##########################################
        principal.grise()

    End Sub
    Function varier() As Integer
        Dim rand As New Random()
        ' The upper bound of Random.Next is exclusive, so this returns 1, 2 or 3.
        Dim cinq As Integer = rand.Next(1, 4)
        Return (cinq)
    End Function

    Sub Protbelvinia()
    End Sub
    Function a1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal z1 As Integer, ByVal w1 As Integer) As Integer
        Dim resulta1 As Integer
        resulta1 = (w1 + x1 Xor y1) Mod z1 - x1
        Return resulta1
    End Function
    Function a3(ByVal x2 As Integer, ByVal y2 As Integer, ByVal z2 As Integer, ByVal w2 As Integer) As Integer
        Dim resulta3 As Integer
        resulta3 = ((w2 Or y2) And w2) - x2 + z2
        Return resulta3
    End Function
    Function a2(ByVal x3 As Integer, ByVal y3 As Integer, ByVal z3 As Integer, ByVal w3 As Integer) As Integer
        Dim resulta2 As Integer
        resulta2 = (w3 And y3) Mod y3 + z3
        Return resulta2
    End Function


End Module
