' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
Imports System.Globalization

Namespace BaseClasses.Utils

    Public Class StringUtils

        Public Shared Function InvariantLCase(ByVal s As String) As String
            If s Is Nothing Then Return Nothing
            Return s.ToLowerInvariant()
        End Function

        Public Shared Function InvariantUCase(ByVal s As String) As String
            If s Is Nothing Then Return Nothing
            Return s.ToUpperInvariant()
        End Function
    End Class

End Namespace
