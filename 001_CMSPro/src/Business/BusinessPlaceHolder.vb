' Declares an empty class with no members, base type or behavior.
Imports Microsoft.VisualBasic

Namespace Business
Public Class BusinessPlaceHolder

End Class
End Namespace
