' Declares ProjectsSqlTable, which adds nothing beyond what it inherits from BaseProjectsSqlTable.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses.Data
Imports CMSPro.Business
Imports BaseClasses.Utils

Namespace Data
  
Public Class ProjectsSqlTable
	Inherits BaseProjectsSqlTable

End Class

End Namespace
