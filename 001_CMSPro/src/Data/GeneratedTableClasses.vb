Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider


Namespace Data

  
	''' <summary>
	''' The class is an implementation of the Stored Procedure Adapter pattern. 
	''' It is responsible for mapping database byte streams into business objects 
	''' (UsersRecord) and stored procedure calls into CLR method calls. 
	''' Stored procedures are a select, insert, update, delete SQL statement 
	''' wrapped up in a database procedure. Encapsulating the data access code 
	''' in stored procedures and providing an adapter class is considered by
	''' some developers to be a best practice.
	''' </summary>
	''' <remarks>
	''' The BaseUsersSqlTable should not be used in the business layer. It has no knowledge 
	''' of the object relationships in the business layer and will return DataSets 
	''' from the stored procedure calls instead of 
	''' Users business objects.
	''' </remarks>
	''' <seealso cref="UsersSqlTable" />
Public Class BaseUsersSqlTable
	Inherits StoredProceduresSQLServerAdapter


#Region "Constructors"

    Public Sub New() 
        MyBase.New()
    End Sub

    Public Sub New(Byval connectionName As String, Byval applicationName As String)
        MyBase.New(connectionName, applicationName)
    End Sub

#End Region


End Class

End Namespace


  
Namespace Data

    Public Class ContentUnitSqlTable
        Inherits BaseContentUnitSqlTable

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    Public Class ContentOrderSqlTable
        Inherits BaseContentOrderSqlTable

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

End Namespace
