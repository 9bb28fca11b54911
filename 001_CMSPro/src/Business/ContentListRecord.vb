' Declares a serializable record class that adds nothing to BaseContentListRecord.
Imports Microsoft.VisualBasic

Namespace Business
<Serializable()> _
Public Class ContentListRecord
	Inherits BaseContentListRecord
End Class
End Namespace
