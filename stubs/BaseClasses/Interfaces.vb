' Stand-in for the generator's runtime library BaseClasses, written from its callers (CMSPro).
' Interfaces of the namespace BaseClasses, implemented by the tables and records.
Imports System.Collections
Imports BaseClasses.Data

Namespace BaseClasses

    Public Interface ISingleton
    End Interface

    Public Interface IRecord
        Function GetString(ByVal col As BaseColumn) As String
        Function EvaluateExpression(ByVal expression As String) As Object
    End Interface

    Public Interface IPrimaryKeyRecord
        Inherits IRecord
        Sub SetString(ByVal value As String, ByVal col As BaseColumn)
        Sub Create()
        Function GetID() As KeyValue
    End Interface

    Public Interface ITable
        Function GetRecordList(ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ArrayList
        Function GetRecordList(ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRows As Integer) As ArrayList
    End Interface

    Public Interface IUserTable
        Inherits ITable
        ReadOnly Property UserIdColumn() As BaseColumn
    End Interface

    Public Interface IUserIdentityTable
        Inherits IUserTable
        ReadOnly Property UserNameColumn() As BaseColumn
        ReadOnly Property UserPasswordColumn() As BaseColumn
        ReadOnly Property UserEmailColumn() As BaseColumn
        Function GetUserRoleTable() As IUserRoleTable
        Overloads Function GetRecordList(ByVal userId As String, ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageNumber As Integer, ByVal batchSize As Integer, Optional ByRef totalRows As Integer = 0) As ArrayList
        Overloads Function GetRecordList(ByVal userName As String, ByVal userPassword As String, ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageNumber As Integer, ByVal batchSize As Integer, Optional ByRef totalRows As Integer = 0) As ArrayList
    End Interface

    Public Interface IUserRoleTable
        Inherits IUserTable
        ReadOnly Property UserRoleColumn() As BaseColumn
    End Interface

    Public Interface IUserIdentityRecord
        Function GetUserId() As String
        Function GetUserName() As String
        Function GetUserPassword() As String
        Function GetUserEmail() As String
        Function GetUserRoles() As String()
    End Interface

    Public Interface IUserRoleRecord
        Function GetUserId() As String
        Function GetUserRole() As String
    End Interface

End Namespace
