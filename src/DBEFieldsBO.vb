Imports System.Text.RegularExpressions

Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.Security
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports System.ComponentModel

''' <summary>
''' Business object for the DBEFields table. Each typed property reads or writes a column of
''' CurrentRow, the row the object is positioned on. The shared tables built in the shared
''' constructor describe the 21 columns to the base class. The query methods fill or read rows from
''' DBEFields. The two rule handlers near the end validate the current row before a save. A new
''' column must be added in step across all of these places.
''' </summary>
Public Class DBEFieldsBO
    Inherits BusinessLayer
    Implements IProfile


    ''' <summary>
    ''' Members 0 to 20 follow the column order used in the shared constructor, CreateTableSchema
    ''' and AllFieldNames.
    ''' </summary>
    Public Enum DBEFieldsBOFieldNames
        fld_pk = 0
        fld_tbl_pk = 1
        fld_name = 2
        fld_desc = 3
        fld_comment = 4
        fld_type = 5
        fld_size = 6
        fld_precision = 7
        fld_scale = 8
        fld_identity = 9
        fld_identityseed = 10
        fld_identityincrement = 11
        fld_primarykey = 12
        fld_allownull = 13
        fld_PrimaryKeyUpdatable = 14
        fld_IsFileStream = 15
        fld_IsFileStreamRowGuid = 16
        fld_rank = 17
        fld_defaultvalue = 18
        fld_RowGuid = 19
        ''' <summary>
        ''' CUSTOM_FIELD comes after this member with no initializer, so it takes the value 21. Any
        ''' new column member placed before it moves CUSTOM_FIELD to a higher value.
        ''' </summary>
        fld_timestamp = 20

        ''' <summary>
        ''' Has no column. _FieldEnums maps it, but the descriptor's GetValue and SetValue throw for
        ''' it.
        ''' </summary>
        [CUSTOM_FIELD]
    End Enum


    ''' <summary>
    ''' Creates args typed on this class's enum. OnCheckFieldSecurity casts back to that type, so
    ''' both must use the same type argument.
    ''' </summary>
    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        ' The Field argument arrives as System.Enum and is passed on unchanged. The generic
        ' argument is what fixes the type that handlers of CheckFieldSecurity see.
        Return New CheckFieldSecurityEventArgs(Of DBEFieldsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    ''' <summary>
    ''' Handlers receive args typed on DBEFieldsBOFieldNames, so they can test the field with a
    ''' plain enum comparison and need no cast. This event is raised only through
    ''' OnCheckFieldSecurity below.
    ''' </summary>
    Public Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEFieldsBOFieldNames))


    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As VelmeNex.StrataFrame.Business.CheckFieldSecurityEventArgsBase)
        ' The direct CType throws InvalidCastException if the args are of any other generic type.
        ' When no handler is attached, RaiseEvent does nothing.
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEFieldsBOFieldNames)))
    End Sub


