Imports System.Reflection

' The program keeps its competition in shared module fields and default form instances, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's log, WP-data\logmessages.wpt (its folder made if missing): Dispose cuts it back to the length it had
''' when this was made.
''' </summary>
Friend NotInheritable Class GardeJournal
    Implements IDisposable

    Private ReadOnly chemin As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "WP-data", "logmessages.wpt")
    Private ReadOnly taille As Long = -1

    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(chemin))
        If File.Exists(chemin) Then taille = New FileInfo(chemin).Length
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If taille >= 0 Then Using s As New FileStream(chemin, FileMode.Open) : s.SetLength(taille) : End Using
    End Sub
End Class

Friend Module AidesDeTest
    ''' <summary>The repository folder: the first of d and its parents that holds 002_WindowsApplication1.</summary>
    Friend Function Racine(d As String) As String
        Return If(Directory.Exists(Path.Combine(d, "002_WindowsApplication1")), d, Racine(Path.GetDirectoryName(d.TrimEnd("/"c, "\"c))))
    End Function

    ''' <summary>The text of a Mono message box window; Nothing for another window.</summary>
    Friend Function TexteDeLaBoite(boite As Form) As String
        Return CStr(boite.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(boite))
    End Function
End Module
