' Menu item contract exposing its read-only LinkButton and a settable visibility flag.
Imports BaseClasses
Imports BaseClasses.Client
Imports BaseClasses.Utils

Namespace UI

Public Interface IMenu_Item
    ReadOnly Property Button() As System.Web.UI.WebControls.LinkButton
    Property Visible() As Boolean
End Interface
End Namespace
