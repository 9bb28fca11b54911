#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Data.SqlProvider
Imports System
Imports System.Data.SqlClient

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Collections

Imports CMSPro.Business

#End Region


Namespace Data


''' <summary>
''' The ContentSectionsSqlTable class inherits objects from the BaseContentSectionsSqlTable
''' class which provides many generically named methods to access any Microsoft SQL Server
''' database. Then it provides methods to specifically access the ContentSections table within
''' its associated Microsoft SQL database.
''' </summary>
Public Class ContentSectionsSqlTable
	Inherits BaseContentSectionsSqlTable


	''' <summary>
	''' This constructor helps initialize this object instance.
	''' </summary>
	Public Sub New()
	End Sub

	
End Class

End Namespace
