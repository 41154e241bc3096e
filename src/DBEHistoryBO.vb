' Stores and loads history records for components of a profile, one row per change, recording the
' component's type, its key and parent key, its prior name, the kind of change and a time. Column
' metadata (names, database types, lengths, native codes, enum mapping and binding descriptors) is
' built once in the shared constructor and handed to the base business layer through overriding
' properties, so every instance shares the same collections. Typed properties read and write the
' base's CurrentRow, and FieldDescriptor routes data-binding access through those same properties.
' The query methods build SQL text and fill the table. CreateHistoryEntry adds a row with NewRow,
' sets its fields and optionally saves it, unless a shared flag turns history creation off.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports VelmeNex.StrataFrame.UI
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports System.Drawing
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.DBEngine.SQL


Public Class DBEHistoryBO
    Inherits BusinessLayer
    Implements IProfile

#Region " Class Implementation "

#Region " New "

    ''' <summary>
    ''' Nothing in this class assigns this container, so Dispose only releases it when something
    ''' else has set it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' The object joins the supplied container before its own setup, so the container owns it
        ' and disposes it along with its other members; passing Nothing fails here.
        Container.Add(Me)
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose call (disposing True), and the
        ' Nothing check covers the usual case where no container was ever created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base class gets its Dispose call in both paths, after this class has released what
        ' it owns.
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None
    End Sub
#End Region

#Region " Overrides "
    '***************************************************************************
    '*                             Property Overrides
    '***************************************************************************
#Region " RequiredFields "

    ''' <summary>
    ''' The attributes hide the property from the designer's property grid and keep it out of
    ''' generated designer code; the value itself lives entirely in the base class.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal value As RequiredFieldsCollection)
            MyBase.RequiredFields = value
        End Set
    End Property
#End Region

#Region " ParentRelationship "

    ''' <summary>
    ''' This uses the same designer hiding as RequiredFields, and both accessors pass straight
    ''' through to the base.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal value As IBusinessParentRelationship)
            MyBase.ParentRelationship = value
        End Set
    End Property
#End Region

    '***************************************************************************
    '*                             Function Overrides
    '***************************************************************************
#Region " GetFieldEnumType "
    ''' <summary>
    ''' This hands the base class the enum that names this object's fields, the same enum used by
    ''' FieldEnums, the typed AddBrokenRule overloads and the field security event arguments.
    ''' </summary>
    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType( _
            DBEHistoryBOFieldNames)
    End Function
#End Region

#Region " AllFieldNames "

    ''' <summary>
    ''' The bracketed list follows the same column order as the enum and CreateTableSchema. Adding
    ''' or renaming a column means changing this string, the schema, the enum, every shared
    ''' dictionary, FieldDescriptor and a typed property together.
    ''' </summary>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[dbh_pk],[dbh_dbe_pk],[dbh_historytype],[dbh_type],[dbh_typepk],[dbh_typeparentpk],[dbh_oldname],[dbh_timestamp]"
        End Get
    End Property
#End Region

#Region " TableName "

    ''' <summary>
    ''' Together with TableSchema and Database, this names the table to the base class. The
    ''' hand-written queries further down repeat the table name as literal text and do not read this
    ''' property.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBEHistory"
        End Get
    End Property
#End Region

#Region " TableSchema "

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property
#End Region

#Region " Database "

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property
#End Region

#Region " CreateTableSchema "

    Protected Overrides Function CreateTableSchema() As DataColumn()
        ' In VB the 7 is the upper bound, so the array has eight slots, one per column, and each
        ' slot index equals the matching enum member's value.
        Dim _columns(7) As DataColumn

        _columns(0) = New DataColumn("dbh_pk", GetType(Integer))
        _columns(1) = New DataColumn("dbh_dbe_pk", GetType(Integer))
        ' The history type and object type columns hold plain Integer values in the table; only
        ' their typed properties expose them as enums, converting with CType on each read.
        _columns(2) = New DataColumn("dbh_historytype", GetType(Integer))
        _columns(3) = New DataColumn("dbh_type", GetType(Integer))
        _columns(4) = New DataColumn("dbh_typepk", GetType(Integer))
        _columns(5) = New DataColumn("dbh_typeparentpk", GetType(Integer))
        _columns(6) = New DataColumn("dbh_oldname", GetType(String))
        ' This column holds the entry's time, which the SetDefaultValues handler fills with the
        ' local clock.
        _columns(7) = New DataColumn("dbh_timestamp", GetType(Date))
        Return _columns
    End Function
