Option Strict Off
Imports BaseClasses.Data.SqlProvider
Imports System
Imports BaseClasses
Imports BaseClasses.Data

Namespace Data

#Region "BaseProjectsSqlTable Class"

    ''' <summary>
    ''' The generated superclass for the <see cref="ProjectsSqlTable"></see> class.
    ''' </summary>
    ''' <remarks>
    ''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
    ''' use the Methods provided by <see cref="ProjectsSqlTable"></see>.
    ''' </remarks>
    ''' <seealso cref="ProjectsSqlTable"></seealso>

    Public Class BaseProjectsSqlTable
        Inherits StoredProceduresSQLServerAdapter

#Region "Shared Methods"

        ''' This method uses the default connection information
        Public Sub New()
            MyBase.New()
        End Sub

        ''' This constructor overrides the default connection
        Public Sub New(ByVal connectionName As String, ByVal applicationName As String)
            ' Both names go to the base adapter unchanged. This class adds no checks of its own,
            ' so an empty or unknown name is dealt with by the adapter.
            MyBase.New(connectionName, applicationName)
        End Sub

#End Region

    End Class

#End Region

End Namespace
