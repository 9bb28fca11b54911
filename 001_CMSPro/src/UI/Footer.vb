Imports System.Web.UI.WebControls

Namespace UI

''' <summary>
''' The page footer (Shared/Footer.ascx) with its copyright line.
''' </summary>
Public Class Footer
    Inherits System.Web.UI.UserControl
    Implements IFooter

    Public ReadOnly Property Copyright() As Literal Implements IFooter.Copyright
        Get
            Return CType(Me.FindControl("Copyright"), Literal)
        End Get
    End Property

    ''' <summary>
    ''' Overridden only so it can implement IFooter.Visible; reading and setting both pass straight
    ''' to the base control.
    ''' </summary>
    Public Overrides Property Visible() As Boolean Implements IFooter.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

End Class
End Namespace
