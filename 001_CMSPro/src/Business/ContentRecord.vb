' Business record class for content rows; all of its behaviour comes from BaseContentRecord.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports BaseClasses
Imports BaseClasses.Data

Imports CMSPro.Data


Namespace Business
	
<Serializable()> _
Public Class ContentRecord
	Inherits BaseContentRecord
	
	
End Class

End Namespace
