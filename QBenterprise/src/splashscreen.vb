Public NotInheritable Class splashscreen
    ''' <summary>
    ''' The program's own version, major and minor, as the build stamps it.
    ''' </summary>
    Public LargeRevision As String = CStr(My.Application.Info.Version.Major)
    Public SmallRevision As String = CStr(My.Application.Info.Version.Minor)
End Class
