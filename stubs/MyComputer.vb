Imports System.Collections.ObjectModel
Imports System.IO

' MyComputer.vb - stand-in for My.Computer.FileSystem.GetFiles of the Visual Basic run-time, which the
' flash test's stress read (Flashtest_schreibenlesen.speichertest_lesen_stresstest) calls on a drive
' root such as "E:\". Mono's run-time throws there (FileSystem.GetLongPath, from NormalizePath), so this
' partial of the program's My.MyComputer shadows FileSystem with a class holding GetFiles only, which
' lists through System.IO, where the file-name library (stubs/winpath.c) serves the drive letters.
' Built into the program (src/USBCopy.vbproj). No other member of My.Computer.FileSystem is called.
Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New MyFileSystem
    End Class

    Friend Class MyFileSystem

        ''' <summary>The files under directory that match the first wildcard (its one caller names one), or every file.</summary>
        Public Function GetFiles(ByVal directory As String, ByVal searchType As FileIO.SearchOption, ByVal ParamArray wildcards() As String) As ReadOnlyCollection(Of String)
            Return Array.AsReadOnly(System.IO.Directory.GetFiles(directory, If(wildcards.Length > 0, wildcards(0), "*"), If(searchType = FileIO.SearchOption.SearchAllSubDirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)))
        End Function

    End Class

End Namespace
