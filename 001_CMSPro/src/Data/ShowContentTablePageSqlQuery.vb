#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses.Data.SqlProvider
Imports System

Imports BaseClasses.Data

Imports CMSPro.Business

#End Region


Namespace Data


''' <summary>
''' The ShowContentTablePageSqlQuery class is used to perform custom queries against the database.
''' </summary>
Public Class ShowContentTablePageSqlQuery
	Inherits BaseShowContentTablePageSqlQuery

End Class

End Namespace
