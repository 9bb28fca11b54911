#Region "Imports statements"

Option Strict On
Imports System
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Utils

Imports CMSPro.Business

#End Region

Namespace Data
	
	''' <summary>
	''' The ContentUnitDefinitionSqlTable class is a Sql table datasource object.
	''' </summary>
	Public Class ContentUnitDefinitionSqlTable
		Inherits BaseContentUnitDefinitionSqlTable
		
		#Region "Constructors"
		
		#End Region

	End Class
	
End Namespace
