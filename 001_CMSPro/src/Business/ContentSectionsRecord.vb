Imports System


Namespace Business

''' <summary>
''' This is the subclass of <see cref="BaseContentSectionsRecord"/> class, and implements the objects that represent a single row of database
''' data. Instances of this class are returned by methods of the <see cref="ContentSectionsTable"/> class.
''' </summary>
''' <seealso cref="BaseContentSectionsRecord"/>
''' <seealso cref="ContentSectionsTable"/>

<Serializable()> _
Public Class ContentSectionsRecord
	Inherits BaseContentSectionsRecord

	
End Class
End Namespace