#End Region

#Region " PrimaryKeyFields "
    ''' <summary>
    ''' This single-element array is shared, and the property returns the same instance to every
    ''' caller across all instances.
    ''' </summary>
    Private Shared _PrimaryKeyFields() As String = {"dbh_pk"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property
#End Region

#Region " AddBrokenRule "

    '***************************************************************************
    '*                             Sub Overrides
    '***************************************************************************
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEHistoryBOFieldNames, ByVal ErrorMessage As String)
        ' The enum overload gives compile-time checked field names. The string overload accepts a
        ' raw name for fields outside the enum. Both forward unchanged.
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub
#End Region

#Region " AddBrokenRuleByKey "

    ''' <summary>
    ''' These variants take a message key instead of message text and forward it unchanged, with the
    ''' same enum or string choice for the field.
    ''' </summary>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEHistoryBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub
#End Region

    '***************************************************************************
    '*                             CreateNewFieldSecurityEventArgs
    '***************************************************************************
#Region " CreateNewFieldSecurityEventArgs "

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        ' This builds the event arguments generically over this object's field enum, which
        ' OnCheckFieldSecurity relies on because it casts to exactly that type.
        Return New CheckFieldSecurityEventArgs(Of DBEHistoryBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

#End Region

#End Region

#Region " Field Enumerators "
    Public Enum DBEHistoryBOFieldNames
        dbh_pk
        dbh_dbe_pk
        dbh_historytype
        dbh_type
        dbh_typepk
        dbh_typeparentpk
        dbh_oldname
        dbh_timestamp
        ''' <summary>
        ''' CUSTOM_FIELD follows the eight columns, so its value is 8 while the columns take 0 to 7
        ''' in schema order. It is mapped in FieldEnums but rejected by FieldDescriptor.
        ''' </summary>
        CUSTOM_FIELD
    End Enum
#End Region

#Region " Field Security "
    ''' <summary>
    ''' Shadows hides the base event behind one whose arguments are typed to this enum, so handlers
    ''' receive enum field values without casting.
    ''' </summary>
    Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEHistoryBOFieldNames))
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        ' CType throws InvalidCastException for arguments of any other type. Arguments created by
        ' CreateNewFieldSecurityEventArgs are always of this type.
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEHistoryBOFieldNames)))
    End Sub
#End Region


