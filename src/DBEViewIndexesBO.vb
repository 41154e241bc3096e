' Maps the DBEViewIndexes table, where each row describes an index on a view and points to its
' parent view record through vidx_vw_pk. A shared constructor builds the field metadata once for
' the type: field list, database types, lengths, enum map and property descriptors. The instance
' properties hand back those shared objects, and the typed field properties read and write
' CurrentRow. Query methods load rows for a view or a profile, delete all rows of a view, and
' count name or clustered-index conflicts. The CheckRulesOnCurrentRow handler uses those counts to
' add broken rules, and SetDefaultValues fills new rows so the rule checks never read DBNull
' flags.
Imports System.Data.Common
Imports VelmeNex.StrataFrame.Data

Imports System.ComponentModel

Imports System.Collections
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports VelmeNex.StrataFrame.Security
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports System.Data.SqlClient

''' <summary>
''' Business object for view index rows; it implements IProfile through GetAllByProfilePK further
''' down.
''' </summary>
Public Class DBEViewIndexesBO
   Inherits VelmeNex.StrataFrame.Business.BusinessLayer

    Implements IProfile


    ''' <summary>
    ''' Default constructor; InitializeComponent wires the parent view relationship and the two
    ''' required fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Adds this object to the supplied container before initializing, so the container can dispose
    ''' it with its other components.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New()

        ' Required for the Windows.Forms Class Composition Designer support
        Container.Add(Me)

        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose, not on the finalizer path;
        ' the base class is always called afterwards.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by Windows.Forms Class Composition Designer - do not modify
    Private components As System.ComponentModel.IContainer

    'NOTE: Component Designer generates the following procedure.
    'Do not modify it using the code editor; use
    'the Component Designer.
    Private Sub InitializeComponent()
        Dim rp1 As BusinessParentRelationship = New BusinessParentRelationship
        Dim rf1 As RequiredField = New RequiredField
        Dim rf2 As RequiredField = New RequiredField

        ' Configure relationship with parent view
        rp1.ForeignKeyField() = New String() {"vidx_vw_pk"}
        rp1.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEViewsBO"
        rp1.ParentPrimaryKeyField() = New String() {"vw_pk"}

        Me.ParentRelationship = rp1

        ' Setup required fields
        rf1.FieldName = "vidx_name"
        rf1.FieldType = SqlDbType.Text

        rf2.FieldName = "vidx_desc"
        rf2.FieldType = SqlDbType.Text

        Me.RequiredFields.AddRange(New RequiredField() {rf1, rf2})

        MyBase.UpdateConcurrencyType = ConcurrencyTypeOptions.None

    End Sub

    ''' <summary>
    ''' Forwards to the base collection unchanged; the attributes hide it from the property grid and
    ''' keep the designer from serializing it.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> Public Overrides Property RequiredFields() As VelmeNex.StrataFrame.Business.RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As VelmeNex.StrataFrame.Business.RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the base; InitializeComponent sets it to the relationship keyed
    ''' vidx_vw_pk to vw_pk.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> Public Overrides Property ParentRelationship() As VelmeNex.StrataFrame.Business.IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal Value As IBusinessParentRelationship)
            MyBase.ParentRelationship = Value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed column list in the same order as CreateTableSchema and _AllFieldsList; a new
    ''' column must be added to all three.
    ''' </summary>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[vidx_pk],[vidx_vw_pk],[vidx_name],[vidx_desc],[vidx_clustered],[vidx_unique],[vidx_indextype],[vidx_fillfactor],[vidx_padindex],[vidx_timestamp]"
        End Get
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    ''' <summary>
    ''' The shared array itself is returned, not a copy, so any change a caller makes to it is seen
    ''' by every instance.
    ''' </summary>
    Private Shared _PrimaryKeyFields() As String = New String() {"vidx_pk"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property


    ''' <summary>
    ''' TableName and TableSchema together give the table dbo.DBEViewIndexes that this object reads
    ''' and writes.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBEViewIndexes"
        End Get
    End Property

	Public Overrides ReadOnly Property TableSchema() As String
		Get
			Return "dbo"
		End Get
	End Property

    ''' <summary>
    ''' Column types here must agree with the casts in the typed properties (CInt, CStr, CBool,
    ''' CDate), or reading a field throws.
    ''' </summary>
    Protected Overrides Function CreateTableSchema() As DataColumn()
        Return New DataColumn() {New DataColumn("vidx_pk", GetType(Integer)), _
				New DataColumn("vidx_vw_pk", GetType(Integer)), _
				New DataColumn("vidx_name", GetType(String)), _
				New DataColumn("vidx_desc", GetType(String)), _
				New DataColumn("vidx_clustered", GetType(Boolean)), _
				New DataColumn("vidx_unique", GetType(Boolean)), _
				New DataColumn("vidx_indextype", GetType(Integer)), _
				New DataColumn("vidx_fillfactor", GetType(Integer)), _
				New DataColumn("vidx_padindex", GetType(Boolean)), _
				New DataColumn("vidx_timestamp", GetType(Date))}
    End Function


    ''' <summary>
    ''' Shadows the base overloads so code in this class passes the typed field enum; it is widened
    ''' to System.Enum for the base call.
    ''' </summary>
    Protected Shadows Sub AddBrokenRule(ByVal Field As DBEViewIndexesBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(CType(Field, System.Enum), ErrorMessage)
    End Sub

    ''' <summary>
    ''' String overload for fields with no enum member, handed to the base unchanged.
    ''' </summary>
    Protected Shadows Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub


    ''' <summary>
    ''' Same pattern as AddBrokenRule, but it takes a message key instead of literal message text.
    ''' </summary>
    Protected Shadows Sub AddBrokenRuleByKey(ByVal Field As DBEViewIndexesBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(CType(Field, System.Enum), ErrorMessageKey)
    End Sub


    Protected Shadows Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub


    ''' <summary>
    ''' All the shared metadata fields below are filled once in the shared constructor and are
    ''' common to every instance.
    ''' </summary>
    Private Shared _AllFieldsList As List(Of String)
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property


    Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property


    ''' <summary>
    ''' Maps field names to enum members, including CUSTOM_FIELD, so it has one more entry than the
    ''' column dictionaries.
    ''' </summary>
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property


    ''' <summary>
    ''' Holds the byte sizes of the fixed-width types (4 for Integer, 1 for Boolean, 8 for Date)
    ''' plus the entries for vidx_name and vidx_desc.
    ''' </summary>
    Private Shared _FieldLengths As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property


    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property


    ''' <summary>
    ''' Created empty in the shared constructor, so no field carries a permission key.
    ''' </summary>
    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Primary Key")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_pk() As Integer
        Get
            ' Each getter casts the raw CurrentRow value; if the column holds DBNull, CInt, CStr,
            ' CBool or CDate throws InvalidCastException rather than returning a default.
            Return CInt(CurrentRow("vidx_pk"))
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("vidx_pk") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Foreign Key")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_vw_pk() As Integer
        Get
            Return CInt(CurrentRow("vidx_vw_pk"))
        End Get
        Set(ByVal Value As Integer)
            ' Setting this changes which parent view the row belongs to; GetAll and the rule
            ' checks all filter on this value.
            CurrentRow("vidx_vw_pk") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Index Name")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_name() As String
        Get
            Return CStr(CurrentRow("vidx_name"))
        End Get
        Set(ByVal Value As String)
            CurrentRow("vidx_name") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Description")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_desc() As String
        Get
            ' CStr on a DBNull description throws, so rows loaded with a null vidx_desc cannot be
            ' read through this property.
            Return CStr(CurrentRow("vidx_desc"))
        End Get
        Set(ByVal Value As String)
            CurrentRow("vidx_desc") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Clustered")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_clustered() As Boolean
        Get
            ' Read by the clustered rule check, so it must hold a Boolean before rules run.
            Return CBool(CurrentRow("vidx_clustered"))
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("vidx_clustered") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Unique")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_unique() As Boolean
        Get
            Return CBool(CurrentRow("vidx_unique"))
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("vidx_unique") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Index Type")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_indextype() As Integer
        Get
            Return CInt(CurrentRow("vidx_indextype"))
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("vidx_indextype") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Fill Factor")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_fillfactor() As Integer
        Get
            ' SetDefaultValues assigns Nothing here, which for an Integer stores 0, not DBNull.
            Return CInt(CurrentRow("vidx_fillfactor"))
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("vidx_fillfactor") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Pad Index Percentage")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_padindex() As Boolean
        Get
            Return CBool(CurrentRow("vidx_padindex"))
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("vidx_padindex") = Value
        End Set
    End Property

    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Time Stamp")> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property vidx_timestamp() As Date
        Get
            ' Filled with the local time when a new row gets its defaults; nothing in this class
            ' refreshes it later.
            Return CDate(CurrentRow("vidx_timestamp"))
        End Get
        Set(ByVal Value As Date)
            CurrentRow("vidx_timestamp") = Value
        End Set
    End Property


