' Maps a table of index definitions onto a business object, where each row describes one index and
' points to its parent table row through idx_tbl_pk. The shared constructor builds the per-field
' metadata once for the type: descriptors, names, DbTypes, enum lookups, lengths and native type
' codes. The overridden properties hand these to the base class, while the instance field
' properties read and write the current row by column name. Rows are loaded with GetAll or
' GetAllByProfilePK. Rule checks query the database for duplicate names and a second clustered
' index, unless SkipRulesCheck is set, in which case BusinessRulesChecked also forces the save.
Imports System.Data.SqlClient

Public Class DBEIndexesBO
    Inherits BusinessLayer
    Implements VelmeNex.StrataFrame.Business.IProfile

#Region " Constructors "
    ''' <summary>
    ''' Parameterless constructor; InitializeComponent attaches the parent relationship and the
    ''' required idx_name field, so every instance built this way carries both.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Designer constructor: adds the object to the container before InitializeComponent, so the
    ''' container disposes it along with its other components.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Runs once for the type before first use, and every instance shares the collections it fills.
    ''' A new column must be added to each block here and also to AllFieldNames, CreateTableSchema,
    ''' the enum, a property and both Select Case blocks of FieldDescriptor.
    ''' </summary>
    Shared Sub New()
        ' _PropertyDescriptors is created by its own shared initializer, which runs ahead of this
        ' body, so these Add calls have a dictionary to fill; each descriptor pairs an enum member
        ' with the type its property returns.
        _PropertyDescriptors.Add("idx_pk", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_pk, GetType(Integer)))
        _PropertyDescriptors.Add("idx_tbl_pk", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_tbl_pk, GetType(Integer)))
        _PropertyDescriptors.Add("idx_name", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_name, GetType(String)))
        _PropertyDescriptors.Add("idx_desc", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_desc, GetType(String)))
        _PropertyDescriptors.Add("idx_type", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_type, GetType(Integer)))
        _PropertyDescriptors.Add("idx_unique", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_unique, GetType(Boolean)))
        _PropertyDescriptors.Add("idx_uniquetype", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_uniquetype, GetType(Integer)))
        _PropertyDescriptors.Add("idx_clustered", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_clustered, GetType(Boolean)))
        _PropertyDescriptors.Add("idx_ignoreduplicatekey", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_ignoreduplicatekey, GetType(Boolean)))
        _PropertyDescriptors.Add("idx_fillfactor", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_fillfactor, GetType(Integer)))
        _PropertyDescriptors.Add("idx_padindex", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_padindex, GetType(Boolean)))
        _PropertyDescriptors.Add("idx_timestamp", New DBEIndexesBO.FieldDescriptor(DBEIndexesBO.DBEIndexesBOFieldNames.idx_timestamp, GetType(Date)))

        ' Same twelve names in the same order as AllFieldNames and CreateTableSchema; the capacity
        ' equals that column count.
        _AllFieldsList = New List(Of String)(12)
        _AllFieldsList.Add("idx_pk")
        _AllFieldsList.Add("idx_tbl_pk")
        _AllFieldsList.Add("idx_name")
        _AllFieldsList.Add("idx_desc")
        _AllFieldsList.Add("idx_type")
        _AllFieldsList.Add("idx_unique")
        _AllFieldsList.Add("idx_uniquetype")
        _AllFieldsList.Add("idx_clustered")
        _AllFieldsList.Add("idx_ignoreduplicatekey")
        _AllFieldsList.Add("idx_fillfactor")
        _AllFieldsList.Add("idx_padindex")
        _AllFieldsList.Add("idx_timestamp")

        ' Both text columns are AnsiString, that is non-Unicode, which agrees with the VarChar
        ' parameter GetIndexNameCount uses for idx_name.
        _FieldDbTypes = New Dictionary(Of String, DbType)(12)
        _FieldDbTypes.Add("idx_pk", DbType.Int32)
        _FieldDbTypes.Add("idx_tbl_pk", DbType.Int32)
        _FieldDbTypes.Add("idx_name", DbType.AnsiString)
        _FieldDbTypes.Add("idx_desc", DbType.AnsiString)
        _FieldDbTypes.Add("idx_type", DbType.Int32)
        _FieldDbTypes.Add("idx_unique", DbType.Boolean)
        _FieldDbTypes.Add("idx_uniquetype", DbType.Int32)
        _FieldDbTypes.Add("idx_clustered", DbType.Boolean)
        _FieldDbTypes.Add("idx_ignoreduplicatekey", DbType.Boolean)
        _FieldDbTypes.Add("idx_fillfactor", DbType.Int32)
        _FieldDbTypes.Add("idx_padindex", DbType.Boolean)
        _FieldDbTypes.Add("idx_timestamp", DbType.DateTime)

        ' One entry more than the other collections: CUSTOM_FIELD has no column, but it is still
        ' included so that the lookup covers every enum member, hence the capacity of 13.
        _FieldEnums = New BusinessLayerFieldEnumDictionary(13)
        _FieldEnums.Add("idx_pk", DBEIndexesBO.DBEIndexesBOFieldNames.idx_pk)
        _FieldEnums.Add("idx_tbl_pk", DBEIndexesBO.DBEIndexesBOFieldNames.idx_tbl_pk)
        _FieldEnums.Add("idx_name", DBEIndexesBO.DBEIndexesBOFieldNames.idx_name)
        _FieldEnums.Add("idx_desc", DBEIndexesBO.DBEIndexesBOFieldNames.idx_desc)
        _FieldEnums.Add("idx_type", DBEIndexesBO.DBEIndexesBOFieldNames.idx_type)
        _FieldEnums.Add("idx_unique", DBEIndexesBO.DBEIndexesBOFieldNames.idx_unique)
        _FieldEnums.Add("idx_uniquetype", DBEIndexesBO.DBEIndexesBOFieldNames.idx_uniquetype)
        _FieldEnums.Add("idx_clustered", DBEIndexesBO.DBEIndexesBOFieldNames.idx_clustered)
        _FieldEnums.Add("idx_ignoreduplicatekey", DBEIndexesBO.DBEIndexesBOFieldNames.idx_ignoreduplicatekey)
        _FieldEnums.Add("idx_fillfactor", DBEIndexesBO.DBEIndexesBOFieldNames.idx_fillfactor)
        _FieldEnums.Add("idx_padindex", DBEIndexesBO.DBEIndexesBOFieldNames.idx_padindex)
        _FieldEnums.Add("idx_timestamp", DBEIndexesBO.DBEIndexesBOFieldNames.idx_timestamp)
        _FieldEnums.Add("CUSTOM_FIELD", DBEIndexesBO.DBEIndexesBOFieldNames.CUSTOM_FIELD)

        ' Fixed-size columns carry their byte size (4 for Integer, 1 for Boolean, 8 for the date);
        ' idx_name has 100 and idx_desc carries -1.
        _FieldLengths = New Dictionary(Of String, Integer)(12)
        _FieldLengths.Add("idx_pk", 4)
        _FieldLengths.Add("idx_tbl_pk", 4)
        _FieldLengths.Add("idx_name", 100)
        _FieldLengths.Add("idx_desc", -1)
        _FieldLengths.Add("idx_type", 4)
        _FieldLengths.Add("idx_unique", 1)
        _FieldLengths.Add("idx_uniquetype", 4)
        _FieldLengths.Add("idx_clustered", 1)
        _FieldLengths.Add("idx_ignoreduplicatekey", 1)
        _FieldLengths.Add("idx_fillfactor", 4)
        _FieldLengths.Add("idx_padindex", 1)
        _FieldLengths.Add("idx_timestamp", 8)

        ' Codes in the base class's own numbering; columns of the same DbType share a code here
        ' (Int32 columns 8, strings 22, Booleans 2).
        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(12)
        _FieldNativeDbTypes.Add("idx_pk", 8)
        _FieldNativeDbTypes.Add("idx_tbl_pk", 8)
        _FieldNativeDbTypes.Add("idx_name", 22)
        _FieldNativeDbTypes.Add("idx_desc", 22)
        _FieldNativeDbTypes.Add("idx_type", 8)
        _FieldNativeDbTypes.Add("idx_unique", 2)
        _FieldNativeDbTypes.Add("idx_uniquetype", 8)
        _FieldNativeDbTypes.Add("idx_clustered", 2)
        _FieldNativeDbTypes.Add("idx_ignoreduplicatekey", 2)
        _FieldNativeDbTypes.Add("idx_fillfactor", 8)
        _FieldNativeDbTypes.Add("idx_padindex", 2)
        _FieldNativeDbTypes.Add("idx_timestamp", 4)

        ' Left empty and never filled elsewhere in this class, so FieldPermissionKeys returns an
        ' empty dictionary.
        _FieldPermissionKeys = New Dictionary(Of String, String)(12)
    End Sub
#End Region

#Region " Component Designer generated code "

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit Dispose (disposing True); the
        ' finalizer path goes straight to the base.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    Private Sub InitializeComponent()
        Dim bpr As New BusinessParentRelationship
        Dim rf As New RequiredField()

        bpr.ForeignKeyField = New String() {"idx_tbl_pk"}
        bpr.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBETablesBO"
        bpr.ParentPrimaryKeyField = New String() {"tbl_pk"}
        Me.ParentRelationship = bpr

        rf.FieldName = "idx_name"
        rf.FieldType = SqlDbType.Text
        Me.RequiredFields.AddRange(New RequiredField() {rf})

        MyBase.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None
    End Sub

    ''' <summary>
    ''' The attributes keep this property out of the property grid and out of designer-generated
    ''' code, so the entries set in InitializeComponent are the only ones; get and set pass straight
    ''' to the base.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden in the same way as RequiredFields; holds the relationship built in
    ''' InitializeComponent that ties idx_tbl_pk to the parent's tbl_pk.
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
    ''' The same twelve columns, in the same order as _AllFieldsList, each in square brackets so the
    ''' names are quoted in SQL Server syntax.
    ''' </summary>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[idx_pk],[idx_tbl_pk],[idx_name],[idx_desc],[idx_type],[idx_unique],[idx_uniquetype],[idx_clustered],[idx_ignoreduplicatekey],[idx_fillfactor],[idx_padindex],[idx_timestamp]"
        End Get
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    ''' <summary>
    ''' The shared array itself is returned, not a copy, so changing its contents through
    ''' PrimaryKeyFields changes it for every instance.
    ''' </summary>
    Private Shared _PrimaryKeyFields() As String = {"idx_pk"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

    ''' <summary>
    ''' Together with TableSchema this names dbo.DBEIndexes, the table the hand-written queries
    ''' further down also address.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBEIndexes"
        End Get
    End Property

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property


    ''' <summary>
    ''' The column types here must agree with the FieldDescriptor types in the shared constructor
    ''' and with the property types, because each property converts the stored value to its declared
    ''' type.
    ''' </summary>
    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        Return New DataColumn() {New DataColumn("idx_pk", GetType(Integer)), _
            New DataColumn("idx_tbl_pk", GetType(Integer)), _
            New DataColumn("idx_name", GetType(String)), _
            New DataColumn("idx_desc", GetType(String)), _
            New DataColumn("idx_type", GetType(Integer)), _
            New DataColumn("idx_unique", GetType(Boolean)), _
            New DataColumn("idx_uniquetype", GetType(Integer)), _
            New DataColumn("idx_clustered", GetType(Boolean)), _
            New DataColumn("idx_ignoreduplicatekey", GetType(Boolean)), _
            New DataColumn("idx_fillfactor", GetType(Integer)), _
            New DataColumn("idx_padindex", GetType(Boolean)), _
            New DataColumn("idx_timestamp", GetType(Date))}
    End Function

    ''' <summary>
    ''' These four overloads only forward to the base: the enum forms let callers name a field by
    ''' DBEIndexesBOFieldNames instead of a string, and the ByKey pair passes a message key instead
    ''' of message text.
    ''' </summary>
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEIndexesBO.DBEIndexesBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEIndexesBO.DBEIndexesBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Each shared field in this block is filled once by the shared constructor and returned as-is
    ''' by its override, so all instances read the same object.
    ''' </summary>
    Private Shared _AllFieldsList As List(Of String)
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
    Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property

    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property

    Private Shared _FieldLengths As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property

    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
    Public Overrides ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property
