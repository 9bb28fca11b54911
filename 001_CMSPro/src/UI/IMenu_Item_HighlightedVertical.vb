' Highlighted vertical menu item contract, sharing the LinkButton and visibility members of the
' other item contracts.
Imports BaseClasses
Imports BaseClasses.Client
Imports BaseClasses.Utils

Namespace UI

Public Interface IMenu_Item_HighlightedVertical
    ReadOnly Property Button() As System.Web.UI.WebControls.LinkButton
    Property Visible() As Boolean
End Interface
End Namespace
