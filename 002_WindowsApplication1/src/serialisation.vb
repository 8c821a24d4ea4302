Option Compare Text
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Module serialisation

    Public nomfichier As String  'le nom du fichier à sauvegarder
    ''' <summary>
    ''' Four-slot container that is serialised as one object graph: slot 0 holds inscrits, slot 1
    ''' the trimmed pointageManchehort, slot 2 groupeClasses and slot 3 laCompet, filled by
    ''' rassembler and read back by diviser in the same order.
    ''' </summary>
    Public ensemble(3) As Object

    ''' <summary>
    ''' Loads a whole saved file but keeps only slot 0, the registrations, in Inscriptions.import;
    ''' the other slots are dropped by the ReDim at the end.
    ''' </summary>
    Public Sub chargerlisteinscritseule()
        ' Reset to a fresh empty 10 x 251 array first, so cancelling the dialog leaves import
        ' empty rather than holding an older list.
        Inscriptions.import = New String(9, 250) {}
        Inscriptions.OpenFileDialog2.InitialDirectory = (My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\WP-data\").ToString
        Dim monfichier As String
        Dim reponse2 As Integer

        reponse2 = Inscriptions.OpenFileDialog2.ShowDialog()
        If reponse2 = DialogResult.Cancel Then Exit Sub

        monfichier = Inscriptions.OpenFileDialog2.FileName
        LogMessages(Now & " " & trans("ImporterListInscrFic") & trans(":") & " " & monfichier)
        ' chargertout replaces the module-level ensemble wholesale, and the registrations are
        ' taken from it on the next line.
        chargertout(monfichier)
        Inscriptions.import = ensemble(0)
        ReDim ensemble(3)
    End Sub

    ''' <summary>
    ''' Used extents measured by raccourcir and consumed by tassermanches, so raccourcir must run
    ''' first.
    ''' </summary>
    Private maxclasses, maxmanches, maxpassages As Integer
    ''' <summary>
    ''' Trimmed copy of pointageManche; it starts at full size and is resized by raccourcir before
    ''' being filled.
    ''' </summary>
    Private pointageManchehort(3999, 19, 9) As String

    Public Sub raccourcir()

        Dim nmanche As Integer = 0
        Dim nclasse As Integer
        Dim npassage As Integer

        ' Counting stops at the first class group with no name, so groups must be contiguous from
        ' 0; for example, groups 0 to 2 set and group 3 empty gives maxclasses = 3.
        While nmanche < 10 AndAlso groupeClasses(nmanche, 0) IsNot Nothing
            nmanche = nmanche + 1
        End While
        maxclasses = nmanche

        maxmanches = 0
        For nclasse = 0 To (maxclasses - 1)
            nmanche = 0
            ' Races of a class are counted on passage row 0 only, and maxmanches keeps the largest
            ' count over all classes; classes with 3 and 5 races give 5.
            While nmanche < 20 AndAlso pointageManche(0, nmanche, nclasse) IsNot Nothing
                nmanche = nmanche + 1
            End While
            maxmanches = IIf(maxmanches < nmanche, nmanche, maxmanches)
        Next

        maxpassages = 0
        For nclasse = 0 To (maxclasses - 1)
            ' Passages are scanned over all 20 race slots, not only maxmanches, and each column
            ' stops at its first Nothing.
            For nmanche = 0 To (19)
                npassage = 0
                While npassage < 4000 AndAlso pointageManche(npassage, nmanche, nclasse) IsNot Nothing
                    npassage = npassage + 1
                End While
                maxpassages = IIf(maxpassages < npassage, npassage, maxpassages)
            Next
        Next
        ' ReDim without Preserve empties the array; bounds are counts minus one, so 120 passages,
        ' 5 races and 3 classes give (119, 4, 2).
        ReDim pointageManchehort(maxpassages - 1, maxmanches - 1, maxclasses - 1)

    End Sub

    Public Sub tassermanches() 'pour utiliser la mémoire le moins possible
        Dim nClasse, nManche As Integer
        Dim nPassage As Integer
        For nClasse = 0 To (maxclasses - 1)
            For nManche = 0 To (maxmanches - 1)
                ' Copies only the leading block measured by raccourcir; entries that lie after the
                ' first Nothing in a column are not copied.
                For nPassage = 0 To (maxpassages - 1)
                    pointageManchehort(nPassage, nManche, nClasse) = pointageManche(nPassage, nManche, nClasse)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Must follow raccourcir and tassermanches, because slot 1 takes the trimmed array as it
    ''' stands at this point.
    ''' </summary>
    Public Sub rassembler()
        'en matière d'inscrits, on veut conserver toutes les données
        ensemble(0) = inscrits
        ensemble(1) = pointageManchehort
        ensemble(2) = groupeClasses
        ensemble(3) = laCompet

    End Sub

    Public Sub sauvertout(ByVal nomfichier As String)
        ' The ".wpf" extension is appended here, whereas chargertout opens its path exactly as
        ' given.
        Dim nomfich As String = nomfichier + ".wpf"
        Try
            Dim Str As Stream = System.IO.File.Create(nomfich)
            Dim sf1 As New SoapFormatter
            ' Simple assembly style writes assembly names without version details, so a file can
            ' be read by another build of the program.
            sf1.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
            ' The same surrogate selector is used on save and on load, so competition is written
            ' and read through substitutCompet.
            sf1.SurrogateSelector = substituts(sf1)
            sf1.Serialize(Str, ensemble)
            Str.Close()
        Catch ex As Exception
            ' Failures are reported through listedeserreurs and are not rethrown to the caller.
            listedeserreurs(ex.Message, trans("EnrNonFicUtilise") + " - sub sauvertout ")
        End Try

    End Sub

    Public Sub chargertout(ByVal nomfichier As String)
        Dim sf1 As New SoapFormatter
        sf1.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        sf1.SurrogateSelector = substituts(sf1)
        ' Any type name other than competition makes the binder throw, and that exception ends the
        ' load; chargertout itself catches nothing.
        sf1.Binder = New typesCompet
        Dim Str As Stream = System.IO.File.OpenRead(nomfichier)
        ensemble = sf1.Deserialize(Str)
        Str.Close()
        Application.DoEvents()
    End Sub

    ' Mono ne relit pas un Date dans une structure sérialisée : laCompet passe par ce substitut, ses dates en ticks
    Private Function substituts(ByVal sf1 As SoapFormatter) As Runtime.Serialization.SurrogateSelector
        substituts = New Runtime.Serialization.SurrogateSelector
        substituts.AddSurrogate(GetType(competition), sf1.Context, New substitutCompet)
    End Function

    ' Un fichier reçu d'ailleurs ne lie que le type competition (les tableaux de chaînes, types SOAP, ne passent pas ici)
    Private Class typesCompet
        Inherits Runtime.Serialization.SerializationBinder
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Under Option Compare Text this string comparison ignores case; assemblyName is not
            ' examined.
            If typeName = GetType(competition).FullName Then Return GetType(competition)
            Throw New Runtime.Serialization.SerializationException(typeName)
        End Function
    End Class

    Private Class substitutCompet
        Implements Runtime.Serialization.ISerializationSurrogate
        Public Sub GetObjectData(ByVal obj As Object, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializationSurrogate.GetObjectData
            Dim c As competition = obj
            ' Dates are stored as Int64 ticks and six strings under fixed keys, and SetObjectData
            ' must read back exactly the same keys.
            info.AddValue("date1", c.date1.Ticks) : info.AddValue("date2", c.date2.Ticks)
            info.AddValue("nom", c.nom) : info.AddValue("titre", c.titre) : info.AddValue("ville", c.ville)
            info.AddValue("club", c.club) : info.AddValue("classes", c.classes) : info.AddValue("categories", c.categories)
        End Sub
        Public Function SetObjectData(ByVal obj As Object, ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext, ByVal selector As Runtime.Serialization.ISurrogateSelector) As Object Implements Runtime.Serialization.ISerializationSurrogate.SetObjectData
            Dim c As competition
            ' A new value is built and returned instead of filling obj; New Date(ticks) returns
            ' DateTimeKind.Unspecified, so the original Kind is not kept.
            c.date1 = New Date(info.GetInt64("date1")) : c.date2 = New Date(info.GetInt64("date2"))
            c.nom = info.GetString("nom") : c.titre = info.GetString("titre") : c.ville = info.GetString("ville")
            c.club = info.GetString("club") : c.classes = info.GetString("classes") : c.categories = info.GetString("categories")
            Return c
        End Function
    End Class

    Public Sub diviser()
        ' DoEvents between the assignments keeps the window responsive; slot 1 lands in
        ' pointageManchehort, so detassermanches must run afterwards to fill pointageManche.
        inscrits = ensemble(0)
        Application.DoEvents()
        pointageManchehort = ensemble(1)
        Application.DoEvents()
        groupeClasses = ensemble(2)
        Application.DoEvents()
        laCompet = ensemble(3)
        Application.DoEvents()
    End Sub

    Public Sub detassermanches()
        ' Bounds come from the loaded array, so only the saved block is copied, and cells of
        ' pointageManche outside it keep their previous content.
        For nclasse = 0 To pointageManchehort.GetUpperBound(2)
            For nmanche = 0 To pointageManchehort.GetUpperBound(1)
                For npassage = 0 To pointageManchehort.GetUpperBound(0)
                    pointageManche(npassage, nmanche, nclasse) = pointageManchehort(npassage, nmanche, nclasse)
                Next
            Next
        Next
    End Sub
End Module
