' Supplies the one shared instance that every shared helper in BaseShowContentTablePageQuery
' queries through.
Imports System
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data

Namespace Business
	<Serializable()> _
	Public Class ShowContentTablePageQuery
		Inherits BaseShowContentTablePageQuery
		Public Shared ReadOnly Instance As New ShowContentTablePageQuery()
		
	End Class
End Namespace