#Region " FieldSchema "

    ''' <summary>
    ''' Each instance describes one field for data binding. It dispatches on Field to the matching
    ''' typed property, so bound reads and writes go through CurrentRow exactly as code does.
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEHistoryBOFieldNames)

        ''' <summary>
        ''' This is shared because every descriptor describes the same owning class.
        ''' </summary>
        Shared _ComponentType As Type = GetType(DBEHistoryBO)
        Public Sub New(ByVal [field] As DBEHistoryBOFieldNames, ByVal fieldType As Type)
            MyBase.New([field], fieldType)
        End Sub
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim Result As Object
            ' For example, a descriptor created for dbh_oldname returns that property of the given
            ' component. A component that is not a DBEHistoryBO makes the cast throw
            ' InvalidCastException.
            Select Case Field
                Case DBEHistoryBOFieldNames.dbh_pk
                    Result = CType(component, DBEHistoryBO).dbh_pk
                Case DBEHistoryBOFieldNames.dbh_dbe_pk
                    Result = CType(component, DBEHistoryBO).dbh_dbe_pk
                Case DBEHistoryBOFieldNames.dbh_historytype
                    Result = CType(component, DBEHistoryBO).dbh_historytype
                Case DBEHistoryBOFieldNames.dbh_type
                    Result = CType(component, DBEHistoryBO).dbh_type
                Case DBEHistoryBOFieldNames.dbh_typepk
                    Result = CType(component, DBEHistoryBO).dbh_typepk
                Case DBEHistoryBOFieldNames.dbh_typeparentpk
                    Result = CType(component, DBEHistoryBO).dbh_typeparentpk
                Case DBEHistoryBOFieldNames.dbh_oldname
                    Result = CType(component, DBEHistoryBO).dbh_oldname
                Case DBEHistoryBOFieldNames.dbh_timestamp
                    Result = CType(component, DBEHistoryBO).dbh_timestamp
                Case Else
                    ' CUSTOM_FIELD, and any integer outside the enum, ends up here.
                    Throw New BusinessLayerException("Field not supported.")
            End Select
            Return Result
        End Function
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case Field
                Case DBEHistoryBOFieldNames.dbh_pk
                    ' The value arrives as Object and is converted to the property's type at run
                    ' time, so a value that cannot convert throws at assignment.
                    CType(component, DBEHistoryBO).dbh_pk = value
                Case DBEHistoryBOFieldNames.dbh_dbe_pk
                    CType(component, DBEHistoryBO).dbh_dbe_pk = value
                Case DBEHistoryBOFieldNames.dbh_historytype
                    CType(component, DBEHistoryBO).dbh_historytype = value
                Case DBEHistoryBOFieldNames.dbh_type
                    CType(component, DBEHistoryBO).dbh_type = value
                Case DBEHistoryBOFieldNames.dbh_typepk
                    CType(component, DBEHistoryBO).dbh_typepk = value
                Case DBEHistoryBOFieldNames.dbh_typeparentpk
                    CType(component, DBEHistoryBO).dbh_typeparentpk = value
                Case DBEHistoryBOFieldNames.dbh_oldname
                    CType(component, DBEHistoryBO).dbh_oldname = value
                Case DBEHistoryBOFieldNames.dbh_timestamp
                    CType(component, DBEHistoryBO).dbh_timestamp = value
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Sub
        ''' <summary>
        ''' This reports DBEHistoryBO as the type every one of these descriptors belongs to.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return _ComponentType
            End Get
        End Property
    End Class
#End Region

