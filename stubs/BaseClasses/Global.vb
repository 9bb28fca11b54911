' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Application class of the site: closes a database scope (DbUtils) still open at the end of a request.
Imports BaseClasses.Utils

Namespace BaseClasses

    Public Class [Global]
        Inherits HttpApplication

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Sub Init()
            MyBase.Init()
            AddHandler Me.EndRequest, AddressOf CloseDatabaseScope
        End Sub

        Private Sub CloseDatabaseScope(ByVal sender As Object, ByVal e As EventArgs)
            DbUtils.EndAll()
        End Sub
    End Class

End Namespace
