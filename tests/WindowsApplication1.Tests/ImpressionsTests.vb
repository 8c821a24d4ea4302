Imports System.Text.RegularExpressions
Imports WindowsApplication1.My.MyProject

''' <summary>
''' Printing through CUPS's PDF printer (the default printer, which writes each job to ~/PDF) read
''' back with pdfinfo and pdftotext, and the folder view after an export.
''' </summary>
Public Class ImpressionsTests
    Inherits CompetitionTests

    Private Shared Function Lancer(programme As String, arguments As String) As String
        ' Standard output is read to the end before WaitForExit; the returned text is stdout only.
        Dim p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(programme, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim sortie = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return sortie
    End Function

    ''' <summary>Runs the print, waits for its PDF and returns its page count and text.</summary>
    Private Shared Function Imprimer(imprime As Action) As Tuple(Of Integer, String)
        Dim pdf = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        ' PDFs already in the folder are excluded, so only the job started below is picked up.
        Dim avant = If(Directory.Exists(pdf), Directory.GetFiles(pdf), {})
        imprime()
        ' Polls every 500 ms, up to 120 times (about a minute).
        For essai = 1 To 120
            Threading.Thread.Sleep(500)
            For Each f In If(Directory.Exists(pdf), Directory.GetFiles(pdf, "*.pdf").Except(avant).ToArray(), {})
                ' pdfinfo finds no Pages line while the file is still being written, so that file
                ' is retried on the next round.
                Dim pages = Regex.Match(Lancer("pdfinfo", """" & f & """"), "Pages:\s+(\d+)")
                If pages.Success Then
                    Dim texte = Lancer("pdftotext", "-layout """ & f & """ -")
                    ' Deleted once read, so the next print in the same test doesn't find it.
                    File.Delete(f)
                    Return Tuple.Create(CInt(pages.Groups(1).Value), texte)
                End If
            Next
        Next
        Throw New TimeoutException("no PDF in " & pdf)
    End Function

    Private Shared Function Fois(texte As String, motif As String) As Integer
        ' Regex.Escape makes the pattern literal, so a quote or a dot in a header counts as
        ' itself.
        Return Regex.Matches(texte, Regex.Escape(motif)).Count
    End Function

    Private Shared Function Trente() As String()
        ' Thirty lines whose second part cycles C1, C2, C0 through i Mod 3.
        Return Enumerable.Range(1, 30).Select(Function(i) "MINI4 C" & (i Mod 3) & " Senior").ToArray()
    End Function

    <Fact>
    Public Sub LaListeDesTrenteInscritsSortSurDeuxPagesAvecLEnteteDeLaCompetition()
        Preparer("MINI4", Trente())
        Dim pdf = Imprimer(Sub() Afficher(Forms.Inscriptions, Sub(f) f.TSBimprimer.PerformClick()))

        Assert.Equal(2, pdf.Item1) ' 28 entrants a page
        ' Each header piece appears once per page: twice on two pages.
        Assert.Equal({2, 2, 2}, {Fois(pdf.Item2, "CV Brest"), Fois(pdf.Item2, "Brest 2026/06/04"), Fois(pdf.Item2, "Coupe d'hiver")})
        Assert.Contains("NOM30 P30", pdf.Item2)
        Assert.Contains("NOM1 P1", pdf.Item2)
    End Sub

    <Fact>
    Public Sub LeClassementIndividuelDeTrentePilotesEtSaProclamationSortentSurDeuxPagesAvecLEntete()
        ' The third argument is the crossing order 1 to 30.
        Preparer("MINI4", Trente(), String.Join(" ", Enumerable.Range(1, 30)))
        Dim pdf = Imprimer(Sub() Afficher(Forms.resultats, Sub(r) r.TSBimprimer.PerformClick()))

        Assert.Equal(2, pdf.Item1)
        Assert.Equal(2, Fois(pdf.Item2, "Coupe d'hiver"))
        Assert.Matches("Finale\s+" & trans("Classe") & " MINI4", pdf.Item2)
        ' First row of the ranking: rank 1, then 11, the name and two zeros.
        Assert.Matches("1\s+11\s+NOM1 P1\s+0\s+0", pdf.Item2)

        ' Proclaim prints the same ranking, first name first and 20 a page, whatever view is shown.
        Dim proclame = Imprimer(Sub() Afficher(Forms.resultats, Sub(r)
                                                                   r.RadioButtonEquipe.Checked = True
                                                                   r.Proclamer.PerformClick()
                                                               End Sub))
        Assert.Equal(2, proclame.Item1)
        Assert.Contains("P30 NOM30", proclame.Item2)
    End Sub

    <Fact>
    Public Sub UnExportSansOuvertureAutomatiqueMontreLeDossierWPData()
        Preparer("MINI4", {"MINI4 C1 Senior", "MINI4 C2 Senior"}, "2 1")
        Afficher(Forms.resultats, Sub(r) r.CréerFichierExcelToolStripMenuItem.PerformClick())

        Assert.True(File.Exists(Forms.resultats.SaveFileDialog2.FileName))
        Dim vu = Path.Combine(Ouvertures, "vu")
        ' Waits up to 50 × 100 ms for the file vu to appear in Ouvertures, then expects it to name
        ' Dossier.
        For essai = 1 To 50
            If File.Exists(vu) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(Dossier, File.ReadAllText(vu).Trim())
        Assert.Single(Boites) ' "export done", no error box
    End Sub
End Class
