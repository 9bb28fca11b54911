' Declares a dynamic SQL Server query adapter whose two constructors only forward to the base
' class, one of them naming a connection.
#Region "Imports statements"

Imports BaseClasses
Imports BaseClasses.Data
Imports CMSPro.Business

#End Region

Namespace Data

    Public Class BaseShowContentTablePageSqlQuery
        Inherits SqlProvider.DynamicSQLServerAdapter


#Region "Constructors"


        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal connectionName As String)
            MyBase.New(connectionName)
        End Sub

#End Region


    End Class

End Namespace
