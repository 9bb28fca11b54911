' Theme button contract exposing its read-only LinkButton plus a settable visibility flag.
Imports BaseClasses
Imports BaseClasses.Client
Imports BaseClasses.Utils

Namespace UI

Public Interface IThemeButton
    ReadOnly Property Button() As System.Web.UI.WebControls.LinkButton
    Property Visible() As Boolean
End Interface
End Namespace