#Region "Field Security"

    ''' <summary>
    ''' Represents the Field enum we create and use in our BusinessLayer-derived class
    ''' to represent physical model fields. We must provide this enum in the GetFieldEnumType
    ''' function for our class so that the framework can resolve physical model field names
    ''' to enum values.
    ''' </summary>
    Public Enum DBEViewIndexesBOFieldNames
        vidx_pk
        vidx_vw_pk
        vidx_name
        vidx_desc
        vidx_clustered
        vidx_unique
        vidx_indextype
        vidx_fillfactor
        vidx_padindex
        vidx_timestamp
        ''' <summary>
        ''' Has no column behind it; the FieldDescriptor GetValue and SetValue throw for it, and
        ''' only _FieldEnums maps it.
        ''' </summary>
        CUSTOM_FIELD
    End Enum

    ''' <summary>
    ''' Returns the field enum defined in this class as an enum type.
    ''' </summary>
    Public Overrides Function GetFieldEnumType() As Type
        ' The framework uses this enum type to turn the field names held in _FieldEnums into enum
        ' values.
        Return GetType(DBEViewIndexesBOFieldNames)
    End Function

    ''' <summary>
    ''' Builds arguments typed with this class's enum so that handlers of CheckFieldSecurity receive
    ''' the field as a DBEViewIndexesBOFieldNames value.
    ''' </summary>
    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, _
            ByVal PermissionKey As System.String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As VelmeNex.StrataFrame.Business.CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DBEViewIndexesBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    ''' <summary>
    ''' Shadows the base event with a version whose argument carries the typed field enum.
    ''' </summary>
    Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEViewIndexesBOFieldNames))

    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As VelmeNex.StrataFrame.Business.CheckFieldSecurityEventArgsBase)
        ' The cast only holds for arguments built by CreateNewFieldSecurityEventArgs; any other
        ' CheckFieldSecurityEventArgsBase subtype throws InvalidCastException here.
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEViewIndexesBOFieldNames)))
    End Sub

