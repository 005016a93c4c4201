' Stand-in: the real loader fetches strings that the code hides from a reader. This one hides
' nothing and reveals nothing: every index gives String.Empty, so Resources gets an empty base
' name and ToString falls back to its default format.
Namespace AppCore
    Friend Module EmbeddedResourceLoader
        Friend Function GetString(ByVal index As Integer) As String
            Return String.Empty
        End Function
    End Module
End Namespace
