' Data-layer query class that only calls BaseShowContentUnitDefinitionTablePage1SqlQuery's
' parameterless constructor.
Imports System
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data


Namespace Data
	
Public Class ShowContentUnitDefinitionTablePage1SqlQuery
	Inherits BaseShowContentUnitDefinitionTablePage1SqlQuery


    Public Sub New()
        MyBase.New()
    End Sub


End Class

End Namespace
