Imports BaseClasses
Imports BaseClasses.Client
Imports BaseClasses.Utils

Namespace UI

Public Interface IFooter
    ''' <summary>
    ''' Read-only: callers can change the Literal control but cannot replace it.
    ''' </summary>
    ReadOnly Property Copyright() As System.Web.UI.WebControls.Literal
    Property Visible() As Boolean
End Interface
End Namespace
