#Region " Imports "
Imports System

Imports BaseClasses
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Business
Imports CMSPro.Data


#End Region


Namespace Data

	''' <summary>
	''' This class implements a optimized batch based paging model.
	''' </summary>
	Public Class BaseContentUnitDefinitionTablePageSqlQuery
		Inherits DynamicSQLServerAdapter
	
		#Region "Constructors"
		
		''' <summary>
		''' Initializes a new instance of the <see cref="BaseContentUnitDefinitionTablePageSqlQuery"></see> class
		''' for the table adapter class.
		''' </summary>
		Public Sub New()
		End Sub


		''' <summary>
		''' Initializes a new instance of the <see cref="BaseContentUnitDefinitionTablePageSqlQuery"></see> class
		''' for the table adapter class.
		''' </summary>
		Public Sub New(ByVal connectionName As String)
			' Hands the connection name to DynamicSQLServerAdapter. The parameterless constructor
			' leaves the connection to the base class default.
			MyBase.New(connectionName)
		End Sub

		#End Region

	End Class

	
End Namespace
