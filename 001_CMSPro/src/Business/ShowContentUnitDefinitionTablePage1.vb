' Business record class for ShowContentUnitDefinitionTablePage1 rows, adding nothing to
' BaseShowContentUnitDefinitionTablePage1Record.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports BaseClasses
Imports BaseClasses.Data

Imports CMSPro.Data


Namespace Business
	
<Serializable()> _
Public Class ShowContentUnitDefinitionTablePage1Record
	Inherits BaseShowContentUnitDefinitionTablePage1Record


End Class

End Namespace
