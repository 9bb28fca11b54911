Imports System
Imports System.Web.UI.WebControls

Namespace Data

''' <Summary>
'''   The BaseClasses framework provides a number of base tabel classes which provide code for basic database functions like
'''   Select, Update, Insert, Delete and other static functions and properteis. Custom table classes extend from the base classes and
'''   are intially empty but allow you to override and customize the funcationality at the table level.
''' </Summary>
Public Class RolesSqlTable
    Inherits BaseRolesSqlTable

End Class

End Namespace
