Namespace Business


''' <summary>
''' This is the subclass of <see cref="BaseContentUnitDefinitionTablePageRecord"/> class, and implements the objects that represent a single row of database
''' data. Instances of this class are returned by methods of the <see cref="ContentUnitDefinitionTablePage"/> class.
''' </summary>
''' <seealso cref="BaseContentUnitDefinitionTablePageRecord"/>
''' <seealso cref="ContentUnitDefinitionTablePage"/>

<Serializable()> _
Public Class ContentUnitDefinitionTablePageRecord
    Inherits BaseContentUnitDefinitionTablePageRecord
End Class

End Namespace
