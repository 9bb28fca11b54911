' Declares an empty class in the Data namespace with no members.
Imports Microsoft.VisualBasic

Namespace Data
Public Class DataPlaceHolder

End Class
End Namespace