#Region " Field Caches "
    '*********************************************************************************************
    '*  When adding/removing fields that require additional custom code to
    '*  handle the desired operation, add a new case statement to the appropriate 'Get' Property.
    '*********************************************************************************************
    'No broken rules found in validation file.
    'No dictionary values found in validation file.
    'No dictionary key values found in validation file.

    Private Shared _AllFieldsList As List(Of String)
    Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Private Shared _FieldLengths As Dictionary(Of String, Integer)
    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
    ''' <summary>
    ''' The shared constructor leaves this dictionary empty, so no field has a permission key in it.
    ''' </summary>
    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
    ''' <summary>
    ''' This flag is read and set only through AreCustomDescriptorsEvaluated, which flips it to True
    ''' on its first read.
    ''' </summary>
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary


    ''' <summary>
    ''' This runs once, before the class is first used, and fills every shared metadata collection.
    ''' The string keys must match the column names exactly, since the base looks fields up by name.
    ''' </summary>
    Shared Sub New()
        '********************************************************************************
        '*                          PropertyDescriptors
        '********************************************************************************
        _PropertyDescriptors = New PropertyDescriptorDictionary(13)
        _PropertyDescriptors.Add("dbh_pk", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("dbh_dbe_pk", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_dbe_pk, GetType(System.Int32)))
        ' For the two enum-backed fields the descriptor type is the enum, matching the property
        ' type, while FieldDbTypes and the DataColumn treat them as integers.
        _PropertyDescriptors.Add("dbh_historytype", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_historytype, GetType(VelmeNex.StrataFrame.DBEngine.SQL.DBEHistoryType)))
        _PropertyDescriptors.Add("dbh_type", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_type, GetType(VelmeNex.StrataFrame.DBEngine.SQL.DBEObjectType)))
        _PropertyDescriptors.Add("dbh_typepk", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_typepk, GetType(System.Int32)))
        _PropertyDescriptors.Add("dbh_typeparentpk", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_typeparentpk, GetType(System.Int32)))
        _PropertyDescriptors.Add("dbh_oldname", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_oldname, GetType(System.String)))
        _PropertyDescriptors.Add("dbh_timestamp", New FieldDescriptor(DBEHistoryBOFieldNames.dbh_timestamp, GetType(System.DateTime)))

        '********************************************************************************
        '*                          AllFieldsList
        '********************************************************************************
        _AllFieldsList = New List(Of String)(8)
        ' The order here matches AllFieldNames, the enum and CreateTableSchema.
        _AllFieldsList.Add("dbh_pk")
        _AllFieldsList.Add("dbh_dbe_pk")
        _AllFieldsList.Add("dbh_historytype")
        _AllFieldsList.Add("dbh_type")
        _AllFieldsList.Add("dbh_typepk")
        _AllFieldsList.Add("dbh_typeparentpk")
        _AllFieldsList.Add("dbh_oldname")
        _AllFieldsList.Add("dbh_timestamp")

        '********************************************************************************
        '*                          FieldDbTypes
        '********************************************************************************
        _FieldDbTypes = New Dictionary(Of String, DbType)(8)
        _FieldDbTypes.Add("dbh_pk", DbType.Int32)
        _FieldDbTypes.Add("dbh_dbe_pk", DbType.Int32)
        _FieldDbTypes.Add("dbh_historytype", DbType.Int32)
        _FieldDbTypes.Add("dbh_type", DbType.Int32)
        _FieldDbTypes.Add("dbh_typepk", DbType.Int32)
        _FieldDbTypes.Add("dbh_typeparentpk", DbType.Int32)
        ' The old name is the only non-integer, non-date field. It is sent as an ANSI string, with
        ' a length of 100 in FieldLengths.
        _FieldDbTypes.Add("dbh_oldname", DbType.AnsiString)
        _FieldDbTypes.Add("dbh_timestamp", DbType.DateTime)

        '********************************************************************************
        '*                          FieldEnums
        '********************************************************************************
        _FieldEnums = New BusinessLayerFieldEnumDictionary(9)
        _FieldEnums.Add("dbh_pk", DBEHistoryBOFieldNames.dbh_pk)
        _FieldEnums.Add("dbh_dbe_pk", DBEHistoryBOFieldNames.dbh_dbe_pk)
        _FieldEnums.Add("dbh_historytype", DBEHistoryBOFieldNames.dbh_historytype)
        _FieldEnums.Add("dbh_type", DBEHistoryBOFieldNames.dbh_type)
        _FieldEnums.Add("dbh_typepk", DBEHistoryBOFieldNames.dbh_typepk)
        _FieldEnums.Add("dbh_typeparentpk", DBEHistoryBOFieldNames.dbh_typeparentpk)
        _FieldEnums.Add("dbh_oldname", DBEHistoryBOFieldNames.dbh_oldname)
        _FieldEnums.Add("dbh_timestamp", DBEHistoryBOFieldNames.dbh_timestamp)
        ' This is the only dictionary with nine entries: CUSTOM_FIELD appears here and nowhere
        ' else among the collections.
        _FieldEnums.Add("CUSTOM_FIELD", DBEHistoryBOFieldNames.CUSTOM_FIELD)


        '********************************************************************************
        '*                          FieldLengths
        '********************************************************************************
        _FieldLengths = New Dictionary(Of String, Integer)(8)
        ' The integer fields each get 4, dbh_oldname gets 100 and dbh_timestamp gets 8.
        _FieldLengths.Add("dbh_pk", 4)
        _FieldLengths.Add("dbh_dbe_pk", 4)
        _FieldLengths.Add("dbh_historytype", 4)
        _FieldLengths.Add("dbh_type", 4)
        _FieldLengths.Add("dbh_typepk", 4)
        _FieldLengths.Add("dbh_typeparentpk", 4)
        _FieldLengths.Add("dbh_oldname", 100)
        _FieldLengths.Add("dbh_timestamp", 8)

        '********************************************************************************
        '*                          FieldNativeDbTypes
        '********************************************************************************
        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(8)
        ' All six integer fields share one native code, and the string and date fields each have
        ' their own.
        _FieldNativeDbTypes.Add("dbh_pk", 8)
        _FieldNativeDbTypes.Add("dbh_dbe_pk", 8)
        _FieldNativeDbTypes.Add("dbh_historytype", 8)
        _FieldNativeDbTypes.Add("dbh_type", 8)
        _FieldNativeDbTypes.Add("dbh_typepk", 8)
        _FieldNativeDbTypes.Add("dbh_typeparentpk", 8)
        _FieldNativeDbTypes.Add("dbh_oldname", 22)
        _FieldNativeDbTypes.Add("dbh_timestamp", 4)

        '********************************************************************************
        '*                          FieldPermissionKeys
        '********************************************************************************
        _FieldPermissionKeys = New Dictionary(Of String, String)(8)
    End Sub


    '***************************************************************************
    '*                             Get Properties
    '***************************************************************************
#Region " Get Properties "

    ''' <summary>
    ''' These getters return the shared instances themselves, so a change made through any instance
    ''' is seen by all of them.
    ''' </summary>
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    Public Overrides ReadOnly Property FieldDbTypes() As Collections.Generic.Dictionary(Of String, DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property

    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property

    Public Overrides ReadOnly Property FieldLengths() As Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property

    Public Overrides ReadOnly Property FieldNativeDbTypes() As Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    Public Overrides ReadOnly Property FieldPermissionKeys() As Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            ' This returns the old value and then sets the flag. The first read anywhere in the
            ' process returns False and every later read returns True, for all instances, so the
            ' base sees False at most once.
            Dim ReturnValue As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return ReturnValue
        End Get
    End Property

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

#End Region


#End Region

#End Region

#Region " Fields "

#Region " dbh_pk "
    <Description("Primary Key")> _
    <BusinessFieldDisplayInEditor()> _
     <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_pk() As Integer
        Get
            ' The value is taken from the base's current row, and a DBNull in the column makes
            ' CType throw InvalidCastException.
            Return CType(CurrentRow("dbh_pk"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbh_pk") = Value
        End Set
    End Property
#End Region

#Region " dbh_dbe_pk "
    <Description("Foreign Key")> _
    <BusinessFieldDisplayInEditor()> _
     <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_dbe_pk() As Integer
        Get
            ' This key ties the entry to its profile, and every query method except GetAllByTypePK
            ' filters on it.
            Return CType(CurrentRow("dbh_dbe_pk"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbh_dbe_pk") = Value
        End Set
    End Property
#End Region

#Region " dbh_historytype "
    <Description("History Type")> _
    <BusinessFieldDisplayInEditor()> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_historytype() As DBEHistoryType
        Get
            ' The stored integer is converted to DBEHistoryType, and an integer with no named
            ' member still converts, giving an unnamed enum value.
            Return CType(CurrentRow("dbh_historytype"), DBEHistoryType)
        End Get
        Set(ByVal Value As DBEHistoryType)
            CurrentRow("dbh_historytype") = Value
        End Set
    End Property
#End Region

#Region " dbh_type "
    <Description("Component Type")> _
    <BusinessFieldDisplayInEditor()> _
     <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_type() As DBEObjectType
        Get
            ' This uses the same integer-to-enum conversion as dbh_historytype, here to
            ' DBEObjectType.
            Return CType(CurrentRow("dbh_type"), DBEObjectType)
        End Get
        Set(ByVal Value As DBEObjectType)
            CurrentRow("dbh_type") = Value
        End Set
    End Property
#End Region

#Region " dbh_typepk "
    <Description("Component Primary Key")> _
    <BusinessFieldDisplayInEditor()> _
     <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_typepk() As Integer
        Get
            ' Together with dbh_type, this key identifies one component. GetAllFiltered with a
            ' TypePK and GetAllByTypePK filter on the pair.
            Return CType(CurrentRow("dbh_typepk"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbh_typepk") = Value
        End Set
    End Property
#End Region

#Region " dbh_typeparentpk "
    <Description("Component Foreign Key")> _
    <BusinessFieldDisplayInEditor()> _
     <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_typeparentpk() As Integer
        Get
            ' This parent key is stored with each entry, and no query in this class filters on it.
            Return CType(CurrentRow("dbh_typeparentpk"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbh_typeparentpk") = Value
        End Set
    End Property
#End Region

#Region " dbh_oldname "
    <Description("Old Name")> _
    <BusinessFieldDisplayInEditor()> _
     <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_oldname() As String
        Get
            ' A DBNull value throws here as well, because VB's CType cannot convert DBNull to
            ' String.
            Return CType(CurrentRow("dbh_oldname"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("dbh_oldname") = Value
        End Set
    End Property
#End Region

#Region " dbh_timestamp "
    <Description("Time Stamp")> _
    <BusinessFieldDisplayInEditor()> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property dbh_timestamp() As Date
        Get
            ' This holds the time set by the SetDefaultValues handler unless a caller assigns
            ' another.
            Return CType(CurrentRow("dbh_timestamp"), Date)
        End Get
        Set(ByVal Value As Date)
            CurrentRow("dbh_timestamp") = Value
        End Set
    End Property
#End Region

#End Region

#Region " Database Access Methods "
    Public Overloads Sub GetAll(ByVal ProfilePK As Integer)
        ' With ProfilePK 12 the query text is "SELECT * FROM DBEHistory WHERE dbh_dbe_pk = 12
        ' ORDER BY dbh_type, dbh_typepk, dbh_timestamp DESC", which groups entries by component
        ' type and then component key, newest first within each.
        FillDataTable("SELECT * FROM DBEHistory WHERE dbh_dbe_pk = " & ProfilePK.ToString & " ORDER BY dbh_type, dbh_typepk, dbh_timestamp DESC")
    End Sub
    Public Overloads Sub GetAllFiltered(ByVal ProfilePK As Integer, ByVal ObjectType As DBEObjectType, ByVal HistoryType As DBEHistoryType)
        ' The enums pass through CInt so the SQL gets the stored integer values. All three
        ' conditions are combined with AND, and the order matches GetAll.
        FillDataTable("SELECT * FROM DBEHistory WHERE dbh_dbe_pk = " & ProfilePK.ToString & " AND dbh_type = " & CInt(ObjectType).ToString & " AND dbh_historytype = " & CInt(HistoryType).ToString & " ORDER BY dbh_type, dbh_typepk, dbh_timestamp DESC")
    End Sub
    Public Overloads Sub GetAllFiltered(ByVal ProfilePK As Integer, ByVal ObjectType As DBEObjectType)
        ' This overload narrows the query to one component type across all history types.
        FillDataTable("SELECT * FROM DBEHistory WHERE dbh_dbe_pk = " & ProfilePK.ToString & " AND dbh_type = " & CInt(ObjectType).ToString & " ORDER BY dbh_type, dbh_typepk, dbh_timestamp DESC")
    End Sub
    Public Overloads Sub GetAllFiltered(ByVal ProfilePK As Integer, ByVal ObjectType As DBEObjectType, ByVal TypePK As Integer)
        ' Adding dbh_typepk narrows the result to one component's history within the profile,
        ' newest first.
        FillDataTable("SELECT * FROM DBEHistory WHERE dbh_dbe_pk = " & ProfilePK.ToString & " AND dbh_type = " & CInt(ObjectType).ToString & " AND dbh_typepk = " & TypePK.ToString & " ORDER BY dbh_type, dbh_typepk, dbh_timestamp DESC")
    End Sub
    Public Overloads Sub GetAllFiltered(ByVal ProfilePK As Integer, ByVal HistoryType As DBEHistoryType)
        ' This overload narrows the query to one kind of change across all component types.
        FillDataTable("SELECT * FROM DBEHistory WHERE dbh_dbe_pk = " & ProfilePK.ToString & " AND dbh_historytype = " & CInt(HistoryType).ToString & " ORDER BY dbh_type, dbh_typepk, dbh_timestamp DESC")
    End Sub
    Public Overloads Sub GetAllFiltered(ByVal ProfilePK As Integer, ByVal SelectionCriteria As String)
        Dim strSQL As String = String.Empty

        strSQL &= "SELECT * FROM DBEHistory WHERE dbh_dbe_pk = " & ProfilePK.ToString
        ' With ProfilePK 5 and criteria "dbh_typepk = 3", the text becomes "... WHERE dbh_dbe_pk =
        ' 5 AND dbh_typepk = 3 ORDER BY ...". With empty criteria, the AND is left out and only
        ' the profile filter remains.
        If SelectionCriteria.Length > 0 Then
            strSQL &= " AND "
        End If
        ' The criteria text is inserted as written, and a Nothing argument fails earlier at the
        ' Length check.
        strSQL &= SelectionCriteria & " ORDER BY dbh_type, dbh_typepk, dbh_timestamp DESC"

        FillDataTable(strSQL)
    End Sub
    Public Overloads Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        ' The interface method delegates to GetAll, so it uses the same profile filter and order.
        GetAll(ProfilePK)
    End Sub
    Public Overloads Sub GetAllByTypePK(ByVal TypePK As Integer, ByVal ObjectType As DBEObjectType)
        ' Unlike the other queries, this one does not filter on profile and has no ORDER BY, so it
        ' returns that component's rows from every profile in whatever order the database returns
        ' them.
        FillDataTable("SELECT * FROM DBEHistory WHERE dbh_typepk = " & TypePK.ToString & " AND dbh_type = " & CInt(ObjectType).ToString)

    End Sub
    ''' <summary>
    ''' Deletes all DBEHistory for the provided Profile PK
    ''' </summary>
    Public Function DeleteAll(ByVal ProfilePK As Integer) As Integer
        ' The returned number is whatever count ExecuteNonQuery reports for the DELETE.
        Return ExecuteNonQuery("DELETE FROM dbehistory WHERE dbh_dbe_pk=" & ProfilePK.ToString)
    End Function

