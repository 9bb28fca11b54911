Namespace Business


''' <summary>
''' This is the subclass of <see cref="BaseContentUnitTypesRecord"/> class, and implements the objects that represent a single row of database
''' data. Instances of this class are returned by methods of the <see cref="ContentUnitTypes"/> class.
''' </summary>
''' <seealso cref="BaseContentUnitTypesRecord"/>
''' <seealso cref="ContentUnitTypes"/>

<Serializable()> _
Public Class ContentUnitTypesRecord
    Inherits BaseContentUnitTypesRecord
End Class

End Namespace
