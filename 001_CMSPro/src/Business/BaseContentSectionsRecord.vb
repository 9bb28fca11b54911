Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider


Namespace Business

#Region "BaseContentSectionsRecord Class"


''' <summary>
''' The generated superclass for the <see cref="ContentSectionsRecord"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ContentSectionsTable"></see> class.
''' </remarks>
''' <seealso cref="ContentSectionsTable"></seealso>
''' <seealso cref="ContentSectionsRecord"></seealso>

<Serializable()> _
Public class BaseContentSectionsRecord
    inherits PrimaryKeyRecord

    ''' <summary>
    ''' One shared table object for all records of this type. Every getter and setter reaches its
    ''' column through it.
    ''' </summary>
    Public Shared ReadOnly TableUtils As ContentSectionsTable = ContentSectionsTable.Instance

    ''' <summary>
    ''' Protected so records come from ContentSectionsTable methods. Each new record is bound to
    ''' TableUtils.
    ''' </summary>
    Protected Sub New()
        MyBase.New(TableUtils)
    End Sub

    ''' <summary>
    ''' Builds a record from another PrimaryKeyRecord, bound to this table's columns.
    ''' </summary>
    Protected Sub New(ByVal record As PrimaryKeyRecord)
        MyBase.New(record, TableUtils)
    End Sub

	#Region "Convenience methods to get/set values of fields"
	#Region "ContentSectionID"
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  For more information 
	''' on the returned type, see <see cref="GetValue"></see>.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentSectionIDColumn"></seealso>

    Public Function GetContentSectionIDValue() As ColumnValue
        ' Returns the raw ColumnValue, so callers can test IsNull before converting.
        Return GetValue(TableUtils.ContentSectionIDColumn)
    End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentSectionIDColumn"></seealso>

    Public Function GetContentSectionIDFieldValue() As Integer
        ' Converts with ToInt32. Check ContentSectionIDSpecified first when the column may hold
        ' null.
        Return CType(GetValue(TableUtils.ContentSectionIDColumn).ToInt32() , Integer)
    End Function

	
	#End Region

	#Region "ProjectID"
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  For more information 
	''' on the returned type, see <see cref="GetValue"></see>.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ProjectIDColumn"></seealso>

    Public Function GetProjectIDValue() As ColumnValue
        Return GetValue(TableUtils.ProjectIDColumn)
    End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ProjectIDColumn"></seealso>

    Public Function GetProjectIDFieldValue() As Integer
        Return CType(GetValue(TableUtils.ProjectIDColumn).ToInt32() , Integer)
    End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  For more information 
	''' on the passed in value, see <see cref="SetValue"></see>.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ProjectIDColumn"></seealso>

    Overloads Public Sub SetProjectIDFieldValue(ByVal val As ColumnValue)
        SetValue(val, TableUtils.ProjectIDColumn)
    End Sub

    Overloads Public Sub SetProjectIDFieldValue(ByVal val As string)
        ' Unlike the numeric overloads, text goes to SetString instead of being wrapped in a
        ' ColumnValue.
        SetString(val, TableUtils.ProjectIDColumn)
    End Sub

    Overloads Public Sub SetProjectIDFieldValue(ByVal val As Double)
        ' Double, Decimal and Long all target a column that is read back as Integer, so values set
        ' here should fit in Integer.
        Dim colValue As ColumnValue = New ColumnValue(val)
        SetValue(colValue, TableUtils.ProjectIDColumn)
    End Sub

    Overloads Public Sub SetProjectIDFieldValue(ByVal val As Decimal)
        Dim colValue As ColumnValue = New ColumnValue(val)
        SetValue(colValue, TableUtils.ProjectIDColumn)
    End Sub

    Overloads Public Sub SetProjectIDFieldValue(ByVal val As Long)
        Dim colValue As ColumnValue = New ColumnValue(val)
        SetValue(colValue, TableUtils.ProjectIDColumn)
    End Sub

	#End Region

	#Region "SectionName"
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  For more information 
	''' on the returned type, see <see cref="GetValue"></see>.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.SectionNameColumn"></seealso>

    Public Function GetSectionNameValue() As ColumnValue
        Return GetValue(TableUtils.SectionNameColumn)
    End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  
	''' </summary>
	''' <seealso cref="ContentSectionsTable.SectionNameColumn"></seealso>

    Public Function GetSectionNameFieldValue() As String
        ' Always returns a string built with ToString. Use SectionNameSpecified to tell a null
        ' column from text.
        Return GetValue(TableUtils.SectionNameColumn).ToString()
    End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  For more information 
	''' on the passed in value, see <see cref="SetValue"></see>.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.SectionNameColumn"></seealso>

    Public Overloads Sub SetSectionNameFieldValue(ByVal val As ColumnValue)
        SetValue(val, TableUtils.SectionNameColumn)
    End Sub
	
    Public Overloads Sub SetSectionNameFieldValue(ByVal val As String)
        ' Unlike the SectionName property setter, which calls SetString, this overload wraps the
        ' text in a ColumnValue.
        Dim colValue As ColumnValue = New ColumnValue(val)
        SetValue(colValue, TableUtils.SectionNameColumn)
    End Sub

	#End Region

	#Region "ContentOwner"
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  For more information 
	''' on the returned type, see <see cref="GetValue"></see>.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentOwnerColumn"></seealso>

    Public Function GetContentOwnerValue() As ColumnValue
        Return GetValue(TableUtils.ContentOwnerColumn)
    End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentOwnerColumn"></seealso>

    Public Function GetContentOwnerFieldValue() As Integer
        ' Read as Integer, like ProjectID. Check ContentOwnerSpecified first when the owner may be
        ' unset.
        Return CType(GetValue(TableUtils.ContentOwnerColumn).ToInt32() , Integer)
    End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' does NOT provide access to the column itself.  For more information 
	''' on the passed in value, see <see cref="SetValue"></see>.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentOwnerColumn"></seealso>

    Overloads Public Sub SetContentOwnerFieldValue(ByVal val As ColumnValue)
        SetValue(val, TableUtils.ContentOwnerColumn)
    End Sub

    Overloads Public Sub SetContentOwnerFieldValue(ByVal val As string)
        ' Text goes to SetString. The Double, Decimal and Long overloads wrap the value in a
        ' ColumnValue.
        SetString(val, TableUtils.ContentOwnerColumn)
    End Sub

    Overloads Public Sub SetContentOwnerFieldValue(ByVal val As Double)
        Dim colValue As ColumnValue = New ColumnValue(val)
        SetValue(colValue, TableUtils.ContentOwnerColumn)
    End Sub

    Overloads Public Sub SetContentOwnerFieldValue(ByVal val As Decimal)
        Dim colValue As ColumnValue = New ColumnValue(val)
        SetValue(colValue, TableUtils.ContentOwnerColumn)
    End Sub

    Overloads Public Sub SetContentOwnerFieldValue(ByVal val As Long)
        Dim colValue As ColumnValue = New ColumnValue(val)
        SetValue(colValue, TableUtils.ContentOwnerColumn)
    End Sub

	#End Region

	#End Region

	#Region "Convenience methods to get field names"

	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentSectionIDColumn"></seealso>

    Public Property ContentSectionID() As Integer
        Get
            Return CType(GetValue(TableUtils.ContentSectionIDColumn).ToInt32() , Integer)
        End Get
        Set

            ' The Integer is wrapped in a ColumnValue and stored through SetValue. The key column
            ' is written the same way as any other field.
            Dim val As ColumnValue = New ColumnValue(value)
            SetValue(val, TableUtils.ContentSectionIDColumn)
        End Set
    End Property


	''' <summary>
	''' This is a convenience property that provides access to the value of the associated column
	''' in cases where the value may be null.  If the value is null, it remains null in the object model.
	''' </summary>
	''' <remarks>In most cases, <see cref="ContentSectionID"></see> should be used.  If the value
	''' is null, <see cref="ColumnValue.IsNull"></see> returns true.</remarks>
	''' <seealso cref="ContentSectionsTable.ContentSectionIDColumn"></seealso>

    Public ReadOnly Property ContentSectionIDSpecified() As Boolean
        Get
            Dim val as ColumnValue = GetValue(TableUtils.ContentSectionIDColumn)
            ' Both Nothing and a null column value count as not specified.
            If val Is Nothing OrElse val.IsNull Then
                Return False
            End If
            Return True
        End Get
    End Property

	''' <summary>
	''' This is a convenience property that provides direct access to the
	''' default value of the column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentSectionIDColumn"></seealso>
	''' <seealso cref="ContentSectionID"></seealso>
	''' <seealso cref="ContentSectionIDSpecified"></seealso>

    Public ReadOnly Property ContentSectionIDDefault() As String
        Get
            ' Returns the default declared on the column, as a string, whatever the column's type.
            Return TableUtils.ContentSectionIDColumn.DefaultValue
        End Get
    End Property

	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ProjectIDColumn"></seealso>

    Public Property ProjectID() As Integer
        Get
            Return CType(GetValue(TableUtils.ProjectIDColumn).ToInt32() , Integer)
        End Get
        Set

            ' Same path as SetProjectIDFieldValue with a ColumnValue. Both store through SetValue.
            Dim val As ColumnValue = New ColumnValue(value)
            SetValue(val, TableUtils.ProjectIDColumn)
        End Set
    End Property


	''' <summary>
	''' This is a convenience property that provides access to the value of the associated column
	''' in cases where the value may be null.  If the value is null, it remains null in the object model.
	''' </summary>
	''' <remarks>In most cases, <see cref="ProjectID"></see> should be used.  If the value
	''' is null, <see cref="ColumnValue.IsNull"></see> returns true.</remarks>
	''' <seealso cref="ContentSectionsTable.ProjectIDColumn"></seealso>

    Public ReadOnly Property ProjectIDSpecified() As Boolean
        Get
            Dim val as ColumnValue = GetValue(TableUtils.ProjectIDColumn)
            If val Is Nothing OrElse val.IsNull Then
                Return False
            End If
            Return True
        End Get
    End Property

	''' <summary>
	''' This is a convenience property that provides direct access to the
	''' default value of the column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ProjectIDColumn"></seealso>
	''' <seealso cref="ProjectID"></seealso>
	''' <seealso cref="ProjectIDSpecified"></seealso>

    Public ReadOnly Property ProjectIDDefault() As String
        Get
            Return TableUtils.ProjectIDColumn.DefaultValue
        End Get
    End Property

	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.SectionNameColumn"></seealso>

    Public Property SectionName() As String
        Get
            Return GetValue(TableUtils.SectionNameColumn).ToString()
        End Get
        Set

            ' Text goes through SetString here, not through a ColumnValue as in
            ' SetSectionNameFieldValue(String).
            SetString(Value, TableUtils.SectionNameColumn)
        End Set
    End Property


	''' <summary>
	''' This is a convenience property that provides access to the value of the associated column
	''' in cases where the value may be null.  If the value is null, it remains null in the object model.
	''' </summary>
	''' <remarks>In most cases, <see cref="SectionName"></see> should be used.  If the value
	''' is null, <see cref="ColumnValue.IsNull"></see> returns true.</remarks>
	''' <seealso cref="ContentSectionsTable.SectionNameColumn"></seealso>

    Public ReadOnly Property SectionNameSpecified() As Boolean
        Get
            Dim val as ColumnValue = GetValue(TableUtils.SectionNameColumn)
            If val Is Nothing OrElse val.IsNull Then
                Return False
            End If
            Return True
        End Get
    End Property

	''' <summary>
	''' This is a convenience property that provides direct access to the
	''' default value of the column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.SectionNameColumn"></seealso>
	''' <seealso cref="SectionName"></seealso>
	''' <seealso cref="SectionNameSpecified"></seealso>

    Public ReadOnly Property SectionNameDefault() As String
        Get
            Return TableUtils.SectionNameColumn.DefaultValue
        End Get
    End Property

	''' <summary>
	''' This is a convenience property that provides direct access to the value of the associated column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentOwnerColumn"></seealso>

    Public Property ContentOwner() As Integer
        Get
            Return CType(GetValue(TableUtils.ContentOwnerColumn).ToInt32() , Integer)
        End Get
        Set

            Dim val As ColumnValue = New ColumnValue(value)
            SetValue(val, TableUtils.ContentOwnerColumn)
        End Set
    End Property


	''' <summary>
	''' This is a convenience property that provides access to the value of the associated column
	''' in cases where the value may be null.  If the value is null, it remains null in the object model.
	''' </summary>
	''' <remarks>In most cases, <see cref="ContentOwner"></see> should be used.  If the value
	''' is null, <see cref="ColumnValue.IsNull"></see> returns true.</remarks>
	''' <seealso cref="ContentSectionsTable.ContentOwnerColumn"></seealso>

    Public ReadOnly Property ContentOwnerSpecified() As Boolean
        Get
            ' Same null test as the other Specified properties.
            Dim val as ColumnValue = GetValue(TableUtils.ContentOwnerColumn)
            If val Is Nothing OrElse val.IsNull Then
                Return False
            End If
            Return True
        End Get
    End Property

	''' <summary>
	''' This is a convenience property that provides direct access to the
	''' default value of the column.
	''' </summary>
	''' <seealso cref="ContentSectionsTable.ContentOwnerColumn"></seealso>
	''' <seealso cref="ContentOwner"></seealso>
	''' <seealso cref="ContentOwnerSpecified"></seealso>

    Public ReadOnly Property ContentOwnerDefault() As String
        Get
            Return TableUtils.ContentOwnerColumn.DefaultValue
        End Get
    End Property

	#End Region

	
End Class

#End Region

End Namespace
