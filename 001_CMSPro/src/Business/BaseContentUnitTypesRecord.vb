' Wraps one row of the content unit types table as a record with typed access to its two columns,
' an integer ID and a string type. Every accessor asks the shared TableUtils object for the
' column, then reads or writes through the base record's GetValue, SetValue or SetString. The
' Get...Value methods return the raw ColumnValue and the Get...FieldValue methods convert it. The
' Specified properties tell a null or missing value apart from a converted one.
#Region "Custom Code that should not be overwritten by code generation."



#End Region

#Region "Imports statements"

Imports BaseClasses
Imports BaseClasses.Data
Imports CMSPro.Business

#End Region

Namespace Business

    <Serializable()> _
    Public Class BaseContentUnitTypesRecord
        Inherits PrimaryKeyRecord

#Region "Table Utils object"

        ''' <summary>
        ''' Shadows hides the base member with one typed as the concrete table, so column members
        ''' such as ContentUnitTypeIDColumn are reachable without casts; it holds the shared
        ''' Instance, so all records use one table object.
        ''' </summary>
        Public Shared Shadows ReadOnly TableUtils As ContentUnitTypesTable = ContentUnitTypesTable.Instance

#End Region ' Table Utils object

#Region "Constructors"

        ''' <summary>
        ''' Both constructors are protected, so instances are only created through derived classes.
        ''' </summary>
        Protected Sub New()

            ' The table is passed up as PrimaryKeyTable so the base record knows which columns and
            ' key it holds.
            Mybase.New(CType(TableUtils, PrimaryKeyTable))


        End Sub


        ' constructor
        Protected Sub New(ByVal record As PrimaryKeyRecord)

            ' Builds from an existing record while binding the new one to this table.
            Mybase.New(record, CType(TableUtils, PrimaryKeyTable))

        End Sub

#End Region

#Region "Virtual Methods"

        Public Function GetContentUnitTypeIDValue() As ColumnValue

            Return Me.GetValue(TableUtils.ContentUnitTypeIDColumn)

        End Function

        Public Function GetContentUnitTypeIDFieldValue() As Integer

            ' Check ContentUnitTypeIDSpecified first when the column may be null, since this
            ' conversion does not report nullness.
            Return Me.GetValue(TableUtils.ContentUnitTypeIDColumn).ToInt32()

        End Function

        Public Sub SetContentUnitTypeIDFieldValue(ByVal val As ColumnValue)

            Me.SetValue(val, TableUtils.ContentUnitTypeIDColumn)

        End Sub

        Public Sub SetContentUnitTypeIDFieldValue(ByVal val As String)

            ' The string overload lets the base class take the text through SetString, whereas the
            ' numeric overloads wrap the number in a ColumnValue first.
            Me.SetString(val, TableUtils.ContentUnitTypeIDColumn)

        End Sub

        Public Sub SetContentUnitTypeIDFieldValue(ByVal val As Double)

            Dim colVal As New ColumnValue(val)
            Me.SetValue(colVal, TableUtils.ContentUnitTypeIDColumn)

        End Sub

        Public Sub SetContentUnitTypeIDFieldValue(ByVal val As Decimal)

            Dim colVal As New ColumnValue(val)
            Me.SetValue(colVal, TableUtils.ContentUnitTypeIDColumn)

        End Sub

        Public Sub SetContentUnitTypeIDFieldValue(ByVal val As Long)

            Dim colVal As New ColumnValue(val)
            Me.SetValue(colVal, TableUtils.ContentUnitTypeIDColumn)

        End Sub

        Public Function GetContentUnitTypeValue() As ColumnValue

            Return Me.GetValue(TableUtils.ContentUnitTypeColumn)

        End Function

        Public Function GetContentUnitTypeFieldValue() As String

            ' Returns only the converted text; ContentUnitTypeSpecified is the way to tell a null
            ' value from this result.
            Return Me.GetValue(TableUtils.ContentUnitTypeColumn).ToString()

        End Function

        Public Sub SetContentUnitTypeFieldValue(ByVal val As ColumnValue)

            Me.SetValue(val, TableUtils.ContentUnitTypeColumn)

        End Sub

        Public Sub SetContentUnitTypeFieldValue(ByVal val As String)

            ' Unlike the ContentUnitType property setter, which uses SetString, this overload
            ' wraps the text in a ColumnValue directly.
            Dim colVal As New ColumnValue(val)
            Me.SetValue(colVal, TableUtils.ContentUnitTypeColumn)

        End Sub


#End Region

#Region "Convenience methods to get/set values of fields"

        Public Property ContentUnitTypeID() As Integer
            Get
                Return Me.GetValue(TableUtils.ContentUnitTypeIDColumn).ToInt32()
            End Get
            Set(ByVal Value As Integer)

                Dim colValue As New ColumnValue(Value)
                Me.SetValue(colValue, TableUtils.ContentUnitTypeIDColumn)
            End Set
        End Property


        Public ReadOnly Property ContentUnitTypeIDSpecified() As Boolean
            Get
                Dim val As ColumnValue = Me.GetValue(TableUtils.ContentUnitTypeIDColumn)
                ' Both a missing ColumnValue and one flagged IsNull count as unspecified, so False
                ' means there is no usable value.
                If val Is Nothing OrElse val.IsNull Then
                    Return False
                End If
                Return True
            End Get
        End Property

        Public ReadOnly Property ContentUnitTypeIDDefault() As String

            Get
                ' Returns the column's declared default as text, not as Integer, so callers must
                ' convert it themselves.
                Return TableUtils.ContentUnitTypeIDColumn.DefaultValue
            End Get
        End Property

        Public Property [ContentUnitType]() As String
            Get
                Return Me.GetValue(TableUtils.ContentUnitTypeColumn).ToString()
            End Get
            Set(ByVal Value As String)
                Me.SetString(Value, TableUtils.ContentUnitTypeColumn)
            End Set
        End Property


        Public ReadOnly Property [ContentUnitTypeSpecified]() As Boolean
            Get
                Dim val As ColumnValue = Me.GetValue(TableUtils.ContentUnitTypeColumn)
                If val Is Nothing OrElse val.IsNull Then
                    Return False
                End If
                Return True
            End Get
        End Property

        Public ReadOnly Property ContentUnitTypeDefault() As String

            Get
                Return TableUtils.ContentUnitTypeColumn.DefaultValue
            End Get
        End Property


#End Region

    End Class

End Namespace
