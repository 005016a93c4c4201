' Stand-in: the real table holds strings that the code hides from a reader. This one reveals
' nothing: index n gives the token "cp" & n, a valid XML element name and file name, so that
' LoadXML reads back what LuuXML writes.
Namespace Global.App
    Public Module StringTable
        Public Function cp(ByVal index As Integer) As String
            Return "cp" & index
        End Function
    End Module
End Namespace
