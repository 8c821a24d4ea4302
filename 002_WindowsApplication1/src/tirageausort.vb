Option Compare Text
Option Strict Off
Option Explicit On

Imports System
Imports System.Threading 'nécessaire pour la pause

Module tirageausort
    ''' <summary>
    ''' Holds the numbers still free in the current draw, as strings. A drawn slot is set to Nothing
    ''' and moved to the end.
    ''' </summary>
    Dim numeros(1) As String 'va contenir la liste des numéros encore présents
    Dim nombreATirer As Integer
    ''' <summary>
    ''' Number of places in the current draw. For a line it equals nombreATirer; for a grid it is
    ''' rounded up to a multiple of six.
    ''' </summary>
    Dim grilleMorel As Integer
    ''' <summary>
    ''' Stays True until the re-draw question has been asked once in the run.
    ''' </summary>
    Dim marqQuestion As Boolean
    ''' <summary>
    ''' Keeps the answer to the re-draw question for every later group of the same run.
    ''' </summary>
    Dim marqReponse As Boolean
    ''' <summary>
    ''' True once at least one group has been drawn in this run; fini shows its message only then.
    ''' </summary>
    Dim marqFait As Boolean
    ''' <summary>
    ''' One generator for the whole run, so successive picks follow a single sequence.
    ''' </summary>
    Private ReadOnly generateurTirage As New System.Random()
    Private Sub encours()
        ' DoEvents lets the cursor and progress bars repaint before the draw holds the UI thread.
        principal.Cursor = Cursors.WaitCursor
        principal.ProgressBarprincipal.Show()
        Application.DoEvents()
        Inscriptions.ProgressBar1.Show()
        Application.DoEvents()
    End Sub
    Private Sub fini()
        Beep()
        Application.DoEvents()
        principal.ProgressBarprincipal.Hide()
        Inscriptions.ProgressBar1.Hide()
        principal.Cursor = Cursors.Default
        If marqFait Then
            MessageBox.Show(trans("LeTirageEffect") + vbCr + trans("LesPlacesDepartVisibles"), " WindPointage - " + trans("TirageSort"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Counts filled rows up to the first empty one. A full table returns 10, because the loop
    ''' counter ends one past its last value.
    ''' </summary>
    Private Function NombreGroupesClasses() As Integer
        Dim nombrelignes As Integer
        For nombrelignes = 0 To 9
            If groupeClasses(nombrelignes, 0) = Nothing Then Exit For 'quand on est sur la ligne vide
        Next
        Return nombrelignes
    End Function
    ''' <summary>
    ''' The same scan along one row: the number of classes in group ligne, at most 10.
    ''' </summary>
    Public Function NombreClassesDuGroupe(ByVal ligne As Integer) As Integer
        Dim nombreColonnes As Integer
        For nombreColonnes = 0 To 9
            If groupeClasses(ligne, nombreColonnes) = Nothing Then Exit For 'quand on est sur la première case vide
        Next
        Return nombreColonnes
    End Function

    ''' <summary>
    ''' True means a single line, for fewer than 16 entrants. From 16 up the draw uses a grid.
    ''' </summary>
    Private Function LigneOuGrille() As Boolean
        'retourne vrai si la ligne sera supérieure à 8 (ce qui donnerait une feuille
        'de grille morel suffisante.
        If nombreATirer < 16 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns 250 when every row is filled.
    ''' </summary>
    Private Function NombreCategories() As Integer
        Inscriptions.recenserCategories() 'va résenser toutes les catégories
        Dim nombreCats As Integer
        For nombreCats = 0 To 249
            If listCategories(nombreCats, 0) = Nothing Then Exit For 'quand on est sur la ligne vide
        Next
        Return nombreCats
    End Function
    Private Function MesurerGroupeClassDepart() As Integer
        Dim ligne As Integer
        For ligne = 0 To 9
            If GroupeClassDepart(ligne, 0) = Nothing Then Exit For
        Next
        Return ligne
    End Function


    Private Function NombreClassesSurLigneGCD(ByVal numéroligneGCD As Integer) As Integer
        Dim nombreClasses As Integer
        For nombreClasses = 0 To 9
            If TirageClassesGroupées.GroupeClassDepart(numéroligneGCD, nombreClasses) = Nothing Then Exit For
        Next
        Return nombreClasses
    End Function
    ''' <summary>
    ''' Scans 11 rows, so it can return 11.
    ''' </summary>
    Public Function mesurerGroupeCategories() As Integer
        Dim ligne As Integer
        For ligne = 0 To 10
            If TirageCategoGroupées.groupecategories(ligne, 0) = Nothing Then Exit For
        Next
        Return ligne
    End Function
    ''' <summary>
    ''' Rounds up to a multiple of six. With 17 entrants, reste is 5 and 17 - 5 + 6 = 18 places; 18
    ''' stays 18. It is only reached with 16 or more, so the result is never zero.
    ''' </summary>
    Private Sub DeterminerGrille()
        Dim reste As Integer = nombreATirer Mod 6
        If reste = 0 Then
            grilleMorel = nombreATirer
        Else
            grilleMorel = nombreATirer - reste + 6
        End If
        ReDim numeros(0 To grilleMorel - 1)
        For T = 0 To grilleMorel - 1
            numeros(T) = T + 1
        Next
    End Sub
    Private Sub PasserAGroupeClassDepart(ByVal LigneGCD As Integer)
        ' ReDim without Preserve wipes every row. This must run before any counting, and only row
        ' LigneGCD survives.
        ReDim GroupeClassDepart(0 To 9, 0 To 9)
        Dim i As Integer
        For i = 0 To 9
            GroupeClassDepart(LigneGCD, i) = groupeClasses(nGroupe, i)
        Next
    End Sub

    ''' <summary>
    ''' Adds to nombreATirer without resetting it, so callers zero it first. Column 0 of inscrits is
    ''' skipped, and the scan stops at the first entrant with no class.
    ''' </summary>
    Private Sub CompterPourTirage(ByVal ligneGCD As Integer, ByVal classetirage As Integer, ByVal categorietirage As Integer)
        Dim i As Integer
        For i = 1 To inscrits.GetUpperBound(1)
            If inscrits(3, i) = Nothing Then Exit For
            ' Like makes the stored class name a pattern, so wildcard characters in it match
            ' several classes. Case is ignored.
            If inscrits(3, i).ToUpper Like GroupeClassDepart(ligneGCD, classetirage).ToUpper Then
                If SelectCategorie(i, categorietirage) Then nombreATirer = nombreATirer + 1
            End If
        Next
    End Sub
    Public Sub TirageAuSort()
        ' Resetting these here limits the re-draw question to one per run and ties the closing
        ' message to this run only.
        marqQuestion = True
        marqFait = False
        'connaitre le nombre de classes sur le groupe choisi
        Dim nombrelignesgroups As Integer = NombreGroupesClasses()
        ' With no group there is nothing to draw. A single group is taken without asking.
        If nombrelignesgroups = 0 Then
            MsgBox(trans("LesClaDoiventGrouTirage"), MsgBoxStyle.Exclamation)
            Exit Sub
        ElseIf nombrelignesgroups = 1 Then
            nGroupe = 0
        ElseIf nombrelignesgroups > 1 Then
            Dialogchoixclasse.ShowDialog()
            If Dialogchoixclasse.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End If
        Dim nombreClasses As Integer = NombreClassesDuGroupe(nGroupe)
        ' An empty group ends the run silently, without fini.
        If nombreClasses = 0 Then Exit Sub
        If nombreClasses = 1 Then
            'il n'y a qu'une seule ligne GCD et une seule classe.
            'il faudra examiner les catégories.
            UneSeuleClasse()
        ElseIf nombreClasses > 1 Then
            PlusieursClasses()
        End If

    End Sub
    Private Sub UneSeuleClasse()
        'ici on travail sur une seule ligne GCD et une seule classe.
        'Maintenant il faudra examiner les catégories.
        Dim NombreCat As Integer = NombreCategories()
        If NombreCat = 0 Then Exit Sub
        If NombreCat = 1 Then
            'une seule catégorie existe
            '-----------tirage----------v
            nombreATirer = 0 : PasserAGroupeClassDepart(0) : CompterPourTirage(0, 0, 0)
            If LigneOuGrille() Then
                '-----------tirage en ligne
                grilleMorel = nombreATirer
                Tirage1seuleLigne(0, 0, 0, 0)
            Else
                '-----------tirage en grille morel
                DeterminerGrille() : TirageGrille(0, 0, 0, 0)
            End If


        ElseIf NombreCat > 1 Then
            'plus d'une catégorie existe donc il faudra choisir
            'si on veut qu'elles soient groupées ou sur une seule ligne.
            Dialogtirageausortcategories.ShowDialog()
            ' Cancel clears the category grouping so it does not filter a later run.
            If Dialogtirageausortcategories.DialogResult = Windows.Forms.DialogResult.Cancel Then
                'on a cliqué cancel donc on doit tout annuler
                Beep() : ReDim groupecategories(0 To 10, 0 To 10) : Exit Sub
            Else
                'on a pas cliqué cancel, donc on va examiner la suite.
                If Dialogtirageausortcategories.RadioButton1.Checked Then 'si on veut un tirage unique par catégorie.
                    nombreATirer = 0 : PasserAGroupeClassDepart(0) : CompterPourTirage(0, 0, 0)
                    If LigneOuGrille() Then
                        '-----------tirage en ligne
                        grilleMorel = nombreATirer
                        Tirage1seuleLigne(0, 0, 0, 0)
                    Else
                        '-----------tirage en grille morel
                        DeterminerGrille() : TirageGrille(0, 0, 0, 0)
                    End If
                Else 'on veut un tirage par rassemblement de catégories.
                    groupercategories.ShowDialog()
                    If groupercategories.DialogResult = Windows.Forms.DialogResult.Cancel Then
                        'on a cliqué cancel donc on doit tout annuler
                        Beep() : ReDim GroupeClassDepart(0 To 10, 0 To 10) : Exit Sub
                    Else
                        'on continue
                        Application.DoEvents()
                        TirageCategoGroupées.valider()
                        Dim nombreRuptures As Integer = mesurerGroupeCategories() 'mesure le nombre de lignes dans 'groupecategories.
                        If nombreRuptures = 1 Then
                            '-----------tirage en ligne
                            nombreATirer = 0 : PasserAGroupeClassDepart(0) : CompterPourTirage(0, 0, 0)
                            If LigneOuGrille() Then
                                '-----------tirage en ligne
                                grilleMorel = nombreATirer
                                Tirage1seuleLigne(0, 0, 0, 0)
                            Else
                                '-----------tirage en grille morel
                                DeterminerGrille() : TirageGrille(0, 0, 0, 0)
                            End If
                        ElseIf nombreRuptures > 1 Then
                            'on veut un tirage par rassemblement de catégories en sachant qu'il y en a plus d'un groupe.
                            PasserAGroupeClassDepart(0)
                            Dim nombre As Integer = mesurerGroupeCategories()
                            Dim a As Integer
                            ' Runs one separate draw per category row a. The count is reset for
                            ' each row, and a is passed on so only that row's categories are
                            ' counted and drawn. GroupeClassDepart is filled once before the loop
                            ' because filling it again would wipe it.
                            For a = 0 To nombre - 1 '-1 à cause d'un élément en moins

                                '-----------tirage en ligne
                                nombreATirer = 0 : CompterPourTirage(0, 0, a)
                                If LigneOuGrille() Then
                                    '-----------tirage en ligne
                                    grilleMorel = nombreATirer
                                    Tirage1seuleLigne(0, 0, 0, a)
                                Else
                                    '-----------tirage en grille morel
                                    DeterminerGrille() : TirageGrille(0, 0, 0, a)
                                End If
                            Next
                            a = 0
                            Application.DoEvents()
                        End If
                    End If
                End If

            End If

        End If
        ' Both tables are cleared so the groupings chosen now do not carry into the next run.
        ReDim groupecategories(0 To 10, 0 To 10)
        ReDim GroupeClassDepart(0 To 10, 0 To 10)
        fini()

    End Sub
    Private Sub PlusieursClasses()
        ' This is always True, so Case clicécgou acts as Case True, where all classes of the group
        ' are drawn together.
        Dim clicécgou As Boolean = True
        Dialogtirageausortclasses.ShowDialog()
        If Dialogtirageausortclasses.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Select Case Dialogtirageausortclasses.RadioButton1.Checked
            ' Classes are drawn in the groups set in the dialog.
            Case False
                groupertirageclasses.ShowDialog()
                If groupertirageclasses.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    'on a cliqué cancel donc on doit tout annuler
                    Beep() : ReDim GroupeClassDepart(0 To 10, 0 To 10) : Exit Sub
                Else
                    TirageClassesGroupées.valider()
                    Dim nombreRuptures As Integer = MesurerGroupeClassDepart()
                    Dim derniereclasse, derniereligne, classe As Integer
                    If nombreRuptures = 1 Then
                        '-----------tirage en ligne
                        nombreATirer = 0
                        ' Every class column of the group adds to one total, so the whole group
                        ' gets a single draw.
                        For t = 0 To NombreClassesSurLigneGCD(0) - 1
                            CompterPourTirage(0, t, 0)
                        Next
                        If LigneOuGrille() Then
                            '-----------tirage en ligne
                            grilleMorel = nombreATirer
                            Tirage1seuleLigne(0, 0, NombreClassesDuGroupe(nGroupe) - 1, 0)
                        Else
                            '-----------tirage en grille morel
                            DeterminerGrille() : TirageGrille(0, 0, NombreClassesDuGroupe(nGroupe) - 1, 0)
                        End If

                    ElseIf nombreRuptures > 1 Then
                        'on veut un tirage par rassemblement de classes en sachant qu'il y en a plus d'un groupe.
                        derniereligne = MesurerGroupeClassDepart() 'compte le nombre de lignes GroupeClass
                        ' Runs one draw per row of GroupeClassDepart, each with its own count.
                        For ligneGCD = 0 To derniereligne - 1
                            nombreATirer = 0 'va compter les personnes sélectionnées par le groupement de classes.
                            derniereclasse = NombreClassesSurLigneGCD(ligneGCD)
                            For classe = 0 To derniereclasse - 1
                                CompterPourTirage(ligneGCD, classe, 0)
                            Next
                            If LigneOuGrille() Then
                                '-----------tirage en ligne
                                grilleMorel = nombreATirer
                                ' After the loop above, classe equals derniereclasse, so columns 0
                                ' through derniereclasse are scanned.
                                Tirage1seuleLigne(ligneGCD, 0, classe, 0)
                            Else
                                '-----------tirage en grille morel
                                DeterminerGrille() : TirageGrille(ligneGCD, 0, classe, 0)
                            End If
                        Next
                     
                    End If
                End If

            Case clicécgou
                nombreATirer = 0 : PasserAGroupeClassDepart(0)
                For t = 0 To NombreClassesDuGroupe(nGroupe) - 1
                    CompterPourTirage(0, t, 0)
                Next
                If LigneOuGrille() Then
                    '-----------tirage en ligne
                    grilleMorel = nombreATirer
                    Tirage1seuleLigne(0, 0, NombreClassesDuGroupe(nGroupe) - 1, 0)
                Else
                    '-----------tirage en grille morel
                    DeterminerGrille() : TirageGrille(0, 0, NombreClassesDuGroupe(nGroupe) - 1, 0)
                End If

        End Select
        ReDim groupecategories(0 To 10, 0 To 10)
        ReDim GroupeClassDepart(0 To 10, 0 To 10)
        fini()

    End Sub
    ''' <summary>
    ''' When groupecategories(0,0) is empty there is no category grouping and every entrant passes.
    ''' Otherwise the entrant's category must match, by Like, a cell of the given row before its
    ''' first empty cell. A full row with no match also gives False.
    ''' </summary>
    Private Function SelectCategorie(ByVal NumInscrit As Integer, ByVal LigneGroupeCategories As Integer) As Boolean
        If TirageCategoGroupées.groupecategories(0, 0) = Nothing Then Return True
        Dim nombrecategoriesaconsidérer As Integer
        For nombrecategoriesaconsidérer = 0 To 9
            If TirageCategoGroupées.groupecategories(LigneGroupeCategories, nombrecategoriesaconsidérer) = Nothing Then
                Return False 'signifie qu'on est arrivé sur la première case vide
            ElseIf inscrits(4, NumInscrit) Like TirageCategoGroupées.groupecategories(LigneGroupeCategories, nombrecategoriesaconsidérer) Then
                Return True
            End If
        Next
        Return False 'sert à ne pas avoir de message d'avertissement à la compilation
    End Function

    Private Sub Tirage1seuleLigne(ByVal LigneGCD As Integer, ByVal PremiereColonne As Integer, ByVal DerniereColonne As Integer, ByVal lignegroupecategories As Integer)
        Dim numcase As Integer 'va contenir le numéro de case aléatoirement tirée
        Dim premiernumero As Integer 'va contenir le premier numéro de la ligne (souvent 1 mais aussi autre)
        Dim numligne As Integer 'va contenir le numéro de la ligne du tableau inscrits
        Dim marqAddenda As Integer
        Dim numcol As Integer 'va contenir le numéro de la colonne du tableau inscrits
        Dim aleatoire As Random
        Dim HasardTemps As Integer

        ' Looks for an entrant of this draw who already has a place. When one is found, the inner
        ' loop exits early and leaves numcol below DerniereColonne + 1.
        For numligne = 1 To nbInscrits
            For numcol = PremiereColonne To DerniereColonne
                If inscrits(3, numligne) Like GroupeClassDepart(LigneGCD, numcol) Then 'la ligne se termine à la colonne rencontrant une case vide.
                    If SelectCategorie(numligne, lignegroupecategories) Then
                        If inscrits(8, numligne) > "" Then Exit For '>0 pourrait suffire mais peut etre du texte alors il faut >"".
                    End If
                End If
            Next
            If numcol < DerniereColonne + 1 Then Exit For 'on a rencontré un re-tirage
        Next

        If numligne < nbInscrits + 1 And marqQuestion Then 'vrai s'il y a un retirage
            marqQuestion = False
            ' MsgBox returns 2 for Cancel.
            marqAddenda = MsgBox(trans("RefaireTirage"), MsgBoxStyle.OkCancel)
            If marqAddenda = 2 Then
                marqReponse = False : Exit Sub
            Else
                marqReponse = True
            End If
        End If
        ' After a Cancel, every later group of the run is skipped as well, even one with no
        ' earlier places.
        If marqQuestion = False And marqReponse = False Then Exit Sub

        'pour chaque numero tiré vérifier s'il ne l'a pas déjà été

        encours()
        Dim essai As Integer      'va simuler plusieurs mélanges afin d'avoir le meilleur mélange possible
        Dim compteur As Integer   'va compter le nombre d'inscrits encore disponibles
        Dim HasardNumero As Random

        'on remet la colonne à blanc car on va faire un nouveau tirage, ceci est seulement nécessaire si on refait un tirage
        For numligne = 1 To nbInscrits
            ' The places must be emptied first because the passes below append to them.
            For numcol = PremiereColonne To DerniereColonne
                If inscrits(3, numligne) Like GroupeClassDepart(LigneGCD, numcol) Then 'la ligne se termine à la colonne rencontrant une case vide.
                    If SelectCategorie(numligne, lignegroupecategories) Then inscrits(8, numligne) = "" 'on met à vide les anciennes cases
                End If
            Next
        Next

        'poursuite du tirage
        For essai = 1 To 3
            ' Each of the three passes draws a full new set and appends it, so every entrant ends
            ' with three pairs.
            ReDim numeros(0 To grilleMorel - 1)
            For premiernumero = 0 To grilleMorel - 1
                numeros(premiernumero) = premiernumero + 1
            Next
            compteur = grilleMorel
            For numligne = 1 To nbInscrits
                For numcol = PremiereColonne To DerniereColonne
                    If inscrits(3, numligne) Like GroupeClassDepart(LigneGCD, numcol) Then 'la ligne se termine à la colonne rencontrant une case vide.
                        If SelectCategorie(numligne, lignegroupecategories) Then
                            'tirage
                            HasardNumero = generateurTirage
                            numcase = HasardNumero.Next(compteur)
                            Application.DoEvents()
                            ' Appends the drawn place and its mirror counted from the end. With 12
                            ' to draw, 5 gives 12 + 1 - 5 = 8, which is written as "5 - 8 - ".
                            inscrits(8, numligne) = inscrits(8, numligne) & numeros(numcase) & " - " & (nombreATirer + 1 - CInt(numeros(numcase))).ToString & " - "
                            numeros(numcase) = Nothing
                            compteur = compteur - 1
                            ' Nothing sorts before any string, so Sort followed by Reverse leaves
                            ' the free numbers in the first compteur slots, the range
                            ' Next(compteur) picks from. They sit in string order ("10" before
                            ' "2"), which does not affect the draw.
                            Array.Sort(numeros)
                            Array.Reverse(numeros) 'la mise sur un string nécessite cette étape, permet de tirer les cases vides vers le bas
                            Application.DoEvents()
                        End If
                    End If
                Next
                aleatoire = New System.Random()
                HasardTemps = aleatoire.Next(1, 4)
                Thread.Sleep(HasardTemps)
            Next
        Next

        'il faut supprimer les 3 derniers caractères de la colonne
        For numligne = 1 To nbInscrits
            For numcol = PremiereColonne To DerniereColonne
                If inscrits(3, numligne) Like GroupeClassDepart(LigneGCD, numcol) Then 'la ligne se termine à la colonne rencontrant une case vide.
                    ' Drops the trailing " - ". Every entrant selected here received text in the
                    ' passes above, so at least three characters exist.
                    If SelectCategorie(numligne, lignegroupecategories) Then inscrits(8, numligne) = inscrits(8, numligne).Remove(inscrits(8, numligne).Length - 3, 3)
                End If
            Next
        Next
        marqFait = True
    End Sub
    ''' <summary>
    ''' Makes a single draw over grilleMorel places, written as "n / grilleMorel", for example "7 /
    ''' 18". Places are overwritten, so no clearing pass is needed. Padding numbers above the
    ''' entrant count are never given out.
    ''' </summary>
    Private Sub TirageGrille(ByVal LigneGCD As Integer, ByVal PremiereColonne As Integer, ByVal DerniereColonne As Integer, ByVal lignegroupecategories As Integer)
        Dim numcase As Integer 'va contenir le numéro de case aléatoirement tirée
        Dim premiernumero As Integer 'va contenir le premier numéro de la ligne (souvent 1 mais aussi autre)
        Dim numligne As Integer 'va contenir le numéro de la ligne du tableau inscrits
        Dim marqAddenda As Integer
        Dim numcol As Integer 'va contenir le numéro de la colonne du tableau inscrits
        Dim aleatoire As Random
        Dim HasardTemps As Integer

        For numligne = 1 To nbInscrits
            For numcol = PremiereColonne To DerniereColonne
                If inscrits(3, numligne) Like GroupeClassDepart(LigneGCD, numcol) Then 'la ligne se termine à la colonne rencontrant une case vide.
                    If SelectCategorie(numligne, lignegroupecategories) Then
                        If inscrits(8, numligne) > "" Then Exit For '>0 pourrait suffire mais peut etre du texte alors il faut >"".
                    End If
                End If
            Next
            If numcol < DerniereColonne + 1 Then Exit For 'on a rencontré un re-tirage
        Next

        If numligne < nbInscrits + 1 And marqQuestion = True Then 'vrai s'il y a un retirage
            marqQuestion = False
            marqAddenda = CInt(MsgBox(trans("RefaireTirage"), MsgBoxStyle.OkCancel))
            If marqAddenda = 2 Then
                marqReponse = False : Exit Sub
            Else
                marqReponse = True
            End If
        End If
        If marqQuestion = False And marqReponse = False Then Exit Sub

        'on va premièrement réinitialiser le tableau numeros()

        'pour chaque numero tiré vérifier s'il ne l'a pas déjà été

        encours()


        Dim compteur As Integer   'va compter le nombre d'inscrits encore disponibles
        Dim HasardNumero As Random


        ' Refills numeros with 1 to grilleMorel, replacing the fill from DeterminerGrille.
        ReDim numeros(0 To grilleMorel - 1)
        For premiernumero = 0 To grilleMorel - 1
            numeros(premiernumero) = premiernumero + 1
        Next

        ReDim numeros(0 To grilleMorel - 1)
        For premiernumero = 0 To grilleMorel - 1
            numeros(premiernumero) = premiernumero + 1
        Next


        compteur = grilleMorel
        For numligne = 1 To nbInscrits
            For numcol = PremiereColonne To DerniereColonne
                If inscrits(3, numligne) Like GroupeClassDepart(LigneGCD, numcol) Then 'la ligne se termine à la colonne rencontrant une case vide.
                    If SelectCategorie(numligne, lignegroupecategories) Then
                        'tirage
                        HasardNumero = generateurTirage
                        numcase = HasardNumero.Next(compteur)
                        Application.DoEvents()
                        inscrits(8, numligne) = numeros(numcase) & " / " & grilleMorel.ToString
                        numeros(numcase) = Nothing
                        compteur = compteur - 1
                        Array.Sort(numeros)
                        Array.Reverse(numeros) 'la mise sur un string nécessite cette étape, permet de tirer les cases vides vers le bas
                        Application.DoEvents()
                    End If
                End If

                'il faut marquer une pause dans l'exécution du programme pour que les aléatoires changent
                aleatoire = New System.Random()
                ' Pauses 2 to 9 ms, since the upper bound of Next is exclusive.
                HasardTemps = aleatoire.Next(2, 10)
                Thread.Sleep(HasardTemps)
            Next
        Next

        marqFait = True
    End Sub
End Module