#End Region

#Region " Business Properties and Methods "
    ''' <summary>
    ''' Each field property reads and writes the column of the same name on CurrentRow, so its value
    ''' follows whichever row is current rather than being held on the object.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Primary Key")> _
    Public Property idx_pk() As Integer
        Get
            Return CurrentRow("idx_pk")
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("idx_pk") = Value
        End Set
    End Property

    ''' <summary>
    ''' The foreign key declared in InitializeComponent; GetAll, GetIndexNameCount and
    ''' GetClusteredCount all filter on it to stay within one table.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Foreign Key")> _
    Public Property idx_tbl_pk() As Integer
        Get
            Return CurrentRow("idx_tbl_pk")
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("idx_tbl_pk") = Value
        End Set
    End Property

    ''' <summary>
    ''' Required by InitializeComponent and checked in CheckRulesOnCurrentRow, both for uniqueness
    ''' within the parent table and against the name pattern.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Index Name")> _
    Public Property idx_name() As String
        Get
            Return CurrentRow("idx_name")
        End Get
        Set(ByVal Value As String)
            CurrentRow("idx_name") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Index Description")> _
    Public Property idx_desc() As String
        Get
            Return CurrentRow("idx_desc")
        End Get
        Set(ByVal Value As String)
            CurrentRow("idx_desc") = Value
        End Set
    End Property

    ''' <summary>
    ''' New rows start at 2; DeletePrimaryKeyIndex removes only rows whose value is 0, and GetAll
    ''' sorts on this column before the name.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Index Type")> _
    Public Property idx_type() As Integer
        Get
            Return CurrentRow("idx_type")
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("idx_type") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Unique")> _
    Public Property idx_unique() As Boolean
        Get
            Return CurrentRow("idx_unique")
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("idx_unique") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Unique Type")> _
    Public Property idx_uniquetype() As Integer
        Get
            Return CurrentRow("idx_uniquetype")
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("idx_uniquetype") = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, VerifyCluster rejects the row if any other row of the same table in the database
    ''' is also marked clustered.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Clustered")> _
    Public Property idx_clustered() As Boolean
        Get
            Return CurrentRow("idx_clustered")
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("idx_clustered") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Ignore Duplicate Key")> _
    Public Property idx_ignoreduplicatekey() As Boolean
        Get
            Return CurrentRow("idx_ignoreduplicatekey")
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("idx_ignoreduplicatekey") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Fill Factor")> _
    Public Property idx_fillfactor() As Integer
        Get
            Return CurrentRow("idx_fillfactor")
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("idx_fillfactor") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Pad Index Percentage")> _
    Public Property idx_padindex() As Boolean
        Get
            Return CurrentRow("idx_padindex")
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("idx_padindex") = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to the local time when a new row gets its defaults; nothing in this class changes it
    ''' afterwards.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
           System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
           VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
            System.ComponentModel.Description("Time Stamp")> _
    Public Property idx_timestamp() As Date
        Get
            Return CurrentRow("idx_timestamp")
        End Get
        Set(ByVal Value As Date)
            CurrentRow("idx_timestamp") = Value
        End Set
    End Property

    ''' <summary>
    ''' Tells the base class which enum names this object's fields, the same enum used as values in
    ''' _FieldEnums.
    ''' </summary>
    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DBEIndexesBO.DBEIndexesBOFieldNames)
    End Function

    ''' <summary>
    ''' Builds event args typed to this object's enum, so handlers of CheckFieldSecurity receive the
    ''' field as a DBEIndexesBOFieldNames value.
    ''' </summary>
    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DBEIndexesBO.DBEIndexesBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    Public Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEIndexesBO.DBEIndexesBOFieldNames))

    ''' <summary>
    ''' Base-class hook that surfaces field-security checks through the typed event above; with no
    ''' handler attached, RaiseEvent does nothing.
    ''' </summary>
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        RaiseEvent CheckFieldSecurity(Me, e)
    End Sub

    ''' <summary>
    ''' Member names must match the column names, since the dictionaries and FieldDescriptor pair
    ''' them by name; CUSTOM_FIELD has no column and reaches the Case Else branches.
    ''' </summary>
    Public Enum DBEIndexesBOFieldNames
        idx_pk
        idx_tbl_pk
        idx_name
        idx_desc
        idx_type
        idx_unique
        idx_uniquetype
        idx_clustered
        idx_ignoreduplicatekey
        idx_fillfactor
        idx_padindex
        idx_timestamp
        CUSTOM_FIELD
    End Enum

    ''' <summary>
    ''' Descriptor for one field: GetValue and SetValue switch on the stored enum member and go
    ''' through the typed properties, so they act on the current row. CUSTOM_FIELD throws
    ''' BusinessLayerException.
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEIndexesBO.DBEIndexesBOFieldNames)

        Private Shared _ComponentType As System.Type = GetType(DBEIndexesBO)

        Public Sub New(ByVal field As DBEIndexesBO.DBEIndexesBOFieldNames, ByVal fieldType As System.Type)
            MyBase.New(field, fieldType)
        End Sub

        ''' <summary>
        ''' component must be a DBEIndexesBO or CType throws InvalidCastException; Integer, Boolean
        ''' and Date values are returned boxed.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Select Case Field
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_pk
                    Return CType(component, DBEIndexesBO).idx_pk
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_tbl_pk
                    Return CType(component, DBEIndexesBO).idx_tbl_pk
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_name
                    Return CType(component, DBEIndexesBO).idx_name
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_desc
                    Return CType(component, DBEIndexesBO).idx_desc
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_type
                    Return CType(component, DBEIndexesBO).idx_type
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_unique
                    Return CType(component, DBEIndexesBO).idx_unique
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_uniquetype
                    Return CType(component, DBEIndexesBO).idx_uniquetype
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_clustered
                    Return CType(component, DBEIndexesBO).idx_clustered
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_ignoreduplicatekey
                    Return CType(component, DBEIndexesBO).idx_ignoreduplicatekey
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_fillfactor
                    Return CType(component, DBEIndexesBO).idx_fillfactor
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_padindex
                    Return CType(component, DBEIndexesBO).idx_padindex
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_timestamp
                    Return CType(component, DBEIndexesBO).idx_timestamp
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        ''' <summary>
        ''' CType converts the incoming object to the field's type: for an Integer field, the string
        ''' "12" becomes 12 and Nothing becomes 0, while non-numeric text raises
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case Field
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_pk
                    CType(component, DBEIndexesBO).idx_pk = CType(value, Integer)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_tbl_pk
                    CType(component, DBEIndexesBO).idx_tbl_pk = CType(value, Integer)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_name
                    CType(component, DBEIndexesBO).idx_name = CType(value, String)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_desc
                    CType(component, DBEIndexesBO).idx_desc = CType(value, String)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_type
                    CType(component, DBEIndexesBO).idx_type = CType(value, Integer)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_unique
                    CType(component, DBEIndexesBO).idx_unique = CType(value, Boolean)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_uniquetype
                    CType(component, DBEIndexesBO).idx_uniquetype = CType(value, Integer)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_clustered
                    CType(component, DBEIndexesBO).idx_clustered = CType(value, Boolean)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_ignoreduplicatekey
                    CType(component, DBEIndexesBO).idx_ignoreduplicatekey = CType(value, Boolean)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_fillfactor
                    CType(component, DBEIndexesBO).idx_fillfactor = CType(value, Integer)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_padindex
                    CType(component, DBEIndexesBO).idx_padindex = CType(value, Boolean)
                Case DBEIndexesBO.DBEIndexesBOFieldNames.idx_timestamp
                    CType(component, DBEIndexesBO).idx_timestamp = CType(value, Date)
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Sub

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return _ComponentType
            End Get
        End Property
    End Class

