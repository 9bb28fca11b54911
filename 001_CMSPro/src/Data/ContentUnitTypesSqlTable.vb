Imports BaseClasses.Data.SqlProvider

Namespace Data
''' <summary>
''' The ContentUnitTypesSqlTable class extends BaseContentUnitTypesSqlTable
''' and can override its database operations if changes are required.
''' </summary>
Public Class ContentUnitTypesSqlTable
    Inherits BaseContentUnitTypesSqlTable

    ''' <summary>
    ''' Empty constructor. Every database operation comes from BaseContentUnitTypesSqlTable.
    ''' </summary>
    Public Sub New()
    End Sub 'New

End Class ' End ContentUnitTypesSqlTable class.
End Namespace
