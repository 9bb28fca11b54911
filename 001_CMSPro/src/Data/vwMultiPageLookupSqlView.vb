#region "Imports statements"
Imports Microsoft.VisualBasic
Imports BaseClasses.Data.SqlProvider


#end Region

Namespace Data
  
#Region "BaseVwMultiPageLookupSqlView"

    '''	<summary>
    ''' This class is the base class for any tables that are modeled in your database.  
    ''' It is not intended to be instantiated directly.  To obtain an instance of this class, refer to vwMultiPageLookupTable.Instance.
    ''' </summary>
    ''' <remarks>The primary purpose of this class is to create an abstract base representation of a table in your database.</remarks>
    ''' <seealso cref="vwMultiPageLookupTable"></seealso>
    Public Class BaseVwMultiPageLookupSqlView
        Inherits StoredProceduresSQLServerAdapter
#Region "Constructors"
        
        ''' Constructs a new instance of the <c>BaseVwMultiPageLookupSqlView</c> class.
        Public Sub New()
            ' The default constructor leaves connection and application names to the stored
            ' procedures adapter base class.
            MyBase.New()
        End Sub

        ''' Constructs a new instance of the <c>BaseVwMultiPageLookupSqlView</c> class.
        ''' <param name="connectionName">An override to the default connectionname</param>
        Public Sub New(ByVal connectionName as String, ByVal applicationName as String)
            ' Both names go unchanged to the adapter base, which uses them in place of the default
            ' connection.
            MyBase.New(connectionName, applicationName)
        End Sub

#End Region        
    End Class
        
        
#End Region

    ''' <Summary>
    '''   The custom adapter for the view. It is initially empty and inherits everything from
    '''   BaseVwMultiPageLookupSqlView, so view-level customizations go here.
    ''' </Summary>
    Public Class VwMultiPageLookupSqlView
        Inherits BaseVwMultiPageLookupSqlView

    End Class
    
End Namespace
