' Stand-in for the Windows Script Host shell object model (IWshRuntimeLibrary), which this machine
' does not have: only the members the program's first-run install calls. SpecialFolders gives the
' user's real folders, made when missing (the Windows shell always has them); a shortcut is written
' as a small text file naming its target and icon.
Namespace IWshRuntimeLibrary
    Public Class WshShell
        Public ReadOnly Property SpecialFolders(ByVal name As String) As String
            Get
                Dim dossier As Environment.SpecialFolder = CType([Enum].Parse(GetType(Environment.SpecialFolder), name, True), Environment.SpecialFolder)
                Return IO.Directory.CreateDirectory(Environment.GetFolderPath(dossier)).FullName
            End Get
        End Property

        Public Function CreateShortcut(ByVal path As String) As Object
            Return New WshShortcut(path)
        End Function
    End Class

    Public Class WshShortcut
        Private ReadOnly chemin As String
        Public Property TargetPath As String
        Public Property IconLocation As String

        Public Sub New(ByVal path As String)
            chemin = path
        End Sub

        Public Sub Save()
            IO.File.WriteAllText(chemin, "Target=" & TargetPath & vbCrLf & "Icon=" & IconLocation & vbCrLf)
        End Sub
    End Class
End Namespace
