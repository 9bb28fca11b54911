' Menu control contract; its only member gets or sets visibility.
Imports BaseClasses
Imports BaseClasses.Client
Imports BaseClasses.Utils

Namespace UI

Public Interface IMenu
    Property Visible() As Boolean
End Interface
End Namespace
