' Declares an empty subclass of the content list query base, which adds nothing of its own.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Namespace Data

    Public Class ContentListSqlQuery
        Inherits CMSPro.Data.BaseContentListSqlQuery

    End Class
End Namespace
