Namespace Business


''' <summary>
''' This is the subclass of <see cref="BaseShowContentTablePageRecord"/> class, and implements the objects that represent a single row of database
''' data. Instances of this class are returned by methods of the <see cref="ShowContentTablePage"/> class.
''' </summary>
''' <seealso cref="BaseShowContentTablePageRecord"/>
''' <seealso cref="ShowContentTablePage"/>

<Serializable()> _
Public Class ShowContentTablePageRecord
    Inherits BaseShowContentTablePageRecord
End Class

End Namespace
