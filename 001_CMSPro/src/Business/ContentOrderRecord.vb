' A serializable record class that adds only a public parameterless constructor to its base.
Imports Microsoft.VisualBasic
Imports System.Web


Namespace Business
<Serializable()> _
Public Class ContentOrderRecord
    Inherits BaseContentOrderRecord
    
    Public Sub New()
    End Sub


End Class
End Namespace