#End Region

#Region " PropertyDescriptor "

    ''' <summary>
    ''' Provides customized information about fields through PropertyDescriptor objects.
    ''' </summary>
    ''' <remarks>The PropertyDescriptorDictionary provides a large size 
    ''' to avoid potential resizing.  This could be tuned.</remarks>
    Private Class FieldDescriptor : Inherits FieldPropertyDescriptor(Of DBEViewIndexesBOFieldNames)

        ''' <summary>
        ''' One descriptor exists per data field, each pairing the enum member with the CLR type
        ''' used in the shared constructor.
        ''' </summary>
        Public Sub New(ByVal field As DBEViewIndexesBOFieldNames, ByVal fieldType As System.Type)
            MyBase.New(field, fieldType)
        End Sub

        ''' <summary>
        ''' Reads through the typed property, so the same DBNull casting rules apply; component must
        ''' be a DBEViewIndexesBO or CType throws.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Select Case MyBase.Field

                Case DBEViewIndexesBOFieldNames.vidx_pk
                    Return CType(component, DBEViewIndexesBO).vidx_pk
                Case DBEViewIndexesBOFieldNames.vidx_vw_pk
                    Return CType(component, DBEViewIndexesBO).vidx_vw_pk
                Case DBEViewIndexesBOFieldNames.vidx_name
                    Return CType(component, DBEViewIndexesBO).vidx_name
                Case DBEViewIndexesBOFieldNames.vidx_desc
                    Return CType(component, DBEViewIndexesBO).vidx_desc
                Case DBEViewIndexesBOFieldNames.vidx_clustered
                    Return CType(component, DBEViewIndexesBO).vidx_clustered
                Case DBEViewIndexesBOFieldNames.vidx_unique
                    Return CType(component, DBEViewIndexesBO).vidx_unique
                Case DBEViewIndexesBOFieldNames.vidx_indextype
                    Return CType(component, DBEViewIndexesBO).vidx_indextype
                Case DBEViewIndexesBOFieldNames.vidx_fillfactor
                    Return CType(component, DBEViewIndexesBO).vidx_fillfactor
                Case DBEViewIndexesBOFieldNames.vidx_padindex
                    Return CType(component, DBEViewIndexesBO).vidx_padindex
                Case DBEViewIndexesBOFieldNames.vidx_timestamp
                    Return CType(component, DBEViewIndexesBO).vidx_timestamp
                Case Else
                    ' Reached for CUSTOM_FIELD or any enum value without a case above.
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        ''' <summary>
        ''' Converts the incoming object with CType before assigning; for example, a Nothing value
        ''' becomes 0 for Integer fields and False for Boolean ones.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case MyBase.Field

                Case DBEViewIndexesBOFieldNames.vidx_pk
                    CType(component, DBEViewIndexesBO).vidx_pk = CType(value, Integer)

                Case DBEViewIndexesBOFieldNames.vidx_vw_pk
                    CType(component, DBEViewIndexesBO).vidx_vw_pk = CType(value, Integer)

                Case DBEViewIndexesBOFieldNames.vidx_name
                    CType(component, DBEViewIndexesBO).vidx_name = CType(value, String)

                Case DBEViewIndexesBOFieldNames.vidx_desc
                    CType(component, DBEViewIndexesBO).vidx_desc = CType(value, String)

                Case DBEViewIndexesBOFieldNames.vidx_clustered
                    CType(component, DBEViewIndexesBO).vidx_clustered = CType(value, Boolean)

                Case DBEViewIndexesBOFieldNames.vidx_unique
                    CType(component, DBEViewIndexesBO).vidx_unique = CType(value, Boolean)

                Case DBEViewIndexesBOFieldNames.vidx_indextype
                    CType(component, DBEViewIndexesBO).vidx_indextype = CType(value, Integer)

                Case DBEViewIndexesBOFieldNames.vidx_fillfactor
                    CType(component, DBEViewIndexesBO).vidx_fillfactor = CType(value, Integer)

                Case DBEViewIndexesBOFieldNames.vidx_padindex
                    CType(component, DBEViewIndexesBO).vidx_padindex = CType(value, Boolean)

                Case DBEViewIndexesBOFieldNames.vidx_timestamp
                    CType(component, DBEViewIndexesBO).vidx_timestamp = CType(value, Date)

                Case Else
                    ' Mirrors GetValue: any field without a case above cannot be set through a
                    ' descriptor.
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Sub

        ''' <summary>
        ''' Every descriptor reports DBEViewIndexesBO as the type it reads from, which is what the
        ''' casts in GetValue and SetValue require.
        ''' </summary>
        Private Shared _ComponentType As System.Type = GetType(DBEViewIndexesBO)
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return _ComponentType
            End Get
        End Property

    End Class


    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary

    ''' <summary>
    ''' The getter has a side effect: the first read returns False and sets the shared flag, and
    ''' every later read, from any instance, returns True.
    ''' </summary>
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim result As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The shared dictionary filled in the shared constructor, keyed by field name.
    ''' </summary>
    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

    ''' <summary>
    ''' Runs once before the type is first used, so all the shared metadata above is ready before
    ''' any instance reads it.
    ''' </summary>
    Shared Sub New()

        ' Add property descriptors
        ' This capacity will need to be maintained to be larger than the number of properties.
        _PropertyDescriptors = New PropertyDescriptorDictionary(15)

        ' Ten descriptors against a capacity of 15; the keys must match the column names exactly.
        _PropertyDescriptors.Add("vidx_pk", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_pk, GetType(Integer)))
        _PropertyDescriptors.Add("vidx_vw_pk", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_vw_pk, GetType(Integer)))
        _PropertyDescriptors.Add("vidx_name", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_name, GetType(String)))
        _PropertyDescriptors.Add("vidx_desc", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_desc, GetType(String)))
        _PropertyDescriptors.Add("vidx_clustered", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_clustered, GetType(Boolean)))
        _PropertyDescriptors.Add("vidx_unique", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_unique, GetType(Boolean)))
        _PropertyDescriptors.Add("vidx_indextype", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_indextype, GetType(Integer)))
        _PropertyDescriptors.Add("vidx_fillfactor", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_fillfactor, GetType(Integer)))
        _PropertyDescriptors.Add("vidx_padindex", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_padindex, GetType(Boolean)))
        _PropertyDescriptors.Add("vidx_timestamp", New DBEViewIndexesBO.FieldDescriptor(DBEViewIndexesBOFieldNames.vidx_timestamp, GetType(Date)))

        ' Same ten names in the same order as AllFieldNames and CreateTableSchema.
        _AllFieldsList = New List(Of String)(10)
        _AllFieldsList.Add("vidx_pk")
        _AllFieldsList.Add("vidx_vw_pk")
        _AllFieldsList.Add("vidx_name")
        _AllFieldsList.Add("vidx_desc")
        _AllFieldsList.Add("vidx_clustered")
        _AllFieldsList.Add("vidx_unique")
        _AllFieldsList.Add("vidx_indextype")
        _AllFieldsList.Add("vidx_fillfactor")
        _AllFieldsList.Add("vidx_padindex")
        _AllFieldsList.Add("vidx_timestamp")

        ' vidx_name and vidx_desc are sent as AnsiString; the rest match the CLR types used in
        ' CreateTableSchema.
        _FieldDbTypes = New Dictionary(Of String, DbType)(10)
        _FieldDbTypes.Add("vidx_pk", DbType.Int32)
        _FieldDbTypes.Add("vidx_vw_pk", DbType.Int32)
        _FieldDbTypes.Add("vidx_name", DbType.AnsiString)
        _FieldDbTypes.Add("vidx_desc", DbType.AnsiString)
        _FieldDbTypes.Add("vidx_clustered", DbType.Boolean)
        _FieldDbTypes.Add("vidx_unique", DbType.Boolean)
        _FieldDbTypes.Add("vidx_indextype", DbType.Int32)
        _FieldDbTypes.Add("vidx_fillfactor", DbType.Int32)
        _FieldDbTypes.Add("vidx_padindex", DbType.Boolean)
        _FieldDbTypes.Add("vidx_timestamp", DbType.DateTime)

		' The capacity is 11 because CUSTOM_FIELD is added alongside the ten columns.
		_FieldEnums = New BusinessLayerFieldEnumDictionary(11)
        _FieldEnums.Add("vidx_pk", DBEViewIndexesBOFieldNames.vidx_pk)
		_FieldEnums.Add("vidx_vw_pk", DBEViewIndexesBOFieldNames.vidx_vw_pk)
		_FieldEnums.Add("vidx_name", DBEViewIndexesBOFieldNames.vidx_name)
		_FieldEnums.Add("vidx_desc", DBEViewIndexesBOFieldNames.vidx_desc)
		_FieldEnums.Add("vidx_clustered", DBEViewIndexesBOFieldNames.vidx_clustered)
		_FieldEnums.Add("vidx_unique", DBEViewIndexesBOFieldNames.vidx_unique)
		_FieldEnums.Add("vidx_indextype", DBEViewIndexesBOFieldNames.vidx_indextype)
		_FieldEnums.Add("vidx_fillfactor", DBEViewIndexesBOFieldNames.vidx_fillfactor)
		_FieldEnums.Add("vidx_padindex", DBEViewIndexesBOFieldNames.vidx_padindex)
		_FieldEnums.Add("vidx_timestamp", DBEViewIndexesBOFieldNames.vidx_timestamp)
        _FieldEnums.Add("CUSTOM_FIELD", DBEViewIndexesBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Dictionary(Of String, Integer)(10)
        _FieldLengths.Add("vidx_pk", 4)
        _FieldLengths.Add("vidx_vw_pk", 4)
        _FieldLengths.Add("vidx_name", 255)
        _FieldLengths.Add("vidx_desc", -1)
        _FieldLengths.Add("vidx_clustered", 1)
        _FieldLengths.Add("vidx_unique", 1)
        _FieldLengths.Add("vidx_indextype", 4)
        _FieldLengths.Add("vidx_fillfactor", 4)
        _FieldLengths.Add("vidx_padindex", 1)
        _FieldLengths.Add("vidx_timestamp", 8)

        ' Provider-specific type codes per field; the keys must stay in step with the other
        ' dictionaries.
        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(10)
        _FieldNativeDbTypes.Add("vidx_pk", 8)
        _FieldNativeDbTypes.Add("vidx_vw_pk", 8)
        _FieldNativeDbTypes.Add("vidx_name", 22)
        _FieldNativeDbTypes.Add("vidx_desc", 22)
        _FieldNativeDbTypes.Add("vidx_clustered", 2)
        _FieldNativeDbTypes.Add("vidx_unique", 2)
        _FieldNativeDbTypes.Add("vidx_indextype", 8)
        _FieldNativeDbTypes.Add("vidx_fillfactor", 8)
        _FieldNativeDbTypes.Add("vidx_padindex", 2)
        _FieldNativeDbTypes.Add("vidx_timestamp", 4)

        _FieldPermissionKeys = New Dictionary(Of String, String)(10)
    End Sub

#End Region

    ''' <summary>
    ''' Loads every index of one view; ViewPK is an Integer, so the concatenated text holds only its
    ''' digits and an optional sign.
    ''' </summary>
    Public Sub GetAll(ByVal ViewPK As Integer)
        Dim SQL As String = "SELECT * FROM DBEViewIndexes WHERE vidx_vw_pk=" & ViewPK.ToString
        FillDataTable(SQL)
    End Sub

    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        ' Joins index to view to database to profile and keeps rows whose database's db_dbe_pk
        ' equals ProfilePK, so all indexes of every view under that profile are loaded.
        Dim SQL As String = "SELECT dbeviewindexes.* FROM dbeviewindexes,dbeviews,dbedatabases, dbeprofile WHERE vidx_vw_pk = dbeviews.vw_pk AND vw_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = " & ProfilePK.ToString
        FillDataTable(SQL)
    End Sub

    ''' <summary>
    ''' Removes every index of the view in one statement and returns the affected row count reported
    ''' by ExecuteNonQuery.
    ''' </summary>
    Public Function DeleteByViewPrimaryKey(ByVal ViewPK As Integer) As Integer
        Dim SQL As String = "DELETE FROM DBEViewIndexes WHERE vidx_vw_pk=" & ViewPK.ToString
        Return ExecuteNonQuery(SQL)
    End Function

    ''' <summary>
    ''' Counts other indexes with the given name on any view in the same database as ViewPK, leaving
    ''' out the current row so it does not match itself.
    ''' </summary>
    Public Function GetIndexNameCount(ByVal IndexName As String, ByVal ViewPK As Integer) As Integer
        Dim cmd As New SqlCommand()

        Dim CurrentIndexPK As Integer
        ' With no rows loaded there is no current key, so -1 is used and no row is left out of the
        ' count.
        If MyBase.Count = 0 Then
            CurrentIndexPK = -1
        Else
            CurrentIndexPK = vidx_pk
        End If

        ' The subquery resolves ViewPK to its database, so names are checked across the whole
        ' database, not just the one view.
        cmd.CommandText = "SELECT Count(*) FROM dbeviewindexes, dbeviews, dbedatabases WHERE vidx_vw_pk = vw_pk AND vw_db_pk = db_pk AND db_pk IN (SELECT vw_db_pk FROM dbeviews WHERE vw_pk = @vw_pk) AND vidx_pk != @vidx_pk AND vidx_name = @vidx_name"
        cmd.Parameters.Add(New SqlParameter("@vw_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@vidx_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlParameter("@vidx_name", SqlDbType.VarChar))

        cmd.Parameters("@vw_pk").Value = ViewPK
        cmd.Parameters("@vidx_pk").Value = CurrentIndexPK
        cmd.Parameters("@vidx_name").Value = IndexName
        ' A result above 0 means the name is taken; for example, another view in the same database
        ' with an index of that name gives 1.
        Return CInt(ExecuteScalar(cmd))
    End Function

    ''' <summary>
    ''' Counts clustered indexes on the view other than IndexPrimaryKey; pass the current row's key
    ''' so an existing clustered row does not count itself.
    ''' </summary>
    Public Function GetClusteredCount(ByVal IndexPrimaryKey As Integer, ByVal ViewPK As Integer) As Integer
        Dim SQL As String
        SQL = "Select Count(*) From DBEViewIndexes WHERE (vidx_clustered=1) AND (vidx_pk != @vidx_pk) AND (vidx_vw_pk=@vidx_vw_pk)"
        Dim Cmd As New SqlCommand
        Cmd.CommandText = SQL
        Cmd.Parameters.Add(New SqlParameter("@vidx_pk", SqlDbType.Int))
        Cmd.Parameters.Add(New SqlParameter("@vidx_vw_pk", SqlDbType.Int))
        Cmd.Parameters("@vidx_pk").Value = IndexPrimaryKey
        Cmd.Parameters("@vidx_vw_pk").Value = ViewPK
        Return CInt(ExecuteScalar(Cmd))
    End Function

    ''' <summary>
    ''' True when at least one saved index of the view is both unique and clustered.
    ''' </summary>
    Public Function HasUniqueClustered(ByVal ViewPK As Integer) As Boolean
        Dim SQL As String
        SQL = "SELECT Count(*) FROM DBEViewIndexes WHERE vidx_vw_pk=@vidx_vw_pk AND vidx_unique=1 AND vidx_clustered=1"
        Dim Cmd As New SqlCommand
        Cmd.CommandText = SQL
        Cmd.Parameters.Add("@vidx_vw_pk", SqlDbType.Int)
        Cmd.Parameters("@vidx_vw_pk").Value = ViewPK
        ' ExecuteScalar returns an Object, so the comparison with 0 is resolved at run time
        ' against the Count(*) result.
        Return ExecuteScalar(Cmd) > 0
    End Function

    ''' <summary>
    ''' Runs when the framework checks rules on the current row; each failed check adds a broken
    ''' rule on the field concerned.
    ''' </summary>
    Private Sub DBEViewIndexesBO_CheckRulesOnCurrentRow(ByVal e As VelmeNex.StrataFrame.Business.CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow

        ' Uses the loaded current row, so its own key is excluded by GetIndexNameCount.
        If GetIndexNameCount(vidx_name, vidx_vw_pk) > 0 Then Me.AddBrokenRule(DBEViewIndexesBOFieldNames.vidx_name, "An index with this name already exists.")

        ' Only a row marked clustered can clash; a view may have at most one clustered index.
        If vidx_clustered Then
            If GetClusteredCount(vidx_pk, vidx_vw_pk) > 0 Then Me.AddBrokenRule(DBEViewIndexesBOFieldNames.vidx_clustered, "A clustered index already exists for the current view.")
        End If

        ' Until the view has a saved unique clustered index, an index that is neither unique nor
        ' clustered is rejected on both fields; for example, unique=False and clustered=False
        ' gives two broken rules, while unique=True and clustered=False gives none.
        If Not HasUniqueClustered(vidx_vw_pk) Then
            If Not vidx_unique AndAlso Not vidx_clustered Then
                If Not vidx_unique Then Me.AddBrokenRule(DBEViewIndexesBOFieldNames.vidx_unique, "A unique clustered index does not yet exist for the current view.")
                If Not vidx_clustered Then Me.AddBrokenRule(DBEViewIndexesBOFieldNames.vidx_clustered, "A unique clustered index does not yet exist for the current view.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs for new rows; it gives the flags real values so the rule checks above, which read
    ''' vidx_clustered and vidx_unique through CBool, do not hit DBNull.
    ''' </summary>
    Private Sub DBEViewIndexesBO_SetDefaultValues() Handles Me.SetDefaultValues
        'Make sure these don't show up as broken rules.
        vidx_unique = False
        vidx_clustered = False
        vidx_fillfactor = Nothing
        vidx_padindex = False

        ' Stamps the new row with the local time at creation.
        vidx_timestamp = Date.Now()
    End Sub

End Class
