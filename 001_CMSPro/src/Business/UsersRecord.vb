#Region "Imports statements"

Imports System
Imports System.Web
Imports System.Data.Common
Imports System.Web.Security

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Security

Imports CMSPro.Business
Imports CMSPro.Data

#End Region

Namespace Business

	
''' <summary>
''' The UsersRecord class extends the BaseUsersRecord class and
''' represents a single record of the users table.
''' </summary>
<System.Serializable()> Public Class UsersRecord
	Inherits BaseUsersRecord

	''' <summary>
	''' Parameterless constructor. All column handling comes from BaseUsersRecord.
	''' </summary>
	Public Sub New()
	End Sub
	
End Class
	
End Namespace