#Region "Custom Property Descriptor Class"
    ''' <summary>
    ''' Gives data binding typed access to each property, routed by the enum member. Any member not
    ''' handled throws BusinessLayerException.
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEFieldsBOFieldNames)

        ''' <summary>
        ''' All descriptor instances share this one Type object. ComponentType returns it, which
        ''' tells binding that these descriptors apply to DBEFieldsBO objects.
        ''' </summary>
        Private Shared _ComponentType As Type = GetType(DBEFieldsBO)

        ''' <summary>
        ''' Each instance serves exactly one column. The shared constructor creates one per typed
        ''' property and stores it under the property's name.
        ''' </summary>
        Public sub New( _
        ByVal field As DBEFieldsBOFieldNames, _
        ByVal fieldType As Type)

            ' The base keeps the field and type. GetValue and SetValue read the field back through
            ' the inherited Field property to pick their branch.
            MyBase.new(field, fieldType)
        End Sub


        ''' <summary>
        ''' Each branch reads the typed property, which reads CurrentRow. The value returned
        ''' therefore belongs to whatever row the object is positioned on when binding calls in, and
        ''' it comes back boxed as Object.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Select Case Field
                Case DBEFieldsBOFieldNames.fld_pk
                    ' CType on the component throws InvalidCastException if binding passes an
                    ' object that is not a DBEFieldsBO. Every branch below has the same
                    ' requirement.
                    Return CType(component, DBEFieldsBO).fld_pk
                Case DBEFieldsBOFieldNames.fld_tbl_pk
                    Return CType(component, DBEFieldsBO).fld_tbl_pk
                Case DBEFieldsBOFieldNames.fld_name
                    Return CType(component, DBEFieldsBO).fld_name
                Case DBEFieldsBOFieldNames.fld_desc
                    Return CType(component, DBEFieldsBO).fld_desc
                Case DBEFieldsBOFieldNames.fld_comment
                    Return CType(component, DBEFieldsBO).fld_comment
                Case DBEFieldsBOFieldNames.fld_type
                    Return CType(component, DBEFieldsBO).fld_type
                Case DBEFieldsBOFieldNames.fld_size
                    Return CType(component, DBEFieldsBO).fld_size
                Case DBEFieldsBOFieldNames.fld_precision
                    Return CType(component, DBEFieldsBO).fld_precision
                Case DBEFieldsBOFieldNames.fld_scale
                    Return CType(component, DBEFieldsBO).fld_scale
                Case DBEFieldsBOFieldNames.fld_identity
                    Return CType(component, DBEFieldsBO).fld_identity
                Case DBEFieldsBOFieldNames.fld_identityseed
                    Return CType(component, DBEFieldsBO).fld_identityseed
                Case DBEFieldsBOFieldNames.fld_identityincrement
                    Return CType(component, DBEFieldsBO).fld_identityincrement
                Case DBEFieldsBOFieldNames.fld_primarykey
                    Return CType(component, DBEFieldsBO).fld_primarykey
                Case DBEFieldsBOFieldNames.fld_allownull
                    Return CType(component, DBEFieldsBO).fld_allownull
                Case DBEFieldsBOFieldNames.fld_PrimaryKeyUpdatable
                    Return CType(component, DBEFieldsBO).fld_PrimaryKeyUpdatable
                Case DBEFieldsBOFieldNames.fld_IsFileStream
                    Return CType(component, DBEFieldsBO).fld_IsFileStream
                Case DBEFieldsBOFieldNames.fld_IsFileStreamRowGuid
                    Return CType(component, DBEFieldsBO).fld_IsFileStreamRowGuid
                Case DBEFieldsBOFieldNames.fld_rank
                    Return CType(component, DBEFieldsBO).fld_rank
                Case DBEFieldsBOFieldNames.fld_defaultvalue
                    Return CType(component, DBEFieldsBO).fld_defaultvalue
                Case DBEFieldsBOFieldNames.fld_RowGuid
                    Return CType(component, DBEFieldsBO).fld_RowGuid
                Case DBEFieldsBOFieldNames.fld_timestamp
                    Return CType(component, DBEFieldsBO).fld_timestamp
                ' Every member from fld_pk to fld_timestamp has a branch above. Only CUSTOM_FIELD,
                ' or an integer cast to the enum outside 0 to 20, reaches this line.
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function


        ''' <summary>
        ''' CType converts the incoming object to the property's type, and Nothing becomes 0, False
        ''' or the zero date for value types. A value that cannot be converted throws
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes go through the typed property setters rather than the row. A value written by
            ' binding therefore raises the same changed event as a direct assignment, and only
            ' when it differs from the stored value.
            Select Case Field
                Case DBEFieldsBOFieldNames.fld_pk
                    ' VB conversion rules apply here. A boxed Integer passes straight through, and
                    ' numeric text such as "12" is converted. Text such as "abc" throws
                    ' InvalidCastException.
                    CType(component, DBEFieldsBO).fld_pk = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_tbl_pk
                    CType(component, DBEFieldsBO).fld_tbl_pk = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_name
                    ' Numbers and other values become their text, and Nothing stays Nothing. The
                    ' typed setter then compares the stored object with this string.
                    CType(component, DBEFieldsBO).fld_name = CType(value, String)
                Case DBEFieldsBOFieldNames.fld_desc
                    CType(component, DBEFieldsBO).fld_desc = CType(value, String)
                Case DBEFieldsBOFieldNames.fld_comment
                    CType(component, DBEFieldsBO).fld_comment = CType(value, String)
                Case DBEFieldsBOFieldNames.fld_type
                    CType(component, DBEFieldsBO).fld_type = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_size
                    CType(component, DBEFieldsBO).fld_size = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_precision
                    CType(component, DBEFieldsBO).fld_precision = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_scale
                    CType(component, DBEFieldsBO).fld_scale = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_identity
                    ' A numeric value converts as 0 to False and any other number to True. True
                    ' and False text is accepted as well.
                    CType(component, DBEFieldsBO).fld_identity = CType(value, Boolean)
                Case DBEFieldsBOFieldNames.fld_identityseed
                    CType(component, DBEFieldsBO).fld_identityseed = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_identityincrement
                    CType(component, DBEFieldsBO).fld_identityincrement = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_primarykey
                    CType(component, DBEFieldsBO).fld_primarykey = CType(value, Boolean)
                Case DBEFieldsBOFieldNames.fld_allownull
                    CType(component, DBEFieldsBO).fld_allownull = CType(value, Boolean)
                Case DBEFieldsBOFieldNames.fld_PrimaryKeyUpdatable
                    CType(component, DBEFieldsBO).fld_PrimaryKeyUpdatable = CType(value, Boolean)
                Case DBEFieldsBOFieldNames.fld_IsFileStream
                    CType(component, DBEFieldsBO).fld_IsFileStream = CType(value, Boolean)
                Case DBEFieldsBOFieldNames.fld_IsFileStreamRowGuid
                    CType(component, DBEFieldsBO).fld_IsFileStreamRowGuid = CType(value, Boolean)
                Case DBEFieldsBOFieldNames.fld_rank
                    CType(component, DBEFieldsBO).fld_rank = CType(value, Integer)
                Case DBEFieldsBOFieldNames.fld_defaultvalue
                    CType(component, DBEFieldsBO).fld_defaultvalue = CType(value, String)
                Case DBEFieldsBOFieldNames.fld_RowGuid
                    CType(component, DBEFieldsBO).fld_RowGuid = CType(value, Boolean)
                Case DBEFieldsBOFieldNames.fld_timestamp
                    ' Text is parsed as a date under VB conversion rules using the current
                    ' culture. A value that cannot be read as a date throws InvalidCastException.
                    CType(component, DBEFieldsBO).fld_timestamp = CType(value, Date)
                ' Also reached by any integer cast to the enum outside 0 to 20, not only by
                ' CUSTOM_FIELD.
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Sub


        ''' <summary>
        ''' This is overridden so the framework's descriptor reports DBEFieldsBO as the owning type.
        ''' Without it, binding could not tell which class these property descriptors describe.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return _ComponentType
            End Get
        End Property
    End Class
#End Region


    ''' <summary>
    ''' When not Nothing, this container is disposed in Dispose before the base, and only on the
    ''' disposing path.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The single key column. PrimaryKeyFields hands out this same array instance, so changing one
    ''' of its elements changes it for every DBEFieldsBO.
    ''' </summary>
    Private Shared _PrimaryKeyFields As String() = {"fld_pk"}
    ''' <summary>
    ''' These shared collections are built once, in the shared constructor, before any instance
    ''' exists. The overriding properties below return the objects themselves, not copies, so every
    ''' instance reads the same entries.
    ''' </summary>
    Private Shared _AllFieldsList As List(Of String)
    Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Private Shared _FieldLengths As Dictionary(Of String, Integer)
    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
    ''' <summary>
    ''' Starts False and is flipped to True on the first read of AreCustomDescriptorsEvaluated, from
    ''' any instance.
    ''' </summary>
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    ''' <summary>
    ''' Keyed by property name. It is handed to the base through the PropertyDescriptors override.
    ''' </summary>
    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary

    ''' <summary>
    ''' An optional link to the owning profile. SetDefaultValues reads it when a new row is created.
    ''' </summary>
    Private _ParentProfile As DBEProfileBO
    ''' <summary>
    ''' False by default, so both rule handlers do their normal work unless a caller sets
    ''' SkipRulesCheck.
    ''' </summary>
    Private _SkipRulesCheck As Boolean = False

    ''' <summary>
    ''' Adding a column means adding it to every table here, to the enum, to both descriptor Select
    ''' Case blocks, to the properties, to CreateTableSchema and to AllFieldNames.
    ''' </summary>
    Shared Sub New()
        ' 26 is only the starting capacity; 21 descriptors are added.
        _PropertyDescriptors = New PropertyDescriptorDictionary(26)
        ' The key string must equal the property name, and the Type must equal the property's
        ' return type. SetValue converts incoming values to the property's type, so a mismatch
        ' here would describe the column with one type while storing another.
        _PropertyDescriptors.Add("fld_pk", New FieldDescriptor(DBEFieldsBOFieldNames.fld_pk, GetType(Integer)))
        _PropertyDescriptors.Add("fld_tbl_pk", New FieldDescriptor(DBEFieldsBOFieldNames.fld_tbl_pk, GetType(Integer)))
        _PropertyDescriptors.Add("fld_name", New FieldDescriptor(DBEFieldsBOFieldNames.fld_name, GetType(String)))
        _PropertyDescriptors.Add("fld_desc", New FieldDescriptor(DBEFieldsBOFieldNames.fld_desc, GetType(String)))
        _PropertyDescriptors.Add("fld_comment", New FieldDescriptor(DBEFieldsBOFieldNames.fld_comment, GetType(String)))
        _PropertyDescriptors.Add("fld_type", New FieldDescriptor(DBEFieldsBOFieldNames.fld_type, GetType(Integer)))
        _PropertyDescriptors.Add("fld_size", New FieldDescriptor(DBEFieldsBOFieldNames.fld_size, GetType(Integer)))
        _PropertyDescriptors.Add("fld_precision", New FieldDescriptor(DBEFieldsBOFieldNames.fld_precision, GetType(Integer)))
        _PropertyDescriptors.Add("fld_scale", New FieldDescriptor(DBEFieldsBOFieldNames.fld_scale, GetType(Integer)))
        _PropertyDescriptors.Add("fld_identity", New FieldDescriptor(DBEFieldsBOFieldNames.fld_identity, GetType(Boolean)))
        _PropertyDescriptors.Add("fld_identityseed", New FieldDescriptor(DBEFieldsBOFieldNames.fld_identityseed, GetType(Integer)))
        _PropertyDescriptors.Add("fld_identityincrement", New FieldDescriptor(DBEFieldsBOFieldNames.fld_identityincrement, GetType(Integer)))
        _PropertyDescriptors.Add("fld_primarykey", New FieldDescriptor(DBEFieldsBOFieldNames.fld_primarykey, GetType(Boolean)))
        _PropertyDescriptors.Add("fld_allownull", New FieldDescriptor(DBEFieldsBOFieldNames.fld_allownull, GetType(Boolean)))
        _PropertyDescriptors.Add("fld_PrimaryKeyUpdatable", New FieldDescriptor(DBEFieldsBOFieldNames.fld_PrimaryKeyUpdatable, GetType(Boolean)))
        _PropertyDescriptors.Add("fld_IsFileStream", New FieldDescriptor(DBEFieldsBOFieldNames.fld_IsFileStream, GetType(Boolean)))
        _PropertyDescriptors.Add("fld_IsFileStreamRowGuid", New FieldDescriptor(DBEFieldsBOFieldNames.fld_IsFileStreamRowGuid, GetType(Boolean)))
        _PropertyDescriptors.Add("fld_rank", New FieldDescriptor(DBEFieldsBOFieldNames.fld_rank, GetType(Integer)))
        _PropertyDescriptors.Add("fld_defaultvalue", New FieldDescriptor(DBEFieldsBOFieldNames.fld_defaultvalue, GetType(String)))
        _PropertyDescriptors.Add("fld_RowGuid", New FieldDescriptor(DBEFieldsBOFieldNames.fld_RowGuid, GetType(Boolean)))
        _PropertyDescriptors.Add("fld_timestamp", New FieldDescriptor(DBEFieldsBOFieldNames.fld_timestamp, GetType(Date)))

        ' The capacity matches the 21 columns. The order of the Add calls follows the enum values
        ' 0 to 20 and the column order in CreateTableSchema.
        _AllFieldsList = New List(Of String)(21)
        _AllFieldsList.Add("fld_pk")
        _AllFieldsList.Add("fld_tbl_pk")
        _AllFieldsList.Add("fld_name")
        _AllFieldsList.Add("fld_desc")
        _AllFieldsList.Add("fld_comment")
        _AllFieldsList.Add("fld_type")
        _AllFieldsList.Add("fld_size")
        _AllFieldsList.Add("fld_precision")
        _AllFieldsList.Add("fld_scale")
        _AllFieldsList.Add("fld_identity")
        _AllFieldsList.Add("fld_identityseed")
        _AllFieldsList.Add("fld_identityincrement")
        _AllFieldsList.Add("fld_primarykey")
        _AllFieldsList.Add("fld_allownull")
        _AllFieldsList.Add("fld_PrimaryKeyUpdatable")
        _AllFieldsList.Add("fld_IsFileStream")
        _AllFieldsList.Add("fld_IsFileStreamRowGuid")
        _AllFieldsList.Add("fld_rank")
        _AllFieldsList.Add("fld_defaultvalue")
        _AllFieldsList.Add("fld_RowGuid")
        _AllFieldsList.Add("fld_timestamp")

        ' String columns map to AnsiString, Integer columns to Int32, Boolean columns to Boolean
        ' and fld_timestamp to DateTime, matching CreateTableSchema. Dictionary.Add throws
        ' ArgumentException on a repeated key. Inside a shared constructor, that surfaces as
        ' TypeInitializationException on the first use of the class.
        _FieldDbTypes = New Dictionary(Of String, DbType)(21)
        _FieldDbTypes.Add("fld_pk", DbType.Int32)
        _FieldDbTypes.Add("fld_tbl_pk", DbType.Int32)
        _FieldDbTypes.Add("fld_name", DbType.AnsiString)
        _FieldDbTypes.Add("fld_desc", DbType.AnsiString)
        _FieldDbTypes.Add("fld_comment", DbType.AnsiString)
        _FieldDbTypes.Add("fld_type", DbType.Int32)
        _FieldDbTypes.Add("fld_size", DbType.Int32)
        _FieldDbTypes.Add("fld_precision", DbType.Int32)
        _FieldDbTypes.Add("fld_scale", DbType.Int32)
        _FieldDbTypes.Add("fld_identity", DbType.Boolean)
        _FieldDbTypes.Add("fld_identityseed", DbType.Int32)
        _FieldDbTypes.Add("fld_identityincrement", DbType.Int32)
        _FieldDbTypes.Add("fld_primarykey", DbType.Boolean)
        _FieldDbTypes.Add("fld_allownull", DbType.Boolean)
        _FieldDbTypes.Add("fld_PrimaryKeyUpdatable", DbType.Boolean)
        _FieldDbTypes.Add("fld_IsFileStream", DbType.Boolean)
        _FieldDbTypes.Add("fld_IsFileStreamRowGuid", DbType.Boolean)
        _FieldDbTypes.Add("fld_rank", DbType.Int32)
        _FieldDbTypes.Add("fld_defaultvalue", DbType.AnsiString)
        _FieldDbTypes.Add("fld_RowGuid", DbType.Boolean)
        _FieldDbTypes.Add("fld_timestamp", DbType.DateTime)

        ' Holds 22 entries, because CUSTOM_FIELD is included.
        _FieldEnums = New BusinessLayerFieldEnumDictionary(22)
        ' Links each column name to the enum member of the same name. The keys must be spelled
        ' exactly as the columns, because lookups are by string.
        _FieldEnums.Add("fld_pk", DBEFieldsBOFieldNames.fld_pk)
        _FieldEnums.Add("fld_tbl_pk", DBEFieldsBOFieldNames.fld_tbl_pk)
        _FieldEnums.Add("fld_name", DBEFieldsBOFieldNames.fld_name)
        _FieldEnums.Add("fld_desc", DBEFieldsBOFieldNames.fld_desc)
        _FieldEnums.Add("fld_comment", DBEFieldsBOFieldNames.fld_comment)
        _FieldEnums.Add("fld_type", DBEFieldsBOFieldNames.fld_type)
        _FieldEnums.Add("fld_size", DBEFieldsBOFieldNames.fld_size)
        _FieldEnums.Add("fld_precision", DBEFieldsBOFieldNames.fld_precision)
        _FieldEnums.Add("fld_scale", DBEFieldsBOFieldNames.fld_scale)
        _FieldEnums.Add("fld_identity", DBEFieldsBOFieldNames.fld_identity)
        _FieldEnums.Add("fld_identityseed", DBEFieldsBOFieldNames.fld_identityseed)
        _FieldEnums.Add("fld_identityincrement", DBEFieldsBOFieldNames.fld_identityincrement)
        _FieldEnums.Add("fld_primarykey", DBEFieldsBOFieldNames.fld_primarykey)
        _FieldEnums.Add("fld_allownull", DBEFieldsBOFieldNames.fld_allownull)
        _FieldEnums.Add("fld_PrimaryKeyUpdatable", DBEFieldsBOFieldNames.fld_PrimaryKeyUpdatable)
        _FieldEnums.Add("fld_IsFileStream", DBEFieldsBOFieldNames.fld_IsFileStream)
        _FieldEnums.Add("fld_IsFileStreamRowGuid", DBEFieldsBOFieldNames.fld_IsFileStreamRowGuid)
        _FieldEnums.Add("fld_rank", DBEFieldsBOFieldNames.fld_rank)
        _FieldEnums.Add("fld_defaultvalue", DBEFieldsBOFieldNames.fld_defaultvalue)
        _FieldEnums.Add("fld_RowGuid", DBEFieldsBOFieldNames.fld_RowGuid)
        _FieldEnums.Add("fld_timestamp", DBEFieldsBOFieldNames.fld_timestamp)
        _FieldEnums.Add("CUSTOM_FIELD", DBEFieldsBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Dictionary(Of String, Integer)(21)
        ' Integer columns carry 4, Boolean columns 1, fld_timestamp 8 and fld_name 100. A new
        ' column should copy the entry of an existing column of the same type.
        _FieldLengths.Add("fld_pk", 4)
        _FieldLengths.Add("fld_tbl_pk", 4)
        _FieldLengths.Add("fld_name", 100)
        ' fld_desc, fld_comment and fld_defaultvalue carry -1 rather than a length, unlike
        ' fld_name's 100.
        _FieldLengths.Add("fld_desc", -1)
        _FieldLengths.Add("fld_comment", -1)
        _FieldLengths.Add("fld_type", 4)
        _FieldLengths.Add("fld_size", 4)
        _FieldLengths.Add("fld_precision", 4)
        _FieldLengths.Add("fld_scale", 4)
        _FieldLengths.Add("fld_identity", 1)
        _FieldLengths.Add("fld_identityseed", 4)
        _FieldLengths.Add("fld_identityincrement", 4)
        _FieldLengths.Add("fld_primarykey", 1)
        _FieldLengths.Add("fld_allownull", 1)
        _FieldLengths.Add("fld_PrimaryKeyUpdatable", 1)
        _FieldLengths.Add("fld_IsFileStream", 1)
        _FieldLengths.Add("fld_IsFileStreamRowGuid", 1)
        _FieldLengths.Add("fld_rank", 4)
        _FieldLengths.Add("fld_defaultvalue", -1)
        _FieldLengths.Add("fld_RowGuid", 1)
        _FieldLengths.Add("fld_timestamp", 8)

        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(21)
        ' Each number repeats for every column of one DbType: 8 with every Int32 column, 22 with
        ' every AnsiString one, 2 with every Boolean one and 4 with the DateTime column. A new
        ' column should take the number used by existing columns of its type.
        _FieldNativeDbTypes.Add("fld_pk", 8)
        _FieldNativeDbTypes.Add("fld_tbl_pk", 8)
        _FieldNativeDbTypes.Add("fld_name", 22)
        _FieldNativeDbTypes.Add("fld_desc", 22)
        _FieldNativeDbTypes.Add("fld_comment", 22)
        _FieldNativeDbTypes.Add("fld_type", 8)
        _FieldNativeDbTypes.Add("fld_size", 8)
        _FieldNativeDbTypes.Add("fld_precision", 8)
        _FieldNativeDbTypes.Add("fld_scale", 8)
        _FieldNativeDbTypes.Add("fld_identity", 2)
        _FieldNativeDbTypes.Add("fld_identityseed", 8)
        _FieldNativeDbTypes.Add("fld_identityincrement", 8)
        _FieldNativeDbTypes.Add("fld_primarykey", 2)
        _FieldNativeDbTypes.Add("fld_allownull", 2)
        _FieldNativeDbTypes.Add("fld_PrimaryKeyUpdatable", 2)
        _FieldNativeDbTypes.Add("fld_IsFileStream", 2)
        _FieldNativeDbTypes.Add("fld_IsFileStreamRowGuid", 2)
        _FieldNativeDbTypes.Add("fld_rank", 8)
        _FieldNativeDbTypes.Add("fld_defaultvalue", 22)
        _FieldNativeDbTypes.Add("fld_RowGuid", 2)
        _FieldNativeDbTypes.Add("fld_timestamp", 4)

        ' Left empty, so no field has a permission key.
        _FieldPermissionKeys = New Dictionary(Of String, String)(21)
    End Sub

    ''' <summary>
    ''' InitializeComponent, called by both constructors, links fld_tbl_pk to tbl_pk of DBETablesBO
    ''' as the parent relationship. It also makes fld_name a required field and turns off update
    ''' concurrency checking. Every instance therefore starts with these settings.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base constructor runs before InitializeComponent, so the base's RequiredFields and
        ' ParentRelationship exist when InitializeComponent assigns to them.
        MyBase.New()

        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New()

        ' Ties this object's disposal to the container. A Nothing container throws
        ' NullReferenceException here.
        Container.Add(Me)

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The disposing flag decides what is released. With True, the components container is disposed
    ''' and then the base. With False, only the base's Dispose runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Always called, whatever the flag, so the base's own cleanup is never skipped.
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Dim ParentRelation As New BusinessParentRelationship
        Dim field1 As New VelmeNex.StrataFrame.Business.RequiredField


        ParentRelation.ForeignKeyField = New String() {"fld_tbl_pk"}
        ParentRelation.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBETablesBO"
        ParentRelation.ParentPrimaryKeyField = New String() {"tbl_pk"}
        Me.ParentRelationship = ParentRelation


        field1.FieldName = "fld_name"
        field1.FieldType = System.Data.SqlDbType.Text

        Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {field1})
        MyBase.UpdateConcurrencyType = ConcurrencyTypeOptions.None
    End Sub

    ''' <summary>
    ''' Hidden from the property grid and not serialized by the designer. The required-field list
    ''' therefore comes only from InitializeComponent, not from designer-generated code.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            ' Simply forwards to the base. The override exists to attach the attributes above.
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden in the same way as RequiredFields. The relationship, fld_tbl_pk pointing at
    ''' DBETablesBO's tbl_pk, is set only in InitializeComponent.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal Value As IBusinessParentRelationship)
            MyBase.ParentRelationship = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the enum whose member names match the column names. AddBrokenRule and the security
    ''' args in this class are typed on this same enum.
    ''' </summary>
    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DBEFieldsBOFieldNames)
    End Function

    ''' <summary>
    ''' These overloads narrow the base methods to this class's enum, so a misspelled field is
    ''' caught at compile time. The string overloads below accept any text and are the ones most
    ''' rule code in this class uses.
    ''' </summary>
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEFieldsBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Takes a message key instead of literal text. The key goes to the base unchanged.
    ''' </summary>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEFieldsBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Returns the shared list itself, so any Add or Remove by a caller would change the column
    ''' list for every instance.
    ''' </summary>
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return DBEFieldsBO._AllFieldsList
        End Get
    End Property

    ''' <summary>
    ''' Shared dictionary from the shared constructor, one entry per column.
    ''' </summary>
    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
        Get
            Return DBEFieldsBO._FieldDbTypes
        End Get
    End Property

    ''' <summary>
    ''' Holds 22 entries, one more than the other column maps, because CUSTOM_FIELD is included.
    ''' </summary>
    Public Overrides ReadOnly Property FieldEnums() As VelmeNex.StrataFrame.Business.BusinessLayerFieldEnumDictionary
        Get
            Return DBEFieldsBO._FieldEnums
        End Get
    End Property

    ''' <summary>
    ''' The -1 entries for fld_desc, fld_comment and fld_defaultvalue are returned as they are.
    ''' </summary>
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return DBEFieldsBO._FieldLengths
        End Get
    End Property

    ''' <summary>
    ''' The numbers are the ones set in the shared constructor, repeated per DbType.
    ''' </summary>
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return DBEFieldsBO._FieldNativeDbTypes
        End Get
    End Property

    ''' <summary>
    ''' The dictionary is empty, so a lookup for any field finds no permission key.
    ''' </summary>
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return DBEFieldsBO._FieldPermissionKeys
        End Get
    End Property

#Region " CLASS SPECIFIC PROPERTIES "
    ''' <summary>
    ''' Each setter below stores the value, but raises its changed event only when the new value
    ''' differs from the stored one. A stored DBNull always counts as different.
    ''' </summary>
    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Primary Key"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_pk() As Integer
        Get
            ' CInt on a DBNull value throws InvalidCastException, so this getter, like the others
            ' below, needs the column to hold a value.
            Return CInt(CurrentRow("fld_pk"))
        End Get
        Set(ByVal Value As Integer)
            ' The flag is decided before the store, because after the store the comparison would
            ' always find the values equal.
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                ' Equals runs on the stored object. A stored boxed Integer equals a boxed Integer
                ' of the same value, while a stored DBNull never equals a number, so the first
                ' assignment to a new row always counts as a change.
                If Not (.Item("fld_pk").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' The value is stored whether or not it changed. Only the event depends on the
                ' comparison.
                .Item("fld_pk") = Value
            End With

            If bFieldValueChanged Then
                ' Raised after the store, so a handler reading fld_pk sees the new value.
                Onfld_pkChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Foreign Key"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_tbl_pk() As Integer
        Get
            Return CInt(CurrentRow("fld_tbl_pk"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_tbl_pk").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' This is the foreign key of the parent relationship. GetAll, the duplicate checks
                ' and MoveByFieldName all filter on it.
                .Item("fld_tbl_pk") = Value
            End With

            If bFieldValueChanged Then
                Onfld_tbl_pkChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Field Name"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_name() As String
        Get
            Return CStr(CurrentRow("fld_name"))
        End Get
        Set(ByVal Value As String)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                ' The stored String's Equals compares ordinally and is case-sensitive. Changing
                ' "custid" to "CustID" therefore raises fld_nameChanged, even though the duplicate
                ' checks in memory ignore case.
                If Not (.Item("fld_name").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' The rule handler checks this value against the name pattern and against
                ' duplicates. InitializeComponent also lists it as a required field.
                .Item("fld_name") = Value
            End With

            If bFieldValueChanged Then
                Onfld_nameChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Description"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_desc() As String
        Get
            Return CStr(CurrentRow("fld_desc"))
        End Get
        Set(ByVal Value As String)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_desc").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_desc") = Value
            End With

            If bFieldValueChanged Then
                Onfld_descChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Comment"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_comment() As String
        Get
            Return CStr(CurrentRow("fld_comment"))
        End Get
        Set(ByVal Value As String)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_comment").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_comment") = Value
            End With

            If bFieldValueChanged Then
                Onfld_commentChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Field Data Type"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_type() As Integer
        Get
            Return CInt(CurrentRow("fld_type"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_type").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' Holds a SqlDbType value as an Integer. The rule code casts it back with CType or
                ' compares it directly with SqlDbType members.
                .Item("fld_type") = Value
            End With

            If bFieldValueChanged Then
                Onfld_typeChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Field Size"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_size() As Integer
        Get
            Return CInt(CurrentRow("fld_size"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_size").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' CheckFieldSize accepts -1 for the character types. CheckPrimaryKeyDataType
                ' treats -1 on the binary and variable character types as a MAX size.
                .Item("fld_size") = Value
            End With

            If bFieldValueChanged Then
                Onfld_sizeChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Precision"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_precision() As Integer
        Get
            Return CInt(CurrentRow("fld_precision"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_precision").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_precision") = Value
            End With

            If bFieldValueChanged Then
                Onfld_precisionChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Scale"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_scale() As Integer
        Get
            Return CInt(CurrentRow("fld_scale"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_scale").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_scale") = Value
            End With

            If bFieldValueChanged Then
                Onfld_scaleChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Identity Field"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_identity() As Boolean
        Get
            Return CBool(CurrentRow("fld_identity"))
        End Get
        Set(ByVal Value As Boolean)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_identity").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' Storing True raises fld_identityChanged below. The class's handler for that
                ' event then clears fld_defaultvalue, so one assignment can raise two changed
                ' events.
                .Item("fld_identity") = Value
            End With

            If bFieldValueChanged Then
                Onfld_identityChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Identity Seed"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_identityseed() As Integer
        Get
            Return CInt(CurrentRow("fld_identityseed"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_identityseed").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' CheckFieldIdentity requires this to be zero or more, but only while fld_identity
                ' is True.
                .Item("fld_identityseed") = Value
            End With

            If bFieldValueChanged Then
                Onfld_identityseedChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Identity Increment"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_identityincrement() As Integer
        Get
            Return CInt(CurrentRow("fld_identityincrement"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_identityincrement").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' Must be at least 1 while fld_identity is True, so 0 and negative steps are
                ' rejected.
                .Item("fld_identityincrement") = Value
            End With

            If bFieldValueChanged Then
                Onfld_identityincrementChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Primary Key Indicator"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_primarykey() As Boolean
        Get
            Return CBool(CurrentRow("fld_primarykey"))
        End Get
        Set(ByVal Value As Boolean)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_primarykey").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' CheckPrimaryKeyDataType reads this flag. GetPrimaryKeyFields and
                ' FillPrimaryKeyField select rows with fld_primarykey=1.
                .Item("fld_primarykey") = Value
            End With

            If bFieldValueChanged Then
                Onfld_primarykeyChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Allow NULL"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_allownull() As Boolean
        Get
            Return CBool(CurrentRow("fld_allownull"))
        End Get
        Set(ByVal Value As Boolean)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_allownull").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' New rows take True here, unless ParentProfile is set, in which case they take
                ' the profile's dbe_allownulldefault.
                .Item("fld_allownull") = Value
            End With

            If bFieldValueChanged Then
                Onfld_allownullChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Primary Key Updatable Sproc Settings"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_PrimaryKeyUpdatable() As Boolean
        Get
            Return CBool(CurrentRow("fld_PrimaryKeyUpdatable"))
        End Get
        Set(ByVal Value As Boolean)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_PrimaryKeyUpdatable").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_PrimaryKeyUpdatable") = Value
            End With

            If bFieldValueChanged Then
                Onfld_PrimaryKeyUpdatableChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("File Stream Indicator"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_IsFileStream() As Boolean
        Get
            Return CBool(CurrentRow("fld_IsFileStream"))
        End Get
        Set(ByVal Value As Boolean)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_IsFileStream").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_IsFileStream") = Value
            End With

            If bFieldValueChanged Then
                Onfld_IsFileStreamChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("FileStream Row Guid Indicator"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_IsFileStreamRowGuid() As Boolean
        Get
            Return CBool(CurrentRow("fld_IsFileStreamRowGuid"))
        End Get
        Set(ByVal Value As Boolean)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_IsFileStreamRowGuid").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_IsFileStreamRowGuid") = Value
            End With

            If bFieldValueChanged Then
                Onfld_IsFileStreamRowGuidChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Rank"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_rank() As Integer
        Get
            Return CInt(CurrentRow("fld_rank"))
        End Get
        Set(ByVal Value As Integer)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_rank").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_rank") = Value
            End With

            If bFieldValueChanged Then
                Onfld_rankChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(),  _
    System.ComponentModel.Description("Default Value"),  _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_defaultvalue() As String
        Get
            Return CStr(CurrentRow("fld_defaultvalue"))
        End Get
        Set(ByVal Value As String)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_defaultvalue").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' Setting this raises fld_defaultvalueChanged, which the class itself also
                ' handles.
                .Item("fld_defaultvalue") = Value
            End With

            If bFieldValueChanged Then
                Onfld_defaultvalueChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Indicates that the column is a Row Guid"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_RowGuid() As Boolean
        Get
            Return CBool(CurrentRow("fld_RowGuid"))
        End Get
        Set(ByVal Value As Boolean)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_RowGuid").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                .Item("fld_RowGuid") = Value
            End With

            If bFieldValueChanged Then
                Onfld_RowGuidChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    <System.ComponentModel.Browsable(False),  _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Time Stamp"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property fld_timestamp() As Date
        Get
            Return CDate(CurrentRow("fld_timestamp"))
        End Get
        Set(ByVal Value As Date)
            Dim bFieldValueChanged As Boolean = False

            With CurrentRow
                If Not (.Item("fld_timestamp").Equals(Value)) Then
                    bFieldValueChanged = True
                End If

                ' SetDefaultValues writes DateTime.Now here for each new row.
                .Item("fld_timestamp") = Value
            End With

            If bFieldValueChanged Then
                Onfld_timestampChanged(Me, New EventArgs)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Handlers live in the base class's handler list under the event's name. The same string must
    ''' be used in AddHandler, RemoveHandler and RaiseEvent, or handlers are lost. The other changed
    ''' events follow the same pattern.
    ''' </summary>
    Public Custom Event fld_pkChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            ' The key string is also what the setters' raiser reads through RaiseEvent below. A
            ' typo in just one of the three strings would leave handlers attached but never
            ' called.
            MyBase.AddEventHandler("fld_pkChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_pkChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' When GetEventHandler returns Nothing, the cast also gives Nothing and the invoke
            ' below is skipped. That covers the case of an event with no subscribers.
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_pkChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    ''' <summary>
    ''' The setters call these private raisers rather than RaiseEvent directly. Each raiser exists
    ''' so the custom RaiseEvent block above is the single place the handler is looked up.
    ''' </summary>
    Private Sub Onfld_pkChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_pkChanged(sender, e)
    End Sub

    Public Custom Event fld_tbl_pkChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_tbl_pkChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_tbl_pkChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_tbl_pkChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_tbl_pkChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_tbl_pkChanged(sender, e)
    End Sub

    Public Custom Event fld_nameChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_nameChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_nameChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_nameChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_nameChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_nameChanged(sender, e)
    End Sub

    Public Custom Event fld_descChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_descChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_descChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_descChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_descChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_descChanged(sender, e)
    End Sub

    Public Custom Event fld_commentChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_commentChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_commentChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_commentChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_commentChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_commentChanged(sender, e)
    End Sub

    Public Custom Event fld_typeChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_typeChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_typeChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_typeChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_typeChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_typeChanged(sender, e)
    End Sub

    Public Custom Event fld_sizeChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_sizeChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_sizeChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_sizeChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_sizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_sizeChanged(sender, e)
    End Sub

    Public Custom Event fld_precisionChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_precisionChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_precisionChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_precisionChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_precisionChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_precisionChanged(sender, e)
    End Sub

    Public Custom Event fld_scaleChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_scaleChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_scaleChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_scaleChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_scaleChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_scaleChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The class's own handler, attached with Handles Me.fld_identityChanged, is registered through
    ''' this AddHandler under the same key as any external subscriber.
    ''' </summary>
    Public Custom Event fld_identityChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_identityChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_identityChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_identityChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_identityChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_identityChanged(sender, e)
    End Sub

    Public Custom Event fld_identityseedChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_identityseedChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_identityseedChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_identityseedChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_identityseedChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_identityseedChanged(sender, e)
    End Sub

    Public Custom Event fld_identityincrementChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_identityincrementChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_identityincrementChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_identityincrementChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_identityincrementChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_identityincrementChanged(sender, e)
    End Sub

    Public Custom Event fld_primarykeyChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_primarykeyChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_primarykeyChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_primarykeyChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_primarykeyChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_primarykeyChanged(sender, e)
    End Sub

    Public Custom Event fld_allownullChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_allownullChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_allownullChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_allownullChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_allownullChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_allownullChanged(sender, e)
    End Sub

    Public Custom Event fld_PrimaryKeyUpdatableChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_PrimaryKeyUpdatableChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_PrimaryKeyUpdatableChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_PrimaryKeyUpdatableChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_PrimaryKeyUpdatableChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_PrimaryKeyUpdatableChanged(sender, e)
    End Sub

    Public Custom Event fld_IsFileStreamChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_IsFileStreamChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_IsFileStreamChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_IsFileStreamChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_IsFileStreamChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_IsFileStreamChanged(sender, e)
    End Sub

    Public Custom Event fld_IsFileStreamRowGuidChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_IsFileStreamRowGuidChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_IsFileStreamRowGuidChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_IsFileStreamRowGuidChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_IsFileStreamRowGuidChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_IsFileStreamRowGuidChanged(sender, e)
    End Sub

    Public Custom Event fld_rankChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_rankChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_rankChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_rankChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_rankChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_rankChanged(sender, e)
    End Sub

    ''' <summary>
    ''' This event also has a class-level handler attached with Handles. It is stored under this key
    ''' alongside outside subscribers.
    ''' </summary>
    Public Custom Event fld_defaultvalueChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_defaultvalueChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_defaultvalueChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_defaultvalueChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_defaultvalueChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_defaultvalueChanged(sender, e)
    End Sub

    Public Custom Event fld_RowGuidChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_RowGuidChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_RowGuidChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_RowGuidChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_RowGuidChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_RowGuidChanged(sender, e)
    End Sub

    Public Custom Event fld_timestampChanged As EventHandler
        AddHandler(ByVal value As EventHandler)
            MyBase.AddEventHandler("fld_timestampChanged", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            MyBase.RemoveEventHandler("fld_timestampChanged", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            Dim loHandler As EventHandler = CType(MyBase.GetEventHandler("fld_timestampChanged"), EventHandler)
            If loHandler IsNot Nothing Then
                loHandler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event
    Private Sub Onfld_timestampChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent fld_timestampChanged(sender, e)
    End Sub


#End Region

    ''' <summary>
    ''' This getter has a side effect. It returns the shared flag's previous value and then sets it,
    ''' so the first read across all instances yields False and every later read yields True.
    ''' </summary>
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim bReturnValue As Boolean = DBEFieldsBO._AreCustomDescriptorsEvaluated
            DBEFieldsBO._AreCustomDescriptorsEvaluated = True

            Return bReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared dictionary filled in the shared constructor, holding one FieldDescriptor
    ''' per column.
    ''' </summary>
    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return DBEFieldsBO._PropertyDescriptors
        End Get
    End Property

    ''' <summary>
    ''' Read only when default values are set for a new row.
    ''' </summary>
    Public Property ParentProfile() As DBEProfileBO
        Get
            ' Consulted only in DBEFieldsBO_SetDefaultValues. Assigning it later has no effect on
            ' rows already created.
            Return _ParentProfile
        End Get
        Set(ByVal value As DBEProfileBO)
            _ParentProfile = value
        End Set
    End Property

    <System.ComponentModel.Category("StrataFrame: Framework"), _
    System.ComponentModel.Description("When True, all of the rules checking is ignored.  This is used when importing a database to prevent errors that may have been established outside of the meta-data engine."), _
    System.ComponentModel.DefaultValue(False)> _
    Public Property SkipRulesCheck() As Boolean
        Get
            ' Read by both rule handlers at save time. It must be set before the save begins for
            ' either to see the new value.
            Return _SkipRulesCheck
        End Get
        Set(ByVal value As Boolean)
            _SkipRulesCheck = value
        End Set
    End Property

    ''' <summary>
    ''' The bracketed list must name the same columns as CreateTableSchema and _AllFieldsList.
    ''' </summary>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            ' The order follows the enum values 0 to 20. Each name is bracketed, so a column name
            ' that is also a reserved word still parses.
            Return "[fld_pk],[fld_tbl_pk],[fld_name],[fld_desc],[fld_comment],[fld_type],[fld_size],[fld_precision]," & _
            "[fld_scale],[fld_identity],[fld_identityseed],[fld_identityincrement],[fld_primarykey],[fld_allownull]," & _
            "[fld_PrimaryKeyUpdatable],[fld_IsFileStream],[fld_IsFileStreamRowGuid],[fld_rank],[fld_defaultvalue],[fld_RowGuid]," & _
            "[fld_timestamp]"
        End Get
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return DBEFieldsBO._PrimaryKeyFields
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            ' Used with TableSchema "dbo". The hand-written queries below name DBEFields directly
            ' rather than reading this property, so renaming the table means editing them too.
            Return "DBEFields"
        End Get
    End Property

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

    ''' <summary>
    ''' Column names and types here must agree with the shared dictionaries, the enum and the typed
    ''' properties, whose getters cast the stored value with CInt, CStr, CBool or CDate.
    ''' </summary>
    Protected Overrides Function CreateTableSchema() As DataColumn()
        ' These types set what the DataTable accepts. A value of another type stored in a column
        ' is converted or rejected by the DataTable, and the getters cast what is stored.
        Return New DataColumn() {New DataColumn("fld_pk", GetType(Integer)) _
            , New DataColumn("fld_tbl_pk", GetType(Integer)) _
            , New DataColumn("fld_name", GetType(String)) _
            , New DataColumn("fld_desc", GetType(String)) _
            , New DataColumn("fld_comment", GetType(String)) _
            , New DataColumn("fld_type", GetType(Integer)) _
            , New DataColumn("fld_size", GetType(Integer)) _
            , New DataColumn("fld_precision", GetType(Integer)) _
            , New DataColumn("fld_scale", GetType(Integer)) _
            , New DataColumn("fld_identity", GetType(Boolean)) _
            , New DataColumn("fld_identityseed", GetType(Integer)) _
            , New DataColumn("fld_identityincrement", GetType(Integer)) _
            , New DataColumn("fld_primarykey", GetType(Boolean)) _
            , New DataColumn("fld_allownull", GetType(Boolean)) _
            , New DataColumn("fld_PrimaryKeyUpdatable", GetType(Boolean)) _
            , New DataColumn("fld_IsFileStream", GetType(Boolean)) _
            , New DataColumn("fld_IsFileStreamRowGuid", GetType(Boolean)) _
            , New DataColumn("fld_rank", GetType(Integer)) _
            , New DataColumn("fld_defaultvalue", GetType(String)) _
            , New DataColumn("fld_RowGuid", GetType(Boolean)) _
            , New DataColumn("fld_timestamp", GetType(Date)) _
            }
    End Function

    ''' <summary>
    ''' Replaces the loaded rows with the table's fields in fld_rank order.
    ''' </summary>
    Public Overloads Sub GetAll(ByVal TablePK As Integer)
        ' TablePK is an Integer, so its text holds only digits and an optional minus sign.
        ' Example: 5 gives "... WHERE fld_tbl_pk=5 ORDER BY fld_rank", which loads that table's
        ' fields lowest rank first.
        FillDataTable("Select * from DBEFields WHERE fld_tbl_pk=" & TablePK.ToString & " ORDER BY fld_rank" _
        )
    End Sub

    ''' <summary>
    ''' Loads every field of every table of every database whose db_dbe_pk equals ProfilePK, joining
    ''' field to table to database to profile.
    ''' </summary>
    Public Overloads Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        ' The comma joins with WHERE conditions keep a field only if its table, its database and
        ' the profile row all exist. Example: ProfilePK 3 loads every field whose table belongs to
        ' a database with db_dbe_pk 3, but only if a dbeprofile row with dbe_pk 3 exists.
        FillDataTable("SELECT dbefields.* FROM dbefields,dbetables,dbedatabases, dbeprofile " _
        & "WHERE fld_tbl_pk = dbetables.tbl_pk " _
        & "AND tbl_db_pk = DBEDatabases.db_pk " _
        & "AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk " _
        & "AND DBEDatabases.db_dbe_pk = " & ProfilePK.ToString _
        )
    End Sub

    ''' <summary>
    ''' Returns a separate DataTable and leaves this object's rows untouched; FillPrimaryKeyField
    ''' loads the same rows into this object instead.
    ''' </summary>
    Public Function GetPrimaryKeyFields(ByVal TablePK As Integer) As DataTable
        ' Uses the same text as FillPrimaryKeyField. fld_primarykey=1 picks the rows whose bit is
        ' set, lowest fld_rank first.
        Return GetDataTable("Select * from DBEFields WHERE fld_primarykey=1 AND fld_tbl_pk=" _
        & TablePK.ToString & " ORDER BY fld_rank" _
        )
    End Function

    Public Sub FillPrimaryKeyField(ByVal TablePK As Integer)
        ' Replaces whatever rows this object held, and the current row moves into the new set. Any
        ' unsaved edits in the old rows are no longer in the buffer afterwards.
        FillDataTable("Select * from DBEFields WHERE fld_primarykey=1 AND fld_tbl_pk=" _
        & TablePK.ToString & " ORDER BY fld_rank" _
        )
    End Sub

    Public Function GetFieldName(ByVal FieldPK As Integer) As String
        ' If ExecuteScalar returns Nothing because no row has that key, CStr gives Nothing and
        ' that is returned. A DBNull result would make CStr throw InvalidCastException.
        Return CStr(ExecuteScalar("SELECT fld_name FROM DBEFields WHERE fld_pk = " & FieldPK.ToString))
    End Function

    ''' <summary>
    ''' Returns the table holding a field of this name in the given database, or "Unknown" when the
    ''' query yields nothing or blank text. If several tables have such a field, ExecuteScalar takes
    ''' the first row, and no ORDER BY fixes which one that is.
    ''' </summary>
    Public Function GetTableNameByField(ByVal DatabasePK As Integer, ByVal FieldName As String) As String
        Dim sReturnValue As String = ""
        Dim cmd As New SqlClient.SqlCommand

        cmd.CommandText = "SELECT tbl_name FROM DBEFields, DBETables WHERE " & _
            "fld_tbl_pk=tbl_pk AND fld_name=@fld_name AND tbl_db_pk=@tbl_db_pk"
        ' Both values go in as parameters, so a name holding a quote is sent as data and is not
        ' spliced into the SQL text.
        cmd.Parameters.Add("@fld_name", SqlDbType.VarChar)
        cmd.Parameters.Add("@tbl_db_pk", SqlDbType.Int)

        cmd.Parameters("@fld_name").Value = FieldName
        cmd.Parameters("@tbl_db_pk").Value = DatabasePK

        ' If ExecuteScalar returns Nothing, CStr leaves it as Nothing, and the check below turns
        ' it into "Unknown".
        sReturnValue = CStr(ExecuteScalar(cmd))
        ' OrElse stops before Trim when the value is Nothing. Trim on Nothing would throw
        ' NullReferenceException.
        If sReturnValue Is Nothing OrElse sReturnValue.Trim.Length = 0 Then
            sReturnValue = "Unknown"
        End If

        Return sReturnValue
    End Function

    ''' <summary>
    ''' Counts database rows of this table with this name, other than the current row. The name
    ''' comparison follows the database collation.
    ''' </summary>
    Public Overloads Function GetFieldNameCount(ByVal TablePK As Integer, ByVal FieldName As String) As Integer
        Dim cmd As New SqlClient.SqlCommand
        Dim intPK As Integer

        ' With no rows loaded, fld_pk cannot be read, so -1 is passed as the key to exclude.
        If Me.Count = 0 Then
            intPK = -1
        Else
            ' Reads the current row, whatever row the object is positioned on at the call.
            ' Example: with the current fld_pk equal to 17, the count skips only the stored row
            ' whose key is 17.
            intPK = Me.fld_pk
        End If

        ' The exclusion is by key only. If the current key matches no stored row, every stored row
        ' with the name is counted.
        cmd.CommandText = "Select Count(*) From DBEFields WHERE fld_pk != @fld_pk AND fld_tbl_pk=@fld_tbl_pk AND fld_name=@fld_name"
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fld_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fld_tbl_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fld_name", SqlDbType.VarChar))

        cmd.Parameters("@fld_pk").Value = intPK
        cmd.Parameters("@fld_tbl_pk").Value = TablePK
        cmd.Parameters("@fld_name").Value = FieldName

        Return CInt(ExecuteScalar(cmd))
    End Function

    ''' <summary>
    ''' Unlike GetFieldNameCount, no row is excluded, so a field already saved always finds itself.
    ''' </summary>
    Public Function IsFieldNameInUse(ByVal TablePK As Integer, ByVal FieldName As String) As Boolean
        Dim cmd As New SqlClient.SqlCommand
        Dim intCount As Integer

        cmd.CommandText = "Select Count(*) From DBEFields WHERE fld_tbl_pk=@fld_tbl_pk AND fld_name=@fld_name"
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fld_tbl_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fld_name", SqlDbType.VarChar))

        cmd.Parameters("@fld_tbl_pk").Value = TablePK
        cmd.Parameters("@fld_name").Value = FieldName

        ' Any positive count returns True. Example: one stored row named CustID in table 4 makes
        ' IsFieldNameInUse(4, "CustID") True, even when that row is the current one.
        intCount = CInt(ExecuteScalar(cmd))
        Return intCount > 0
    End Function

    ''' <summary>
    ''' Searches only the rows already in memory, matching the table key and the name without regard
    ''' to case. On a match the current row stays on it; with no match the previous position is
    ''' restored.
    ''' </summary>
    Public Function MoveByFieldName(ByVal TablePK As Integer, ByVal FieldName As String) As Boolean
        Dim bReturnValue As Boolean = False
        ' Saved so the position can be put back if no row matches.
        Dim nInitialRow As Integer = CurrentRowIndex

        ' MoveFirst returning False means there are no rows to search. The loop is then skipped,
        ' but the restore below still runs.
        If MoveFirst() Then
            Do
                ' The table key is compared too, because the buffer can hold fields of several
                ' tables, as after GetAllByProfilePK.
                If Me.fld_tbl_pk = TablePK AndAlso Me.fld_name.Equals(FieldName, StringComparison.OrdinalIgnoreCase) Then
                    bReturnValue = True
                    Exit Do
                End If
            Loop While MoveNext()
        End If

        If Not bReturnValue Then
            ' Runs only on a miss. On a hit the object stays on the matching row for the caller to
            ' read.
            MoveAbsolute(nInitialRow)
        End If

        Return bReturnValue
    End Function

    ''' <summary>
    ''' With SkipRulesCheck set, the save is forced past broken rules, including ones not added in
    ''' this class, such as the required fld_name.
    ''' </summary>
    Private Sub DBEFieldsBO_BusinessRulesChecked(ByVal e As BusinessRulesCheckedEventArgs) Handles Me.BusinessRulesChecked
        ' Copies the flag on every check. Setting SkipRulesCheck back to False makes later saves
        ' stop on broken rules again.
        e.IgnoreRulesAndForceSave = Me._SkipRulesCheck
    End Sub

    ''' <summary>
    ''' Every check runs and adds its own broken rules; their return values are not used. When
    ''' SkipRulesCheck is True, no rule here is checked at all. The duplicate check queries the
    ''' database on every call.
    ''' </summary>
    Private Sub DBEFieldsBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow
        ' When the flag is True, the whole body is skipped. No broken rules are added, and the
        ' duplicate query never reaches the database.
        If Not Me._SkipRulesCheck Then

            ' The duplicate check runs first, and it runs a database query on every rule check.
            ' Every call below reads typed properties of the current row.
            CheckForDuplicateField(fld_tbl_pk, fld_pk, fld_name)
            ' CType turns the stored integer into a SqlDbType. A value outside the enum matches no
            ' Case in CheckFieldSize and passes.
            CheckFieldSize(CType(fld_type, SqlDbType), fld_size)
            ' Runs before CheckFieldIdentity, so an identity field with both a default value and a
            ' bad seed reports both rules.
            CheckFieldIdentityWithDefaultValue(fld_identity, fld_defaultvalue)
            CheckFieldIdentity(fld_identity, fld_identityseed, fld_identityincrement)
            ' The same cast as for CheckFieldSize. CheckDefaultValue accepts any default for types
            ' its Select Case does not list.
            CheckDefaultValue(CType(fld_type, SqlDbType), fld_defaultvalue)
            ' Takes no arguments and reads fld_primarykey, fld_type and fld_size itself.
            CheckPrimaryKeyDataType()

            ' Names must start with a letter or underscore and hold only letters, digits and
            ' underscores; an empty name fails too. Example: _tmp1 passes, while 2ndCol, Order
            ' Date and Col-1 fail, although the message mentions only spaces and leading digits.
            If Not Regex.IsMatch(Me.fld_name, "^[A-Z_][A-Z0-9_]*$", RegexOptions.IgnoreCase) Then
                ' Added under the string name, not the enum overload, so it appears against
                ' fld_name like the duplicate-name rule.
                AddBrokenRule("fld_name", "The field name cannot contain spaces or begin with a numeric value.")
            End If

        End If

    End Sub

    ''' <summary>
    ''' A primary-key field may not be IMAGE, NTEXT or TEXT, nor a Binary, VarBinary, NVarChar or
    ''' VarChar of size -1. fld_type holds the SqlDbType value as an integer, which is why it compares directly
    ''' with the enum members.
    ''' </summary>
    Private Sub CheckPrimaryKeyDataType()

        ' Nothing is checked for fields that are not primary keys. Both rules below are reported
        ' against fld_primarykey, not fld_type or fld_size.
        If Me.fld_primarykey Then
            If Me.fld_type = SqlDbType.Image OrElse _
                Me.fld_type = SqlDbType.NText OrElse _
                Me.fld_type = SqlDbType.Text Then

                AddBrokenRule(DBEFieldsBOFieldNames.fld_primarykey, "A field with data type IMAGE, NTEXT, or TEXT cannot be defined as a primary key field.")
            End If

            If Me.fld_type = SqlDbType.Binary OrElse _
                Me.fld_type = SqlDbType.VarBinary OrElse _
                Me.fld_type = SqlDbType.NVarChar OrElse _
                Me.fld_type = SqlDbType.VarChar Then

                ' Example: a VarChar primary key of size -1 breaks the rule, while one of size 50
                ' passes. Char and NChar are not in this list, so a size of -1 on them is not
                ' checked here.
                If Me.fld_size = -1 Then
                    AddBrokenRule(DBEFieldsBOFieldNames.fld_primarykey, "A field defined as a MAX data type cannot be defined as a primary key field.")
                End If
            End If
        End If

    End Sub

    Private Sub DBEFieldsBO_fld_defaultvalueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.fld_defaultvalueChanged

    End Sub

    ''' <summary>
    ''' Switching identity on clears the default, so CheckFieldIdentityWithDefaultValue does not
    ''' then fail on a default left from before. The handler only runs when the stored value
    ''' actually changes.
    ''' </summary>
    Private Sub DBEFieldsBO_fld_identityChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.fld_identityChanged

        ' Only turning identity on clears the default. Turning it off leaves fld_defaultvalue as
        ' it was, which at that point is empty if identity had been switched on through this
        ' property.
        If Me.fld_identity Then
            ' The assignment raises fld_defaultvalueChanged only if the stored default was
            ' different, for example "0" or DBNull.
            Me.fld_defaultvalue = ""
        End If

    End Sub

    ''' <summary>
    ''' Runs for each new row. fld_timestamp takes the local clock time.
    ''' </summary>
    Private Sub DBEFieldsBO_SetDefaultValues() Handles Me.SetDefaultValues
        ' The enum member widens to Integer implicitly. This default, together with the size
        ' below, makes a new field a VARCHAR(10).
        Me.fld_type = SqlDbType.VarChar
        ' 10 lies inside CheckFieldSize's 1 to 8000 range for VarChar, so a fresh row passes the
        ' size rule.
        Me.fld_size = 10
        Me.fld_precision = 18
        Me.fld_identity = False
        ' A seed of 1 and an increment of 1 already meet CheckFieldIdentity's limits, so switching
        ' identity on later needs no further edits to pass.
        Me.fld_identityseed = 1
        Me.fld_identityincrement = 1
        Me.fld_primarykey = False
        Me.fld_allownull = True
        ' Columns not assigned here, such as fld_name, fld_defaultvalue and fld_rank, keep
        ' whatever the new row holds. If that is DBNull, they must be set before the rule checks
        ' read them.
        Me.fld_timestamp = DateTime.Now

        Me.fld_PrimaryKeyUpdatable = False
        Me.fld_RowGuid = False

        ' Overrides the True set above when a profile is attached, so ParentProfile must be
        ' assigned before a row is added for the profile's setting to apply.
        If _ParentProfile IsNot Nothing Then
            ' dbe_allownulldefault belongs to the profile object. The value read is the one in the
            ' profile's current row at the moment the new row is created.
            Me.fld_allownull = _ParentProfile.dbe_allownulldefault
        End If
    End Sub


    ''' <summary>
    ''' Whitespace-only defaults count as empty. DefaultValue must not be Nothing, since Trim is
    ''' called on it.
    ''' </summary>
    Private Function CheckFieldIdentityWithDefaultValue(ByVal IsIdentity As Boolean, ByVal DefaultValue As String) As Boolean

        ' Example: identity True with the default "  " passes because Trim leaves it empty, while
        ' identity True with "0" breaks the rule. Identity False passes with any default.
        If IsIdentity AndAlso DefaultValue.Trim.Length <> 0 Then
            AddBrokenRule("fld_defaultvalue", "You cannot have a default value on an Identity column.")
            ' Returns False after adding the rule, but the rule handler ignores the return value.
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Defaults wrapped in parentheses or braces, and empty ones, are taken as expressions and
    ''' accepted without conversion. Any other text must parse as the column's type. Types not
    ''' listed in the Select Case accept any text.
    ''' </summary>
    Private Function CheckDefaultValue(ByVal DataType As SqlDbType, ByVal DefaultValue As String) As Boolean
        Dim bReturnValue As Boolean = True
        Dim ex As Exception

        ' Find out if the value is a TSQL structure
        If (DefaultValue.StartsWith("(") AndAlso DefaultValue.EndsWith(")")) OrElse _
                (DefaultValue.StartsWith("{") AndAlso DefaultValue.EndsWith("}")) OrElse _
                (DefaultValue.Length = 0) Then
            ' Example: "(0)" and "{x}" return here untouched. "(abc" does not, since it must both
            ' start and end with the paired marks, so it goes on to the parse for its type.
            Return True
        End If

        ' Now if we fail to convert, add the broken rule
        Try
            ' The parses use the current culture, so decimal separators and date formats are read
            ' according to the machine's settings.
            Select Case DataType
                ' Example: "12" parses, while "1.5" throws FormatException and
                ' "99999999999999999999" throws OverflowException. Both end in the Catch.
                Case SqlDbType.BigInt
                    Dim tmp As Object = Long.Parse(DefaultValue)
                ' SmallInt and TinyInt are parsed with Integer's range, so this check accepts any
                ' value Integer.Parse accepts for them.
                Case SqlDbType.Int, SqlDbType.SmallInt, SqlDbType.TinyInt
                    ' The parsed result is discarded; only whether the parse throws matters.
                    Dim tmp As Object = Integer.Parse(DefaultValue)
                Case SqlDbType.Bit
                    ' Boolean.Parse accepts only True or False text, so a numeric bit default such
                    ' as 1 fails here unless written as (1).
                    Dim tmp As Object = Boolean.Parse(DefaultValue)
                ' All five types parse as Double. Example: under a culture with a period as
                ' decimal separator, "12.5", "1,000.5" and "1e3" all pass.
                Case SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Money, SqlDbType.Real, SqlDbType.SmallMoney
                    Dim tmp As Object = Double.Parse(DefaultValue)
                ' Timestamp is grouped with the date types, so its default text must parse as a
                ' date or be wrapped in parentheses or braces.
                Case SqlDbType.DateTime, SqlDbType.SmallDateTime, SqlDbType.Timestamp
                    Dim tmp As Object = DateTime.Parse(DefaultValue)
            End Select
        Catch ex
            ' Any exception raised by the parses lands here, including FormatException and
            ' OverflowException. The exception itself is not used.
            bReturnValue = False
        End Try

        If Not bReturnValue Then
            ' One message covers every type, so it does not say which type the default failed to
            ' parse as.
            AddBrokenRule("fld_defaultvalue", "The specified default value failed during the data type conversion.  Verify the value is legal for the data type.")
        End If

        ' True also covers types with no Case above. Their text is accepted without a parse.
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Checked only for identity fields. The seed may be zero or more, and the increment must be at
    ''' least 1, so descending identities are rejected. Both failures can be reported together.
    ''' </summary>
    Private Function CheckFieldIdentity(ByVal IsIdentityField As Boolean, ByVal IdentitySeed As Integer, _
        ByVal IdentityIncrement As Integer) As Boolean

        Dim bReturnValue As Boolean = True

        If IsIdentityField Then
            ' Example: seed -1 breaks the rule, while seed 0 passes.
            If IdentitySeed < 0 Then
                bReturnValue = False
                AddBrokenRule("fld_identityseed", "Identity seed must be greater than or equal to zero.")
            End If

            ' Example: increment 0 or -5 breaks the rule. This check is independent of the seed
            ' check above, so seed -1 with increment 0 adds two rules.
            If IdentityIncrement <= 0 Then
                bReturnValue = False
                AddBrokenRule("fld_identityincrement", "Identity increment must be greater than zero.")
            End If

        End If

        ' False when either identity rule broke. Non-identity fields always return True.
        Return bReturnValue
    End Function

    Private Function CheckForMultiplePrimaryKeys() As Boolean
        ' Counts every buffered row with the flag set, across whatever tables are loaded, not just
        ' the current row's table. Two or more flagged rows give True.
        Dim bReturnValue As Boolean = Me.CurrentDataTable.Select("fld_primarykey=1").Length > 1

        If bReturnValue Then
            AddBrokenRule("fld_primarykey", "There can only be one primary key per table.")
        End If

        ' Unlike the other checks, True here means the rule broke.
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Only the four character types are checked; every other type passes with any size. A size of
    ''' -1 is accepted for all four. Example: VarChar 9000 fails with "(Range: 1-8000)", NVarChar
    ''' 4001 fails, and Char 0 fails.
    ''' </summary>
    Private Function CheckFieldSize(ByVal SQLType As SqlDbType, ByVal FieldSize As Integer) As Boolean
        Dim nErrors As Integer = 0
        Dim sDescriptor As String = ""

        Select Case SQLType
            ' Example: VarChar 50 passes, VarChar 9000 and Char 0 fail with the 1-8000 range text,
            ' and VarChar -1 passes.
            Case SqlDbType.Char, SqlDbType.VarChar
                If FieldSize <> -1 Then      ' Size cannot be "Max"
                    If FieldSize < 1 OrElse FieldSize > 8000 Then
                        nErrors += 1
                        sDescriptor = " (Range: 1-8000)"
                    End If
                End If

            ' The N types allow half the non-Unicode limit. NVarChar 4000 passes, while NVarChar
            ' 4001 fails with the 1-4000 range text.
            Case SqlDbType.NChar, SqlDbType.NVarChar
                If FieldSize <> -1 Then      ' Size cannot be "Max"
                    If FieldSize < 1 OrElse FieldSize > 4000 Then
                        nErrors += 1
                        sDescriptor = " (Range: 1-4000)"
                    End If
                End If

        End Select

        If nErrors > 0 Then
            ' At most one error can occur per call, since only one Case runs. sDescriptor holds
            ' that case's range.
            AddBrokenRule("fld_size", "Invalid Field Size" & sDescriptor)
        End If

        ' True when no error was counted.
        Return nErrors <= 0
    End Function

    ''' <summary>
    ''' Flags a name already used by another field of the same table, either in the database or
    ''' among the rows held in memory. Returns True when the name is free.
    ''' </summary>
    Private Function CheckForDuplicateField(ByVal TablePK As Integer, ByVal PrimaryKey As Integer, ByVal FieldName As String) As Boolean
        Dim intDBCount As Integer
        Dim intDTCount As Integer

        ' VB's Trim returns an empty string for Nothing. Example: " CustID " is sent to the
        ' database count as "CustID".
        FieldName = Trim(FieldName)

        ' The database count skips the row whose key equals the current row's fld_pk, so a saved
        ' row being re-checked does not match itself.
        intDBCount = GetFieldNameCount(TablePK, FieldName)
        ' The in-memory rows are counted only when the database has no match. If it has one,
        ' intDTCount stays 0 and the database count alone breaks the rule.
        If intDBCount <= 0 Then
            ' Single quotes are doubled because the name goes inside a DataTable filter literal;
            ' otherwise a name holding a quote would break the filter expression.
            intDTCount = Me.CurrentDataTable.Select("fld_tbl_pk=" & TablePK.ToString & " AND fld_name='" & Me.fld_name.Replace("'", "''") & "'").Length
            ' The current row always matches its own filter, so one is taken off. Example: three
            ' buffered rows named CustID give 3 - 1 = 2 and the rule breaks; a lone row gives 0.
            intDTCount -= 1
        End If


        ' Example: a database count of 0 with two buffered rows of the name gives 0 + (2 - 1) = 1,
        ' so the rule breaks. A database count of 1 gives 1 + 0, which also breaks it. Only 0 + 0
        ' passes.
        Dim bReturnValue As Boolean = intDBCount + intDTCount <= 0

        If Not bReturnValue Then
            ' Reported against fld_name with the same text whether the clash was found in the
            ' database or only among buffered rows.
            AddBrokenRule("fld_name", "Field with this name already exists in the database.")
        End If

        Return bReturnValue
    End Function

End Class