#End Region

#Region " Additional Properties "

    Private Shared _IgnoreHistoryRecordCreation As Boolean = False
    ''' <summary>
    ''' The flag is shared, so setting it affects every instance, and while it is True,
    ''' CreateHistoryEntry adds nothing.
    ''' </summary>
    Public Shared Property IgnoreHistoryRecordCreation() As Boolean
        Get
            Return _IgnoreHistoryRecordCreation
        End Get
        Set(ByVal value As Boolean)
            _IgnoreHistoryRecordCreation = value
        End Set
    End Property
#End Region

#Region " Additional Functions "

    Private Sub DBEHistoryBO_SetDefaultValues() Handles Me.SetDefaultValues
        ' These defaults give each new row the Change history type and the local time at creation.
        dbh_historytype = DBEHistoryType.Change
        dbh_timestamp = Date.Now
    End Sub

    Public Sub CreateHistoryEntry(ByVal PriorName As String, ByVal ObjectType As DBEObjectType, ByVal ProfilePK As Integer, ByVal TypePK As Integer, ByVal TypeParentPK As Integer, Optional ByVal HistoryType As DBEHistoryType = DBEHistoryType.Change, Optional ByVal SaveRecord As Boolean = True)
        ' The method exits before NewRow, so while the flag is set the table is left untouched and
        ' nothing is saved.
        If IgnoreHistoryRecordCreation Then
            Exit Sub
        End If
        ' NewRow has to come first because every property setter below writes into CurrentRow.
        NewRow()

        ' This overwrites the Change default with the caller's history type, which is itself
        ' Change when omitted.
        dbh_historytype = HistoryType

        dbh_dbe_pk = ProfilePK
        dbh_typepk = TypePK
        dbh_typeparentpk = TypeParentPK
        dbh_type = ObjectType
        ' This method never assigns dbh_timestamp, and within this class only the SetDefaultValues
        ' handler does.
        dbh_oldname = PriorName

        If SaveRecord Then
            ' With SaveRecord False, the new row stays pending in the table, so several entries
            ' can be added and then written by one later Save.
            Save()
        End If
    End Sub
#End Region

End Class