#End Region

#Region " InstanceProviderBase Overrides "
    ''' <summary>
    ''' The getter returns the previous value and then sets the shared flag, so across all instances
    ''' only the first read returns False and every later read returns True.
    ''' </summary>
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim RetVal As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return RetVal
        End Get
    End Property

    ''' <summary>
    ''' 17 is only the starting capacity; the shared constructor adds twelve entries.
    ''' </summary>
    Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(17)
    Protected Overrides ReadOnly Property PropertyDescriptors() As VelmeNex.StrataFrame.Business.PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property
#End Region

#Region " Private/Protected Classes and Methods "
    ''' <summary>
    ''' Per instance, unlike the field metadata: when True, CheckRulesOnCurrentRow adds no broken
    ''' rules and BusinessRulesChecked forces the save even if rules were broken elsewhere.
    ''' </summary>
    Private _SkipRulesCheck As Boolean = False
    <System.ComponentModel.Category("StrataFrame: Framework"), _
     System.ComponentModel.[DefaultValue](False), _
     System.ComponentModel.Description("When True, all of the rules checking is ignored.  This is used when importing a database to prevent errors that may have been established outside of the meta-data engine.")> _
    Public Property SkipRulesCheck() As Boolean
        Get
            Return _SkipRulesCheck
        End Get
        Set(ByVal Value As Boolean)
            _SkipRulesCheck = Value
        End Set
    End Property
#End Region


#Region " IProfile Implementation "

    ''' <summary>
    ''' Loads every index row of one table, sorted by idx_type and then idx_name; TablePK is an
    ''' Integer, so the text joined into the SQL is only a number.
    ''' </summary>
    Public Sub GetAll(ByVal TablePK As Integer)
        FillDataTable("Select * FROM DBEIndexes WHERE idx_tbl_pk=" & TablePK.ToString & " ORDER BY idx_type,idx_name")
    End Sub

    ''' <summary>
    ''' Joins each index to its table, the table to its database and the database to a profile, then
    ''' keeps databases whose db_dbe_pk equals ProfilePK. For example, 5 yields every index of every
    ''' table in every database with db_dbe_pk 5.
    ''' </summary>
    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        FillDataTable("SELECT dbeindexes.* FROM dbeindexes,dbetables,dbedatabases, dbeprofile WHERE idx_tbl_pk = dbetables.tbl_pk AND " & _
            "tbl_db_pk = DBEDatabases.db_pk AND " & _
            "dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND " & _
            "DBEDatabases.db_dbe_pk = " & ProfilePK.ToString)
    End Sub

