Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' The shipped language files, copied into ~/WP-data for the test (what was there is put back):
''' principal.chargeTraduc loads a French and an English text for every trans key of the sources,
''' and the main window's language box switches its captions and lg.txt to English. A message box
''' would wait for a click: a UI timer notes and closes it, and the tests expect none.
''' </summary>
Public Class MessagesTests
    Implements IDisposable

    Private ReadOnly depot As String = Racine(AppDomain.CurrentDomain.BaseDirectory)
    Private ReadOnly dossier As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "WP-data")
    Private ReadOnly anciens As New Dictionary(Of String, Byte())
    Private ReadOnly boites As New List(Of String)
    Private ReadOnly pilote As New Timer With {.Interval = 50}
    Private ReadOnly fenetre As New principal()
    Private ReadOnly chargeTraduc As MethodInfo = GetType(principal).GetMethod("chargeTraduc", BindingFlags.Instance Or BindingFlags.NonPublic)

    Public Sub New()
        Directory.CreateDirectory(dossier)
        For Each f In {"messages.txt", "lg.txt"}
            If File.Exists(Path.Combine(dossier, f)) Then anciens(f) = File.ReadAllBytes(Path.Combine(dossier, f))
            File.Copy(Path.Combine(depot, "002_WindowsApplication1", "WP-data", f), Path.Combine(dossier, f), True)
        Next
        AddHandler pilote.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToArray()
                                        boites.Add(If(TexteDeLaBoite(f), f.Text))
                                        f.AcceptButton.PerformClick()
                                    Next
                                End Sub
        pilote.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        pilote.Dispose()
        fenetre.Dispose()
        For Each f In {"messages.txt", "lg.txt"}
            If anciens.ContainsKey(f) Then File.WriteAllBytes(Path.Combine(dossier, f), anciens(f)) Else File.Delete(Path.Combine(dossier, f))
        Next
    End Sub

    <Fact>
    Public Sub ChaqueCleDesSourcesAUnTexteFrancaisEtAnglais()
        Dim cles = Directory.GetFiles(Path.Combine(depot, "002_WindowsApplication1", "src"), "*.vb").
            SelectMany(Function(f) Regex.Matches(File.ReadAllText(f), "trans\(""((?:[^""]|"""")*)""\)").Cast(Of Match)()).
            Select(Function(m) m.Groups(1).Value.Replace("""""", """")).Distinct().ToList()
        ' each line split by the program's own messSui: key, French, English, then nothing ("%")
        Dim textes As New Dictionary(Of String, String())
        For Each ligne In File.ReadAllLines(Path.Combine(dossier, "messages.txt")).Skip(1)
            Dim c = ligne
            textes(fenetre.messSui(c)) = {fenetre.messSui(c), fenetre.messSui(c), fenetre.messSui(c)}
        Next
        Assert.Empty(cles.Where(Function(k) Not textes.ContainsKey(k) OrElse textes(k).Take(2).Contains("%") OrElse textes(k)(2) <> "%"))

        For Each colonne In {0, 1}
            Assert.Equal(colonne + 1, CInt(chargeTraduc.Invoke(fenetre, {{"[fr]", "[en]"}(colonne)})))
            Assert.Empty(cles.Where(Function(k) trans(k) <> textes(k)(colonne)))
        Next
        Assert.Empty(boites)
    End Sub

    <Fact>
    Public Sub LaBoiteDeLangueMetLaFenetrePrincipaleEnAnglais()
        ' as principal_Load does: the tag from lg.txt, then one item per language of messages.txt
        Dim colonne = CInt(chargeTraduc.Invoke(fenetre, {Left(File.ReadAllLines(Path.Combine(dossier, "lg.txt"))(0), 4)}))
        For i = 0 To nbLangues - 1
            fenetre.ToolStripComboBoxLangue.Items.Add("    " & tLangue(i))
        Next
        fenetre.ToolStripComboBoxLangue.SelectedIndex = colonne - 1
        Assert.Equal({"Quitter", "Menu principal - WindPointage"}, {fenetre.BoutonQuitter.Text, fenetre.Text})

        fenetre.ToolStripComboBoxLangue.SelectedIndex = Array.IndexOf(tLangue, "[en]")
        Assert.Equal({"Quit", "Main menu - WindPointage"}, {fenetre.BoutonQuitter.Text, fenetre.Text})
        Assert.Equal("[en]", File.ReadAllLines(Path.Combine(dossier, "lg.txt"))(0))
        Assert.Empty(boites)
    End Sub
End Class
