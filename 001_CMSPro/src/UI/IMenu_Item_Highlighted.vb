' Highlighted menu item contract with a read-only LinkButton and a get/set visibility property.
Imports BaseClasses
Imports BaseClasses.Client
Imports BaseClasses.Utils

Namespace UI

Public Interface IMenu_Item_Highlighted
    ReadOnly Property Button() As System.Web.UI.WebControls.LinkButton
    Property Visible() As Boolean
End Interface
End Namespace