#End Region

#Region " Business Methods "

    ''' <summary>
    ''' Returns True only if at least one row of that table with idx_type 0 was deleted, and False
    ''' when there was none to remove.
    ''' </summary>
    Public Function DeletePrimaryKeyIndex(ByVal TablePK As Integer) As Boolean
        'Just in case they already have a primary index out there, let's delete it so we can
        'save a new one.
        Return ExecuteNonQuery("DELETE FROM DBEIndexes WHERE idx_tbl_pk=" & TablePK.ToString & " AND idx_type=0") > 0

    End Function

    ''' <summary>
    ''' Counts other saved rows of the same table that have this name, leaving out the current row
    ''' by its key. For example, with names A (pk 10) and B on table 3 and A current, asking for A
    ''' gives 0 and asking for B gives 1.
    ''' </summary>
    Public Function GetIndexNameCount(ByVal IndexName As String, ByVal TablePK As Integer) As Integer
        Dim Cmd As New SqlCommand()
        Dim IndexPK As Integer

        ' With no rows loaded there is no current idx_pk to read, so -1 is used instead and every
        ' row whose key is not -1 is counted.
        If Me.Count = 0 Then
            IndexPK = -1
        Else
            IndexPK = Me.idx_pk
        End If

        ' The name goes in as a parameter, so its text is never part of the SQL; VarChar matches
        ' the AnsiString type declared for the column.
        Cmd.CommandText = "SELECT COUNT(*) FROM dbeindexes WHERE idx_pk != @idx_pk AND idx_tbl_pk=@idx_tbl_pk AND idx_name = @idx_name"
        Cmd.Parameters.Add(New SqlParameter("@idx_pk", SqlDbType.Int))
        Cmd.Parameters.Add(New SqlParameter("@idx_tbl_pk", SqlDbType.Int))
        Cmd.Parameters.Add(New SqlParameter("@idx_name", SqlDbType.VarChar))
        Cmd.Parameters("@idx_pk").Value = IndexPK
        Cmd.Parameters("@idx_tbl_pk").Value = TablePK
        Cmd.Parameters("@idx_name").Value = IndexName

        ' The scalar result is converted to Integer on return.
        Return ExecuteScalar(Cmd)
    End Function

    ''' <summary>
    ''' Counts clustered rows of the table other than IndexPrimaryKey; VerifyCluster passes the
    ''' current row's key, so a row already saved as clustered does not count against itself.
    ''' </summary>
    Public Function GetClusteredCount(ByVal IndexPrimaryKey As Integer, ByVal TablePK As Integer) As Integer
        Dim Cmd As New SqlCommand()

        Cmd.CommandText = "Select Count(*) From DBEIndexes WHERE (idx_clustered=1) AND (idx_pk != @idx_pk) AND (idx_tbl_pk=@idx_tbl_pk)"
        Cmd.Parameters.Add(New SqlParameter("@idx_pk", SqlDbType.Int))
        Cmd.Parameters.Add(New SqlParameter("@idx_tbl_pk", SqlDbType.Int))
        Cmd.Parameters("@idx_pk").Value = IndexPrimaryKey
        Cmd.Parameters("@idx_tbl_pk").Value = TablePK
        Return ExecuteScalar(Cmd)

    End Function

#End Region

#Region " BusinessLayer Events "
    ''' <summary>
    ''' Copying the flag here makes a skipped check also override any broken rules, so the save goes
    ''' ahead.
    ''' </summary>
    Private Sub DBEIndexesBO_BusinessRulesChecked(ByVal e As BusinessRulesCheckedEventArgs) Handles Me.BusinessRulesChecked
        e.IgnoreRulesAndForceSave = _SkipRulesCheck
    End Sub

    '**********************************************************************
    ' Purpose:	Once a column has been modified, let's do some validations
    '           on the data values.
    '**********************************************************************
    Private Sub DBEIndexesBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow
        ' Each failed check adds its own broken rule, so one name can yield two idx_name messages,
        ' for example when it is both a duplicate and fails the pattern.
        If _SkipRulesCheck = False Then
            ' Each check queries the database, and only rows already saved there are counted.
            If GetIndexNameCount(Me.idx_name, Me.idx_tbl_pk) > 0 Then
                AddBrokenRule("idx_name", "An index with this name already exists.")
            End If

            VerifyCluster()

            ' With IgnoreCase, the first character must be a letter or underscore and the rest
            ' letters, digits or underscores: "IX_Name1" passes, while "1IX" and "IX Name" fail.
            If Text.RegularExpressions.Regex.IsMatch(Me.idx_name, "^[A-Z_][A-Z0-9_]*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) = False Then
                AddBrokenRule("idx_name", "The index name cannot contain spaces or begin with a numeric value.")
            End If
        End If
    End Sub

    '************************************************************************
    ' Purpose:	Used to set the default values within the business objects
    '           when a row gets added to the collection.
    '************************************************************************
    Private Sub DBEIndexesBO_SetDefaultValues() Handles Me.SetDefaultValues
        ' Applied to each new row. idx_type starts at 2 rather than 0, so DeletePrimaryKeyIndex
        ' does not touch a new row until its type is changed to 0.
        idx_unique = False
        idx_clustered = False
        idx_uniquetype = 0
        idx_type = 2
        idx_ignoreduplicatekey = False
        idx_fillfactor = 0
        idx_padindex = False
        idx_timestamp = DateTime.Now
    End Sub
#End Region

#Region " Private Methods "
    '**********************************************************************
    ' Purpose:	Verifies that if the user has specified a cluster, that it
    '           is the only one of the table.
    '**********************************************************************
    Private Sub VerifyCluster()
        ' AndAlso skips the query when the row is not clustered. Example: if saved pk 7 on table 3
        ' is clustered, marking pk 9 clustered counts 1 and breaks the rule, while rechecking pk 7
        ' counts 0.
        If Me.idx_clustered AndAlso GetClusteredCount(Me.idx_pk, Me.idx_tbl_pk) > 0 Then
            AddBrokenRule("idx_clustered", "There can only be one clustered index per table.")
        End If
    End Sub
#End Region

End Class
