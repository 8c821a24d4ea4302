Module outils
    ' Curseur d'attente pendant un long travail
    Public Sub curseurstop()
        Cursor.Current = Cursors.WaitCursor
    End Sub
    ' Curseur normal (aussi avant chaque message dans une boucle)
    Public Sub curseurstart()
        Cursor.Current = Cursors.Default
    End Sub
End Module
