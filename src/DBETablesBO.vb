' Maps rows of dbo.DBETables, each describing one table held under a database record: its schema,
' name, description, stored-procedure options, concurrency choices, file group, default prefix and
' timestamp. Shared lists and dictionaries describe every column to the BusinessLayer base class.
' Typed properties read and write the current row and raise a per-field change event only when the
' stored value really changes, and the private FieldDescriptor lets data binding reach those same
' properties by enum value. Query helpers fill or probe the table by profile, parent database, key
' or name. The SetDefaultValues handler seeds new rows and the CheckRulesOnCurrentRow handler
' validates the current row, with SkipRulesCheck able to switch validation off.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports VelmeNex.StrataFrame
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.Security
Imports VelmeNex.StrataFrame.UI.Windows.Forms

''' <summary>
''' Every IProfile member is satisfied by GetAllByProfilePK, the only method carrying an Implements
''' clause; all other behaviour comes from, or overrides, BusinessLayer.
''' </summary>
Public Class DBETablesBO
	Inherits BusinessLayer
	Implements IProfile

	''' <summary>
	''' Lists every column in declared order plus CUSTOM_FIELD, which appears in FieldEnums but in
	''' no column list and makes FieldDescriptor throw. Adding a column means editing this enum
	''' together with AllFieldNames, CreateTableSchema, AllFieldsList, FieldDbTypes, FieldEnums,
	''' FieldLengths, FieldNativeDbTypes, the typed property, its change event, both FieldDescriptor
	''' switches and PropertyDescriptors, because each is a separate hand-kept list.
	''' </summary>
	Public Enum DBETablesBOFieldNames
		tbl_pk
		tbl_db_pk
		tbl_schema
		tbl_name
		tbl_desc
		tbl_insertsproc
		tbl_insertsprocname
		tbl_updatesproc
		tbl_updateconcurrency
		tbl_updatesprocname
		tbl_deletesproc
		tbl_deleteconcurrency
		tbl_deletesprocname
		tbl_versioncolumn
		tbl_filegroup
		tbl_AutoPkIndexGeneration
           tbl_DefaultPrefix
           tbl_timestamp
		CUSTOM_FIELD
	End Enum

	#Region " Component Designer generated code "

	''' <summary>
	''' InitializeComponent runs right after the base constructor, so the parent relationship and
	''' the two required fields are in place before any caller uses the object.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Component Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' Used when the object is hosted in a designer container. Container.Add registers it with that
	''' container, and a Nothing container raises NullReferenceException before InitializeComponent
	''' runs.
	''' </summary>
	Public Sub New(ByVal Container As System.ComponentModel.IContainer)
		MyBase.New()

		'Required for Windows.Forms Class Composition Designer support
		Container.Add(Me)

		InitializeComponent()
	End Sub

	'Component overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' The components container is disposed only on an explicit Dispose call (disposing True);
		' the base Dispose runs on both paths.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Component Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  Do not modify it
	'using the code editor.
	Private Sub InitializeComponent()
		Dim businessParent As VelmeNex.StrataFrame.Business.BusinessParentRelationship
		Dim fieldRequirement2 As VelmeNex.StrataFrame.Business.RequiredField
		Dim fieldRequirement3 As VelmeNex.StrataFrame.Business.RequiredField

		businessParent = New VelmeNex.StrataFrame.Business.BusinessParentRelationship()
		fieldRequirement2 = New VelmeNex.StrataFrame.Business.RequiredField()
		fieldRequirement3 = New VelmeNex.StrataFrame.Business.RequiredField()
		businessParent.ForeignKeyField = New String() {"tbl_db_pk"}
		businessParent.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEDatabasesBO"
		businessParent.ParentPrimaryKeyField = New String() {"db_pk"}
		Me.ParentRelationship = businessParent
		fieldRequirement2.FieldName = "tbl_schema"
		fieldRequirement2.FieldType = System.Data.SqlDbType.Text
		fieldRequirement3.FieldName = "tbl_name"
		fieldRequirement3.FieldType = System.Data.SqlDbType.Text
		Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {fieldRequirement2, fieldRequirement3})
		MyBase.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None

	End Sub

	''' <summary>
	''' Pass-through to the base collection. The attributes hide it from the property grid and keep
	''' the designer from serializing it, so the tbl_schema and tbl_name requirements stay defined
	''' only in InitializeComponent.
	''' </summary>
	<System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Overloads Overrides Property RequiredFields() As VelmeNex.StrataFrame.Business.RequiredFieldsCollection
		Get
			Return MyBase.RequiredFields
		End Get
		Set(ByVal Value As VelmeNex.StrataFrame.Business.RequiredFieldsCollection)
			MyBase.RequiredFields = Value
		End Set
	End Property

	''' <summary>
	''' Pass-through to the base relationship, which InitializeComponent sets to link tbl_db_pk to
	''' db_pk of the DBEDatabasesBO parent type; the attributes keep it out of the property grid and
	''' out of designer serialization.
	''' </summary>
	<System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Overloads Overrides Property ParentRelationship() As VelmeNex.StrataFrame.Business.IBusinessParentRelationship
		Get
			Return MyBase.ParentRelationship
		End Get
		Set(ByVal Value As VelmeNex.StrataFrame.Business.IBusinessParentRelationship)
			MyBase.ParentRelationship = Value
		End Set
	End Property

#End Region


       ''' <summary>
       ''' Holds the same 18 columns, in the same order as the enum and CreateTableSchema, as one
       ''' comma-separated string; the square brackets quote each name as a SQL Server identifier.
       ''' </summary>
       Protected Overrides ReadOnly Property AllFieldNames As String
           Get
               Return "[tbl_pk],[tbl_db_pk],[tbl_schema],[tbl_name],[tbl_desc],[tbl_insertsproc],[tbl_insertsprocname],[tbl_updatesproc],[tbl_updateconcurrency],[tbl_updatesprocname],[tbl_deletesproc],[tbl_deleteconcurrency],[tbl_deletesprocname],[tbl_versioncolumn],[tbl_filegroup],[tbl_AutoPkIndexGeneration],[tbl_DefaultPrefix],[tbl_timestamp]"
           End Get
       End Property

	''' <summary>
	''' Fixed database identifier for this object; together with TableSchema and TableName it places
	''' the object on dbo.DBETables.
	''' </summary>
	Public Overloads Overrides ReadOnly Property Database() As String
		Get
			Return "StrataFrame"
		End Get
	End Property

	''' <summary>
	''' Returns the shared array itself rather than a copy, so every instance and caller sees the
	''' same one-element array; writing into it would change the key for all instances.
	''' </summary>
	Public Overloads Overrides ReadOnly Property PrimaryKeyFields() As String()
		Get
			Return _PrimaryKeyFields
		End Get
	End Property
	Private Shared ReadOnly _PrimaryKeyFields() As String = {"tbl_pk"}


	''' <summary>
	''' Same table that the hand-written SQL in the public methods queries as DBETables.
	''' </summary>
	Public Overrides ReadOnly Property TableName() As String
		Get
			Return "DBETables"
		End Get
	End Property

       Public Overrides ReadOnly Property TableSchema() As String
           Get
               Return "dbo"
           End Get
       End Property

	''' <summary>
	''' Builds the in-memory columns, one DataColumn per field in enum order. The CLR types here
	''' must agree with the casts in the typed properties: tbl_updateconcurrency and
	''' tbl_deleteconcurrency are stored as Int32 and become ConcurrencyTypeOptions only inside
	''' their properties.
	''' </summary>
	Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
           Return New System.Data.DataColumn() {
               New System.Data.DataColumn("tbl_pk", GetType(System.Int32)),
               New System.Data.DataColumn("tbl_db_pk", GetType(System.Int32)),
               New System.Data.DataColumn("tbl_schema", GetType(System.String)),
               New System.Data.DataColumn("tbl_name", GetType(System.String)),
               New System.Data.DataColumn("tbl_desc", GetType(System.String)),
               New System.Data.DataColumn("tbl_insertsproc", GetType(System.Boolean)),
               New System.Data.DataColumn("tbl_insertsprocname", GetType(System.String)),
               New System.Data.DataColumn("tbl_updatesproc", GetType(System.Boolean)),
               New System.Data.DataColumn("tbl_updateconcurrency", GetType(System.Int32)),
               New System.Data.DataColumn("tbl_updatesprocname", GetType(System.String)),
               New System.Data.DataColumn("tbl_deletesproc", GetType(System.Boolean)),
               New System.Data.DataColumn("tbl_deleteconcurrency", GetType(System.Int32)),
               New System.Data.DataColumn("tbl_deletesprocname", GetType(System.String)),
               New System.Data.DataColumn("tbl_versioncolumn", GetType(System.String)),
               New System.Data.DataColumn("tbl_filegroup", GetType(System.Int32)),
               New System.Data.DataColumn("tbl_AutoPkIndexGeneration", GetType(System.Boolean)),
               New System.Data.DataColumn("tbl_DefaultPrefix", GetType(System.String)),
               New System.Data.DataColumn("tbl_timestamp", GetType(System.DateTime))
                       }
       End Function

	''' <summary>
	''' The enum overloads let rule code name a field by DBETablesBOFieldNames, as
	''' CheckRulesOnCurrentRow mostly does, while the string overloads take any field name such as
	''' "tbl_filegroup"; all four only forward to the base.
	''' </summary>
	Protected Overloads Sub AddBrokenRule(ByVal Field As DBETablesBOFieldNames, ByVal ErrorMessage As String)
		MyBase.AddBrokenRule(Field, ErrorMessage)
	End Sub

	Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
		MyBase.AddBrokenRule(FieldName, ErrorMessage)
	End Sub

	''' <summary>
	''' The ByKey variants pass a message key rather than the message text; no code in this class
	''' calls them.
	''' </summary>
	Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBETablesBOFieldNames, ByVal ErrorMessageKey As String)
		MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
	End Sub

	Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
		MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
	End Sub


	#Region " Meta-Data Properties & Methods "
	''' <summary>
	''' Holds the 18 real column names without brackets and without CUSTOM_FIELD. The list is shared
	''' by every instance, so a caller that changed it would change it for all.
	''' </summary>
	Public Overrides ReadOnly Property AllFieldsList() As List(Of String)
		Get
			Return _AllFieldsList
		End Get
	End Property
       Private Shared ReadOnly _AllFieldsList As List(Of String) = New List(Of String)(18) From {
           "tbl_pk", "tbl_db_pk", "tbl_schema", "tbl_name", "tbl_desc", "tbl_insertsproc", "tbl_insertsprocname", "tbl_updatesproc", "tbl_updateconcurrency", "tbl_updatesprocname",
           "tbl_deletesproc", "tbl_deleteconcurrency", "tbl_deletesprocname", "tbl_versioncolumn", "tbl_filegroup", "tbl_AutoPkIndexGeneration", "tbl_DefaultPrefix", "tbl_timestamp"
   }

	''' <summary>
	''' Every text column is typed AnsiString (non-Unicode), which agrees with the VarChar
	''' parameters built by GetTablePK, GetTableNameCount and HasTable; the flags map to Boolean,
	''' the keys and option codes to Int32, and tbl_timestamp to DateTime.
	''' </summary>
	Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
		Get
			Return _FieldDbTypes
		End Get
	End Property
       Private Shared ReadOnly _FieldDbTypes As Dictionary(Of String, DbType) = New Dictionary(Of String, DbType)(18) From {
           {"tbl_pk", DbType.Int32},
           {"tbl_db_pk", DbType.Int32},
           {"tbl_schema", DbType.AnsiString},
           {"tbl_name", DbType.AnsiString},
           {"tbl_desc", DbType.AnsiString},
           {"tbl_insertsproc", DbType.Boolean},
           {"tbl_insertsprocname", DbType.AnsiString},
           {"tbl_updatesproc", DbType.Boolean},
           {"tbl_updateconcurrency", DbType.Int32},
           {"tbl_updatesprocname", DbType.AnsiString},
           {"tbl_deletesproc", DbType.Boolean},
           {"tbl_deleteconcurrency", DbType.Int32},
           {"tbl_deletesprocname", DbType.AnsiString},
           {"tbl_versioncolumn", DbType.AnsiString},
           {"tbl_filegroup", DbType.Int32},
           {"tbl_AutoPkIndexGeneration", DbType.Boolean},
           {"tbl_DefaultPrefix", DbType.AnsiString},
           {"tbl_timestamp", DbType.DateTime}
   }

	''' <summary>
	''' Maps each field name to its enum value and, unlike the other dictionaries, also includes
	''' CUSTOM_FIELD, which is why it is presized for 19 entries instead of 18.
	''' </summary>
	Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
		Get
			Return _FieldEnums
		End Get
	End Property

       Private Shared ReadOnly _FieldEnums As BusinessLayerFieldEnumDictionary = New BusinessLayerFieldEnumDictionary(19) From {
           {"tbl_pk", DBETablesBOFieldNames.tbl_pk},
           {"tbl_db_pk", DBETablesBOFieldNames.tbl_db_pk},
           {"tbl_schema", DBETablesBOFieldNames.tbl_schema},
           {"tbl_name", DBETablesBOFieldNames.tbl_name},
           {"tbl_desc", DBETablesBOFieldNames.tbl_desc},
           {"tbl_insertsproc", DBETablesBOFieldNames.tbl_insertsproc},
           {"tbl_insertsprocname", DBETablesBOFieldNames.tbl_insertsprocname},
           {"tbl_updatesproc", DBETablesBOFieldNames.tbl_updatesproc},
           {"tbl_updateconcurrency", DBETablesBOFieldNames.tbl_updateconcurrency},
           {"tbl_updatesprocname", DBETablesBOFieldNames.tbl_updatesprocname},
           {"tbl_deletesproc", DBETablesBOFieldNames.tbl_deletesproc},
           {"tbl_deleteconcurrency", DBETablesBOFieldNames.tbl_deleteconcurrency},
           {"tbl_deletesprocname", DBETablesBOFieldNames.tbl_deletesprocname},
           {"tbl_versioncolumn", DBETablesBOFieldNames.tbl_versioncolumn},
           {"tbl_filegroup", DBETablesBOFieldNames.tbl_filegroup},
           {"tbl_AutoPkIndexGeneration", DBETablesBOFieldNames.tbl_AutoPkIndexGeneration},
           {"tbl_DefaultPrefix", DBETablesBOFieldNames.tbl_DefaultPrefix},
           {"tbl_timestamp", DBETablesBOFieldNames.tbl_timestamp},
           {"CUSTOM_FIELD", DBETablesBOFieldNames.CUSTOM_FIELD}
       }

	''' <summary>
	''' Per-field sizes: the text columns give their character limits (tbl_schema 256, tbl_name 100,
	''' the three procedure names 150 each, tbl_versioncolumn 100, tbl_DefaultPrefix 20), the
	''' numeric and flag columns give small fixed sizes, and tbl_desc alone uses -1.
	''' </summary>
	Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
		Get
			Return _FieldLengths
		End Get
	End Property
       Private Shared ReadOnly _FieldLengths As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)(18) From {
           {"tbl_pk", 4},
           {"tbl_db_pk", 4},
           {"tbl_schema", 256},
           {"tbl_name", 100},
           {"tbl_desc", -1},
           {"tbl_insertsproc", 1},
           {"tbl_insertsprocname", 150},
           {"tbl_updatesproc", 1},
           {"tbl_updateconcurrency", 4},
           {"tbl_updatesprocname", 150},
           {"tbl_deletesproc", 1},
           {"tbl_deleteconcurrency", 4},
           {"tbl_deletesprocname", 150},
           {"tbl_versioncolumn", 100},
           {"tbl_filegroup", 4},
           {"tbl_AutoPkIndexGeneration", 1},
           {"tbl_DefaultPrefix", 20},
           {"tbl_timestamp", 8}
}
	''' <summary>
	''' Integer type codes per field. Every text column shares one code, every Int32 column another,
	''' every flag a third, and tbl_timestamp has its own, mirroring the grouping in FieldDbTypes.
	''' </summary>
	Public Overrides ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
		Get
			Return _FieldNativeDbTypes
		End Get
	End Property

       Private Shared ReadOnly _FieldNativeDbTypes As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)(18) From {
           {"tbl_pk", 8},
           {"tbl_db_pk", 8},
           {"tbl_schema", 22},
           {"tbl_name", 22},
           {"tbl_desc", 22},
           {"tbl_insertsproc", 2},
           {"tbl_insertsprocname", 22},
           {"tbl_updatesproc", 2},
           {"tbl_updateconcurrency", 8},
           {"tbl_updatesprocname", 22},
           {"tbl_deletesproc", 2},
           {"tbl_deleteconcurrency", 8},
           {"tbl_deletesprocname", 22},
           {"tbl_versioncolumn", 22},
           {"tbl_filegroup", 8},
           {"tbl_AutoPkIndexGeneration", 2},
           {"tbl_DefaultPrefix", 22},
           {"tbl_timestamp", 4}
   }

       ''' <summary>
       ''' The dictionary starts empty, and nothing in this class adds entries to it.
       ''' </summary>
       Public Overrides ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
           Get
               Return _FieldPermissionKeys
           End Get
       End Property

       Private Shared ReadOnly _FieldPermissionKeys As Dictionary(Of String, String) = New Dictionary(Of String, String)(18)

	''' <summary>
	''' Every typed property follows this pattern: the getter casts the current row's column, and
	''' the setter writes the column and raises the matching change event only when the old value
	''' differed.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Primary Key")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_pk() As System.Int32
		Get
				' Reads from CurrentRow, so a row must be current; a DBNull in the column fails
				' the Int32 cast with InvalidCastException.
				Return CType(Me.CurrentRow("tbl_pk"), System.Int32)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					' The comparison runs before the write, so setting 5 over 5 writes again but
					' raises nothing, while setting 6 over 5 raises tbl_pkChanged. A column still
					' holding DBNull never equals a non-null value, so the first assignment on
					' such a row always raises.
					If .Item("tbl_pk").Equals(value) = False Then DataChanged = True
					.Item("tbl_pk") = value
				End With
				' The event fires only after the row holds the new value, so handlers that read
				' tbl_pk see the updated key.
				If DataChanged Then
					Ontbl_pkChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property

	''' <summary>
	''' Foreign key that InitializeComponent links to db_pk of the parent type. GetAll filters on
	''' it, GetTableParentPK returns it, and the duplicate-name rule is scoped to it.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Foreign Key")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_db_pk() As System.Int32
		Get
				Return CType(Me.CurrentRow("tbl_db_pk"), System.Int32)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_db_pk").Equals(value) = False Then DataChanged = True
					.Item("tbl_db_pk") = value
				End With
				If DataChanged Then
					Ontbl_db_pkChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Required by InitializeComponent, defaulted to "dbo" in SetDefaultValues, and half of the
	''' schema.name pair that must be unique within one database.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Schema Name")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_schema() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_schema"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_schema").Equals(value) = False Then DataChanged = True
					.Item("tbl_schema") = value
				End With
				If DataChanged Then
					Ontbl_schemaChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Required by InitializeComponent, limited to 100 characters, checked against the identifier
	''' pattern in CheckRulesOnCurrentRow, and matched case-insensitively by MoveByTableName and
	''' MoveByTableNameAndSchema.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Table Name")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_name() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_name"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_name").Equals(value) = False Then DataChanged = True
					.Item("tbl_name") = value
				End With
				If DataChanged Then
					Ontbl_nameChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' No rule checks this field, and its FieldLengths entry is the only one set to -1.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Description")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_desc() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_desc"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_desc").Equals(value) = False Then DataChanged = True
					.Item("tbl_desc") = value
				End With
				If DataChanged Then
					Ontbl_descChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' When True, CheckRulesOnCurrentRow requires tbl_insertsprocname; SetDefaultValues starts it
	''' at False.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Create INSERT procedures")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_insertsproc() As System.Boolean
		Get
				Return CType(Me.CurrentRow("tbl_insertsproc"), System.Boolean)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_insertsproc").Equals(value) = False Then DataChanged = True
					.Item("tbl_insertsproc") = value
				End With
				If DataChanged Then
					Ontbl_insertsprocChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Checked only while tbl_insertsproc is True; it must then be non-empty and match the
	''' identifier pattern.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Table's INSERT sproc name")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_insertsprocname() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_insertsprocname"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_insertsprocname").Equals(value) = False Then DataChanged = True
					.Item("tbl_insertsprocname") = value
				End With
				If DataChanged Then
					Ontbl_insertsprocnameChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Gates the tbl_updatesprocname check and, together with a TimeStamp or VersioningInteger
	''' tbl_updateconcurrency, the demand for tbl_versioncolumn.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Create UPDATE sprocs")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_updatesproc() As System.Boolean
		Get
				Return CType(Me.CurrentRow("tbl_updatesproc"), System.Boolean)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_updatesproc").Equals(value) = False Then DataChanged = True
					.Item("tbl_updatesproc") = value
				End With
				If DataChanged Then
					Ontbl_updatesprocChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' The column holds an Int32, and the getter converts it to ConcurrencyTypeOptions;
	''' SetDefaultValues starts it at OptimisticAllFields.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Table's UPDATE Concurrency Type")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_updateconcurrency() As VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions
		Get
				Return CType(Me.CurrentRow("tbl_updateconcurrency"), VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_updateconcurrency").Equals(value) = False Then DataChanged = True
					.Item("tbl_updateconcurrency") = value
				End With
				If DataChanged Then
					Ontbl_updateconcurrencyChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Checked only while tbl_updatesproc is True, with the same empty and pattern rules as the
	''' insert name.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Table's UPDATE sproc name")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_updatesprocname() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_updatesprocname"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_updatesprocname").Equals(value) = False Then DataChanged = True
					.Item("tbl_updatesprocname") = value
				End With
				If DataChanged Then
					Ontbl_updatesprocnameChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Gates the tbl_deletesprocname check and, together with a TimeStamp or VersioningInteger
	''' tbl_deleteconcurrency, the demand for tbl_versioncolumn; it defaults to False.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Create DELETE sprocs")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_deletesproc() As System.Boolean
		Get
				Return CType(Me.CurrentRow("tbl_deletesproc"), System.Boolean)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_deletesproc").Equals(value) = False Then DataChanged = True
					.Item("tbl_deletesproc") = value
				End With
				If DataChanged Then
					Ontbl_deletesprocChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Stored as Int32 like the update setting, but SetDefaultValues starts it at None instead of
	''' OptimisticAllFields.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Table's DELETE concurrency type")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_deleteconcurrency() As VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions
		Get
				Return CType(Me.CurrentRow("tbl_deleteconcurrency"), VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_deleteconcurrency").Equals(value) = False Then DataChanged = True
					.Item("tbl_deleteconcurrency") = value
				End With
				If DataChanged Then
					Ontbl_deleteconcurrencyChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Checked only while tbl_deletesproc is True; an empty value gets "requires entry" and any
	''' other non-matching value gets "invalid characters", never both.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Table's DELETE sproc name")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_deletesprocname() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_deletesprocname"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_deletesprocname").Equals(value) = False Then DataChanged = True
					.Item("tbl_deletesprocname") = value
				End With
				If DataChanged Then
					Ontbl_deletesprocnameChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Required only when the update or delete procedure is enabled with TimeStamp or
	''' VersioningInteger concurrency; otherwise it may stay empty.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Table's versioning column")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_versioncolumn() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_versioncolumn"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_versioncolumn").Equals(value) = False Then DataChanged = True
					.Item("tbl_versioncolumn") = value
				End With
				If DataChanged Then
					Ontbl_versioncolumnChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' CheckRulesOnCurrentRow rejects zero or negative values, and SetDefaultValues does not set
	''' it, so the caller must supply a positive value before the rules pass.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("File Group")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_filegroup() As System.Int32
		Get
				Return CType(Me.CurrentRow("tbl_filegroup"), System.Int32)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_filegroup").Equals(value) = False Then DataChanged = True
					.Item("tbl_filegroup") = value
				End With
				If DataChanged Then
					Ontbl_filegroupChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' SetDefaultValues starts it at True; no rule checks it.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Auto Primary Key Index Generation")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_AutoPkIndexGeneration() As System.Boolean
		Get
				Return CType(Me.CurrentRow("tbl_AutoPkIndexGeneration"), System.Boolean)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_AutoPkIndexGeneration").Equals(value) = False Then DataChanged = True
					.Item("tbl_AutoPkIndexGeneration") = value
				End With
				If DataChanged Then
					Ontbl_AutoPkIndexGenerationChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' Limited to 20 characters by FieldLengths; no rule or default touches it.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Default Prefix")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_DefaultPrefix() As System.String
		Get
				Return CType(Me.CurrentRow("tbl_DefaultPrefix"), System.String)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_DefaultPrefix").Equals(value) = False Then DataChanged = True
					.Item("tbl_DefaultPrefix") = value
				End With
				If DataChanged Then
					Ontbl_DefaultPrefixChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	''' <summary>
	''' A plain DateTime column that SetDefaultValues fills with the local DateTime.Now on new rows.
	''' </summary>
	<System.ComponentModel.Browsable(False)> <BusinessFieldDisplayInEditor()> <System.ComponentModel.Description("Time Stamp")> <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044")> <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property tbl_timestamp() As System.DateTime
		Get
				Return CType(Me.CurrentRow("tbl_timestamp"), System.DateTime)
		End Get
		Set
				Dim DataChanged As Boolean = False
				With Me.CurrentRow
					If .Item("tbl_timestamp").Equals(value) = False Then DataChanged = True
					.Item("tbl_timestamp") = value
				End With
				If DataChanged Then
					Ontbl_timestampChanged(Me, New System.EventArgs())
				End If
		End Set
	End Property


	'These events allow controls bound to the same datasource 
	'to trigger each other for master-detail relationships within the same form
	Public Custom Event tbl_pkChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			' Handlers are stored in the base under this name string, which must match the strings
			' in RemoveHandler and RaiseEvent exactly, or handlers would be registered under one
			' key and looked up under another.
			MyBase.AddEventHandler("tbl_pkChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_pkChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			' Fetches the combined delegate by the same key; when it is Nothing, because no one
			' subscribed, nothing is invoked.
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_pkChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' Called only from the tbl_pk setter, so the event fires only on a real value change made
	''' through the property or FieldDescriptor.SetValue.
	''' </summary>
	Private Sub Ontbl_pkChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_pkChanged(sender, e)
	End Sub

	''' <summary>
	''' Each of the remaining events repeats the name-keyed pattern; the key is always the event's
	''' own name, so renaming an event means renaming all three strings in it.
	''' </summary>
	Public Custom Event tbl_db_pkChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_db_pkChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_db_pkChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_db_pkChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_db_pkChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_db_pkChanged(sender, e)
	End Sub

	Public Custom Event tbl_schemaChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_schemaChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_schemaChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_schemaChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_schemaChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_schemaChanged(sender, e)
	End Sub

	Public Custom Event tbl_nameChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_nameChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_nameChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_nameChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_nameChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_nameChanged(sender, e)
	End Sub

	Public Custom Event tbl_descChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_descChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_descChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_descChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_descChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_descChanged(sender, e)
	End Sub

	Public Custom Event tbl_insertsprocChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_insertsprocChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_insertsprocChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_insertsprocChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_insertsprocChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_insertsprocChanged(sender, e)
	End Sub

	Public Custom Event tbl_insertsprocnameChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_insertsprocnameChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_insertsprocnameChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_insertsprocnameChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_insertsprocnameChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_insertsprocnameChanged(sender, e)
	End Sub

	Public Custom Event tbl_updatesprocChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_updatesprocChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_updatesprocChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_updatesprocChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_updatesprocChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_updatesprocChanged(sender, e)
	End Sub

	''' <summary>
	''' Raised by the tbl_updateconcurrency setter, whose comparison matches the boxed value passed
	''' in against the stored Int32.
	''' </summary>
	Public Custom Event tbl_updateconcurrencyChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_updateconcurrencyChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_updateconcurrencyChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_updateconcurrencyChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_updateconcurrencyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_updateconcurrencyChanged(sender, e)
	End Sub

	Public Custom Event tbl_updatesprocnameChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_updatesprocnameChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_updatesprocnameChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_updatesprocnameChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_updatesprocnameChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_updatesprocnameChanged(sender, e)
	End Sub

	Public Custom Event tbl_deletesprocChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_deletesprocChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_deletesprocChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_deletesprocChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_deletesprocChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_deletesprocChanged(sender, e)
	End Sub

	Public Custom Event tbl_deleteconcurrencyChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_deleteconcurrencyChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_deleteconcurrencyChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_deleteconcurrencyChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_deleteconcurrencyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_deleteconcurrencyChanged(sender, e)
	End Sub

	Public Custom Event tbl_deletesprocnameChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_deletesprocnameChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_deletesprocnameChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_deletesprocnameChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_deletesprocnameChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_deletesprocnameChanged(sender, e)
	End Sub

	Public Custom Event tbl_versioncolumnChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_versioncolumnChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_versioncolumnChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_versioncolumnChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_versioncolumnChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_versioncolumnChanged(sender, e)
	End Sub

	Public Custom Event tbl_filegroupChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_filegroupChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_filegroupChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_filegroupChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_filegroupChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_filegroupChanged(sender, e)
	End Sub

	Public Custom Event tbl_AutoPkIndexGenerationChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_AutoPkIndexGenerationChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_AutoPkIndexGenerationChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_AutoPkIndexGenerationChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_AutoPkIndexGenerationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_AutoPkIndexGenerationChanged(sender, e)
	End Sub

	Public Custom Event tbl_DefaultPrefixChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_DefaultPrefixChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_DefaultPrefixChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_DefaultPrefixChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_DefaultPrefixChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_DefaultPrefixChanged(sender, e)
	End Sub

	''' <summary>
	''' Last of the per-field events; a new column needs its own block like this plus an On…Changed
	''' helper called from its setter.
	''' </summary>
	Public Custom Event tbl_timestampChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.AddEventHandler("tbl_timestampChanged", value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.RemoveEventHandler("tbl_timestampChanged", value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim handler As EventHandler = MyBase.GetEventHandler("tbl_timestampChanged")
			If Not handler Is Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	Private Sub Ontbl_timestampChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent tbl_timestampChanged(sender, e)
	End Sub

	''' <summary>
	''' Gives the base the enum type whose values name this object's fields, the same enum
	''' FieldEnums and FieldDescriptor use.
	''' </summary>
	Public Overrides Function GetFieldEnumType() As Type
		Return GetType(DBETablesBOFieldNames)
	End Function

	''' <summary>
	''' Wraps the field-security arguments in the generic type typed by DBETablesBOFieldNames, so
	''' CheckFieldSecurity subscribers get the field as this object's enum.
	''' </summary>
	Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As PermissionInfo) As CheckFieldSecurityEventArgsBase
		Return New CheckFieldSecurityEventArgs(Of DBETablesBOFieldNames)(Field, CustomField, PermissionKey, Perm)
	End Function

	''' <summary>
	''' Shadows the base event with a version typed to this object's enum, so subscribers written
	''' against this class see the typed arguments.
	''' </summary>
	Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBETablesBOFieldNames))

	''' <summary>
	''' The DirectCast succeeds only when e is the CheckFieldSecurityEventArgs(Of
	''' DBETablesBOFieldNames) type made by CreateNewFieldSecurityEventArgs; any other arguments
	''' object raises InvalidCastException.
	''' </summary>
	Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
		RaiseEvent CheckFieldSecurity(Me, DirectCast(e, CheckFieldSecurityEventArgs(Of DBETablesBOFieldNames)))
	End Sub

	''' <summary>
	''' One descriptor per field, selected by enum value, routes binding reads and writes through
	''' the typed properties, so binding gets the same casts and change events as code does.
	''' </summary>
	Private Class FieldDescriptor
		Inherits FieldPropertyDescriptor(Of DBETablesBOFieldNames)

		''' <summary>
		''' Shared by every descriptor, since all of them describe DBETablesBO.
		''' </summary>
		Private Shared _ComponentType As Type = GetType(DBETablesBO)

		Public Sub New(ByVal field As DBETablesBOFieldNames, ByVal fieldType As System.Type)
			MyBase.New(field, fieldType)
		End Sub

		''' <summary>
		''' Each case casts the component to DBETablesBO and reads the typed property, so a
		''' component of another type raises InvalidCastException. The value comes from that
		''' component's current row, and CUSTOM_FIELD or any unlisted value falls to the exception.
		''' </summary>
		Public Overrides Function GetValue(ByVal component As Object) As Object
			Select Case MyBase.Field
				Case DBETablesBO.DBETablesBOFieldNames.tbl_pk
					Return CType(component, DBETablesBO).tbl_pk
				Case DBETablesBO.DBETablesBOFieldNames.tbl_db_pk
					Return CType(component, DBETablesBO).tbl_db_pk
				Case DBETablesBO.DBETablesBOFieldNames.tbl_schema
					Return CType(component, DBETablesBO).tbl_schema
				Case DBETablesBO.DBETablesBOFieldNames.tbl_name
					Return CType(component, DBETablesBO).tbl_name
				Case DBETablesBO.DBETablesBOFieldNames.tbl_desc
					Return CType(component, DBETablesBO).tbl_desc
				Case DBETablesBO.DBETablesBOFieldNames.tbl_insertsproc
					Return CType(component, DBETablesBO).tbl_insertsproc
				Case DBETablesBO.DBETablesBOFieldNames.tbl_insertsprocname
					Return CType(component, DBETablesBO).tbl_insertsprocname
				Case DBETablesBO.DBETablesBOFieldNames.tbl_updatesproc
					Return CType(component, DBETablesBO).tbl_updatesproc
				Case DBETablesBO.DBETablesBOFieldNames.tbl_updateconcurrency
					Return CType(component, DBETablesBO).tbl_updateconcurrency
				Case DBETablesBO.DBETablesBOFieldNames.tbl_updatesprocname
					Return CType(component, DBETablesBO).tbl_updatesprocname
				Case DBETablesBO.DBETablesBOFieldNames.tbl_deletesproc
					Return CType(component, DBETablesBO).tbl_deletesproc
				Case DBETablesBO.DBETablesBOFieldNames.tbl_deleteconcurrency
					Return CType(component, DBETablesBO).tbl_deleteconcurrency
				Case DBETablesBO.DBETablesBOFieldNames.tbl_deletesprocname
					Return CType(component, DBETablesBO).tbl_deletesprocname
				Case DBETablesBO.DBETablesBOFieldNames.tbl_versioncolumn
					Return CType(component, DBETablesBO).tbl_versioncolumn
				Case DBETablesBO.DBETablesBOFieldNames.tbl_filegroup
					Return CType(component, DBETablesBO).tbl_filegroup
				Case DBETablesBO.DBETablesBOFieldNames.tbl_AutoPkIndexGeneration
					Return CType(component, DBETablesBO).tbl_AutoPkIndexGeneration
				Case DBETablesBO.DBETablesBOFieldNames.tbl_DefaultPrefix
					Return CType(component, DBETablesBO).tbl_DefaultPrefix
				Case DBETablesBO.DBETablesBOFieldNames.tbl_timestamp
					Return CType(component, DBETablesBO).tbl_timestamp
			Case Else
				Throw New BusinessLayerException("Field not supported.")
			End Select
	End Function

		''' <summary>
		''' Writing through the setters keeps the change-event rule. CType follows VB conversions,
		''' so a Nothing value becomes 0 for the Int32 fields and False for the flags, and a text
		''' value such as "7" is converted for the Int32 fields.
		''' </summary>
		Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
			Select Case MyBase.Field
				Case DBETablesBO.DBETablesBOFieldNames.tbl_pk
					CType(component, DBETablesBO).tbl_pk = CType(value, System.Int32)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_db_pk
					CType(component, DBETablesBO).tbl_db_pk = CType(value, System.Int32)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_schema
					CType(component, DBETablesBO).tbl_schema = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_name
					CType(component, DBETablesBO).tbl_name = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_desc
					CType(component, DBETablesBO).tbl_desc = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_insertsproc
					CType(component, DBETablesBO).tbl_insertsproc = CType(value, System.Boolean)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_insertsprocname
					CType(component, DBETablesBO).tbl_insertsprocname = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_updatesproc
					CType(component, DBETablesBO).tbl_updatesproc = CType(value, System.Boolean)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_updateconcurrency
					' Accepts an enum value or a plain integer, since CType converts either to
					' ConcurrencyTypeOptions before the setter stores it.
					CType(component, DBETablesBO).tbl_updateconcurrency = CType(value, VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_updatesprocname
					CType(component, DBETablesBO).tbl_updatesprocname = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_deletesproc
					CType(component, DBETablesBO).tbl_deletesproc = CType(value, System.Boolean)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_deleteconcurrency
					CType(component, DBETablesBO).tbl_deleteconcurrency = CType(value, VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_deletesprocname
					CType(component, DBETablesBO).tbl_deletesprocname = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_versioncolumn
					CType(component, DBETablesBO).tbl_versioncolumn = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_filegroup
					CType(component, DBETablesBO).tbl_filegroup = CType(value, System.Int32)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_AutoPkIndexGeneration
					CType(component, DBETablesBO).tbl_AutoPkIndexGeneration = CType(value, System.Boolean)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_DefaultPrefix
					CType(component, DBETablesBO).tbl_DefaultPrefix = CType(value, System.String)
				Case DBETablesBO.DBETablesBOFieldNames.tbl_timestamp
					CType(component, DBETablesBO).tbl_timestamp = CType(value, System.DateTime)
			Case Else
				Throw New BusinessLayerException("Field not supported.")
			End Select
		End Sub

		''' <summary>
		''' Returns the shared type set once for all descriptors.
		''' </summary>
		Public Overrides ReadOnly Property ComponentType() As Type
			Get
				Return _ComponentType
			End Get
		End Property
	End Class

       ''' <summary>
       ''' Reports the previous value and then sets the shared flag, so the first read across all
       ''' instances returns False and every later read returns True.
       ''' </summary>
       Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated As Boolean
           Get
               Dim previousValue As Boolean = _AreCustomDescriptorsEvaluated
               _AreCustomDescriptorsEvaluated = True
               Return previousValue
           End Get
       End Property

       ''' <summary>
       ''' Shared, not per instance, so once any DBETablesBO has read it, the flag stays True for
       ''' the life of the process.
       ''' </summary>
       Private Shared _AreCustomDescriptorsEvaluated As Boolean = False

       Protected Overrides ReadOnly Property PropertyDescriptors As PropertyDescriptorDictionary
           Get
               Return _PropertyDescriptors
           End Get
       End Property
       ''' <summary>
       ''' Holds 18 descriptors keyed by property name; CUSTOM_FIELD has none. The concurrency
       ''' fields are typed as ConcurrencyTypeOptions here even though their DataColumns are Int32,
       ''' and the capacity of 23 only presizes the dictionary.
       ''' </summary>
       Private Shared ReadOnly _PropertyDescriptors As PropertyDescriptorDictionary = New PropertyDescriptorDictionary(23) From {
           {"tbl_pk", New FieldDescriptor(DBETablesBOFieldNames.tbl_pk, GetType(System.Int32))},
           {"tbl_db_pk", New FieldDescriptor(DBETablesBOFieldNames.tbl_db_pk, GetType(System.Int32))},
           {"tbl_schema", New FieldDescriptor(DBETablesBOFieldNames.tbl_schema, GetType(System.String))},
           {"tbl_name", New FieldDescriptor(DBETablesBOFieldNames.tbl_name, GetType(System.String))},
           {"tbl_desc", New FieldDescriptor(DBETablesBOFieldNames.tbl_desc, GetType(System.String))},
           {"tbl_insertsproc", New FieldDescriptor(DBETablesBOFieldNames.tbl_insertsproc, GetType(System.Boolean))},
           {"tbl_insertsprocname", New FieldDescriptor(DBETablesBOFieldNames.tbl_insertsprocname, GetType(System.String))},
           {"tbl_updatesproc", New FieldDescriptor(DBETablesBOFieldNames.tbl_updatesproc, GetType(System.Boolean))},
           {"tbl_updateconcurrency", New FieldDescriptor(DBETablesBOFieldNames.tbl_updateconcurrency, GetType(VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions))},
           {"tbl_updatesprocname", New FieldDescriptor(DBETablesBOFieldNames.tbl_updatesprocname, GetType(System.String))},
           {"tbl_deletesproc", New FieldDescriptor(DBETablesBOFieldNames.tbl_deletesproc, GetType(System.Boolean))},
           {"tbl_deleteconcurrency", New FieldDescriptor(DBETablesBOFieldNames.tbl_deleteconcurrency, GetType(VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions))},
           {"tbl_deletesprocname", New FieldDescriptor(DBETablesBOFieldNames.tbl_deletesprocname, GetType(System.String))},
           {"tbl_versioncolumn", New FieldDescriptor(DBETablesBOFieldNames.tbl_versioncolumn, GetType(System.String))},
           {"tbl_filegroup", New FieldDescriptor(DBETablesBOFieldNames.tbl_filegroup, GetType(System.Int32))},
           {"tbl_AutoPkIndexGeneration", New FieldDescriptor(DBETablesBOFieldNames.tbl_AutoPkIndexGeneration, GetType(System.Boolean))},
           {"tbl_DefaultPrefix", New FieldDescriptor(DBETablesBOFieldNames.tbl_DefaultPrefix, GetType(System.String))},
           {"tbl_timestamp", New FieldDescriptor(DBETablesBOFieldNames.tbl_timestamp, GetType(System.DateTime))}
       }

       #End Region

	#Region " Public Methods "

	''' <summary>
	''' Per-instance switch read by both rule handlers: CheckRulesOnCurrentRow returns before
	''' testing anything, and BusinessRulesChecked copies it into IgnoreRulesAndForceSave.
	''' </summary>
	<System.ComponentModel.Category("StrataFrame: Framework"), System.ComponentModel.DefaultValue(False), System.ComponentModel.Description("When True, all of the rules checking is ignored.  This is used when importing a database to prevent errors that may have been established outside of the meta-data engine.")> Public Property SkipRulesCheck() As Boolean
		Get
			Return _SkipRulesCheck
		End Get
		Set(ByVal Value As Boolean)
			_SkipRulesCheck = Value
		End Set
	End Property
	Private _SkipRulesCheck As Boolean = False

	''' <summary>
	''' Fills the datatable with the tables of all databases belonging to the specified profile
	''' </summary>
	''' <param name="ProfilePK"></param>
	Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
		' Joins tables to databases to profiles and keeps the tables whose database belongs to
		' ProfilePK. The dbeprofile join also drops tables whose profile row is missing, and the
		' integer is appended with ToString, so only its digits and sign enter the SQL. No ORDER
		' BY is given.
		Me.FillDataTable("SELECT dbetables.* FROM dbetables,dbedatabases, dbeprofile WHERE tbl_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = " & ProfilePK.ToString)
	End Sub

       Public Sub GetAll(ByVal DatabasePK As Integer)
           ' Replaces the loaded rows with the tables of one database, sorted by schema and then
           ' name, which is the order MoveByTableName walks.
           Me.FillDataTable("Select * from DBETables WHERE tbl_db_pk=" & DatabasePK.ToString & " ORDER BY tbl_schema, tbl_name")
       End Sub

	''' <summary>
	''' Uses a separate DBEFieldsBO so this object's own rows and position stay untouched.
	''' </summary>
	Public Function GetColumnsInRankOrder(ByVal TablePK As Integer) As Specialized.StringCollection
		Dim Fields As New Specialized.StringCollection
		Dim FieldsBO As New DBEFieldsBO
		' Only fld_name is selected, and it is the only property read below; sorting by fld_rank
		' gives the rank order of the result.
		FieldsBO.FillDataTable("SELECT fld_name FROM DBEFields WHERE fld_tbl_pk = " & TablePK.ToString & " ORDER BY fld_rank")
		' With no matching rows MoveFirst fails and an empty collection is returned; otherwise the
		' Do…Loop While adds the first row before any MoveNext, so each row is added exactly once.
		If FieldsBO.MoveFirst = True Then
			Do
				Fields.Add(FieldsBO.fld_name)
			Loop While FieldsBO.MoveNext = True
		End If
		FieldsBO.Dispose()
		Return Fields
	End Function

	''' <summary>
	''' Retrieves the name of the table specified by the PK
	''' </summary>
	''' <param name="TablePK">The PK of the table to be retrieved</param>
	''' <returns>DataTable Name</returns>
	Public Function GetTableName(ByVal TablePK As Integer) As String
		' Runs a one-value query on the key and converts the result with CStr.
		Return CStr(Me.ExecuteScalar("SELECT tbl_name FROM DBETables WHERE tbl_pk = " & TablePK.ToString))
	End Function

	Public Function GetTablePK(ByVal DatabasePK As Integer, ByVal TableName As String) As Integer
		' Matches on database key and name only; schema is not in the filter, so a name repeated
		' under two schemas matches more than one row.
		Dim Cmd As New SqlClient.SqlCommand
		Cmd.CommandText = "SELECT tbl_pk FROM DBETables WHERE tbl_db_pk = @tbl_db_pk AND tbl_name = @tbl_name"
		Cmd.Parameters.Add("@tbl_db_pk", SqlDbType.Int)
		Cmd.Parameters.Add("@tbl_name", SqlDbType.VarChar)
		Cmd.Parameters("@tbl_db_pk").Value = DatabasePK
		Cmd.Parameters("@tbl_name").Value = TableName
		Return CInt(Me.ExecuteScalar(Cmd))
	End Function

       ''' <summary>
       ''' Given a table's primary key value, gets the schema-qualified table name.
       ''' </summary>
       ''' <param name="TablePK">The table primary key value.</param>
       ''' <returns>The schema-qualified table name.</returns>
       Public Function GetTableNameAndSchema(TablePK As Integer) As String
           ' The nested ODBC CONCAT escapes join schema, a dot and name, so tbl_schema "dbo" and
           ' tbl_name "Orders" yield "dbo.Orders". The result is converted to String implicitly on
           ' return.
           Return ExecuteScalar("SELECT {fn CONCAT(tbl_schema, {fn CONCAT('.', tbl_name)})} FROM DBETables WHERE tbl_pk = " & TablePK.ToString())
       End Function

       ''' <summary>
       ''' Given a table primary key, returns the table's parent primary key.
       ''' </summary>
       ''' <param name="TablePK"></param>
       ''' <returns>The primary key of the table's database container.</returns>
       Public Function GetTableParentPK(TablePK As Integer) As Integer
           ' Reads a single table's parent database key, the same value tbl_db_pk holds for that
           ' row.
           Return CInt(ExecuteScalar("SELECT tbl_db_pk FROM DBETables WHERE tbl_pk = " & TablePK.ToString))
       End Function

       'Returns the number of other tables with the same schema and name within the database
       'This is used to check that no two tables can have the same schema.name within a single database
       Public Function GetTableNameCount(ByVal DatabasePK As Integer, ByVal TableName As String, SchemaName As String) As Integer

           ' The exclusion uses this object's current row key rather than a parameter, so the
           ' result is right only when the current row is the record being checked, as it is when
           ' called from CheckRulesOnCurrentRow.
           Dim Cmd As New SqlClient.SqlCommand
           Dim tablepk As Integer

           If Count = 0 Then 'This occurs when the record we are creating this for does not exist
               tablepk = -1
           Else  'This occurs when this record already exists, so we don't count it
               tablepk = Me.tbl_pk
           End If

           ' Example: editing table 42 named Orders in schema dbo of database 3 counts other rows
           ' in database 3 with that schema and name while skipping row 42, so the record never
           ' counts itself as a duplicate.
           Cmd.CommandText = "SELECT Count(*) FROM DBETables WHERE tbl_pk != @tbl_pk"
           Cmd.CommandText &= " AND tbl_name=@tbl_name AND tbl_schema = @tbl_schema AND tbl_db_pk=@tbl_db_pk"
           Cmd.Parameters.Add(New SqlClient.SqlParameter("@tbl_pk", SqlDbType.Int))
           Cmd.Parameters.Add(New SqlClient.SqlParameter("@tbl_db_pk", SqlDbType.Int))
           Cmd.Parameters.Add(New SqlClient.SqlParameter("@tbl_name", SqlDbType.VarChar))
           ' AddWithValue sets the value and the trailing assignment forces VarChar, which gives
           ' the same result as the separate Add-then-Value pattern used for the other three
           ' parameters.
           Cmd.Parameters.AddWithValue("@tbl_schema", SchemaName).SqlDbType = SqlDbType.VarChar

           Cmd.Parameters("@tbl_pk").Value = tablepk
           Cmd.Parameters("@tbl_db_pk").Value = DatabasePK
           Cmd.Parameters("@tbl_name").Value = TableName

           Return CType(Me.ExecuteScalar(Cmd), Integer)

       End Function

	''' <summary>
	''' Returns whether or not the specified parent primary key and table name already exists
	''' </summary>
	''' <param name="DatabasePK">The parent primary key</param>
	''' <param name="TableName">The table name</param>
	''' <returns></returns>
	Public Function HasTable(ByVal DatabasePK As Integer, ByVal TableName As String) As Boolean

           ' A dotted name is split into schema and table: "sales.Orders" searches schema "sales"
           ' and table "Orders", while a plain "Orders" searches schema "dbo".
           Dim Cmd As New SqlClient.SqlCommand(), schema As String = "dbo", tableN As String = TableName
           If TableName.Contains(".") Then
               Dim parts() As String = TableName.Split(New String() {"."}, StringSplitOptions.None)
               schema = parts(0)
               tableN = parts(1)
           End If
           Cmd.CommandText = "SELECT Count(*) FROM DBETables WHERE "
           Cmd.CommandText &= "tbl_schema=@schema AND tbl_name=@tbl_name AND tbl_db_pk=@tbl_db_pk"
           Cmd.Parameters.Add(New SqlClient.SqlParameter("@tbl_db_pk", SqlDbType.Int))
           Cmd.Parameters.Add(New SqlClient.SqlParameter("@schema", SqlDbType.VarChar)).Value = schema
           Cmd.Parameters.Add(New SqlClient.SqlParameter("@tbl_name", SqlDbType.VarChar))
           Cmd.Parameters("@tbl_db_pk").Value = DatabasePK
           Cmd.Parameters("@tbl_name").Value = tableN
           ' Any count above zero means at least one matching row exists in that database.
           Return (Me.ExecuteScalar(Cmd) > 0)

	End Function

       ''' <summary>
       ''' Retrieves the table with the passed table parent (database) primary keya and table name.
       ''' </summary>
       ''' <param name="DatabasePK">Primary key of this table's parent, it's database.</param>
       ''' <param name="TableName">The name of this table.</param>
       ''' <returns>True if the requested table is found, otherwise false.</returns>
       Public Function MoveByTableName(ByVal DatabasePK As Integer, ByVal TableName As String) As Boolean

           ' Searches only the rows already loaded in this object, not the database, so fill it
           ' first, for example with GetAll.
           Dim found As Boolean = False
           ' The starting position is saved so that a failed search can put the cursor back where
           ' it was.
           Dim Index As Integer = CurrentRowIndex
           If MoveFirst() Then
               Do
                   ' Names compare case-insensitively with ordinal rules, so "orders" finds
                   ' "Orders"; schema is ignored, so the first match in row order wins.
                   If (tbl_db_pk = DatabasePK AndAlso tbl_name.Equals(TableName, StringComparison.OrdinalIgnoreCase)) Then
                       found = True
                       Exit Do
                   End If
               Loop While MoveNext()
           End If
           ' On success the cursor stays on the matching row for the caller to read; only a miss
           ' restores the saved position.
           If Not found Then
               MoveAbsolute(Index)
           End If
           Return found

       End Function

       ''' <summary>
       ''' Retrieves the table with the passed parent (database) primary key, 
       ''' table schema and table name.
       ''' </summary>
       ''' <param name="DatabasePK">Primary key of this table's parent, it's database.</param>
       ''' <param name="TableName">The name of this table.</param>
       ''' <returns>True if the requested table is found, otherwise false.</returns>
       Public Function MoveByTableNameAndSchema(DatabasePK As Integer, TableName As String, Schema As String) As Boolean

           ' Same scan as MoveByTableName, but schema must also match case-insensitively, so
           ' "DBO"/"orders" finds dbo.Orders and no other schema.
           Dim found As Boolean = False
           Dim Index As Integer = CurrentRowIndex
           If MoveFirst() Then
               Do
                   If (tbl_db_pk = DatabasePK AndAlso tbl_name.Equals(TableName, StringComparison.OrdinalIgnoreCase) _
                       AndAlso tbl_schema.Equals(Schema, StringComparison.OrdinalIgnoreCase)) Then
                       found = True
                       Exit Do
                   End If
               Loop While MoveNext()
           End If
           If Not found Then
               MoveAbsolute(Index)
           End If
           Return found
       End Function

	#End Region

	#Region " Private Methods "

	''' <summary>
	''' Lets SkipRulesCheck push the save through even when rules are broken.
	''' </summary>
	Private Sub DBETablesBO_BusinessRulesChecked(ByVal e As BusinessRulesCheckedEventArgs) Handles Me.BusinessRulesChecked

		e.IgnoreRulesAndForceSave = _SkipRulesCheck

	End Sub

	''' <summary>
	''' Each check adds broken rules without stopping, so one row can collect several messages at
	''' once.
	''' </summary>
	Private Sub DBETablesBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow

		' With the switch on, no rule below runs, not even the database duplicate query.
		If _SkipRulesCheck Then
			Return
		End If

		' Runs a database query on every check; a clash flags both name and schema because either
		' field can be edited to resolve it.
		If GetTableNameCount(tbl_db_pk, tbl_name, tbl_schema) > 0 Then
			AddBrokenRule(DBETablesBOFieldNames.tbl_name, "A table with this schema.name combination already exists within the database.")
               AddBrokenRule(DBETablesBOFieldNames.tbl_schema, "A table with this schema.name combination already exists within the database.")
		End If

		' Zero or any negative file group key is rejected.
		If Me.tbl_filegroup <= 0 Then
			AddBrokenRule("tbl_filegroup", "Table must be associated with a file group.")
		End If

		' The pattern, ignoring case, demands a letter or underscore first and then only letters,
		' digits or underscores: "_tmp1" and "Orders" pass, while "9Sales", "Order Items" and
		' "Order-Items" fail, though the message names only spaces and leading digits.
		If Not System.Text.RegularExpressions.Regex.IsMatch(Me.tbl_name, "^[A-Z_][A-Z0-9_]*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
			AddBrokenRule("tbl_name", "The table name cannot contain spaces or begin with a numeric value.")
		End If

		' The insert, update and delete checks are alike: the name is tested only when its flag is
		' True, and the ElseIf keeps an empty name from also getting the invalid-characters
		' message.
		If Me.tbl_insertsproc = True Then
			If Me.tbl_insertsprocname.Length = 0 Then
				AddBrokenRule(DBETablesBOFieldNames.tbl_insertsprocname, "This field requires entry.")
			ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(Me.tbl_insertsprocname, "^[A-Z_][A-Z0-9_]*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
				AddBrokenRule(DBETablesBOFieldNames.tbl_insertsprocname, "This field contains invalid characters.")
			End If
		End If

		If Me.tbl_updatesproc = True Then
			If Me.tbl_updatesprocname.Length = 0 Then
				AddBrokenRule(DBETablesBOFieldNames.tbl_updatesprocname, "This field requires entry.")
			ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(Me.tbl_updatesprocname, "^[A-Z_][A-Z0-9_]*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
				AddBrokenRule(DBETablesBOFieldNames.tbl_updatesprocname, "This field contains invalid characters.")
			End If
		End If

		If Me.tbl_deletesproc = True Then
			If Me.tbl_deletesprocname.Length = 0 Then
				AddBrokenRule(DBETablesBOFieldNames.tbl_deletesprocname, "This field requires entry.")
			ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(Me.tbl_deletesprocname, "^[A-Z_][A-Z0-9_]*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
				AddBrokenRule(DBETablesBOFieldNames.tbl_deletesprocname, "This field contains invalid characters.")
			End If
		End If

		' A version column is needed only when an enabled procedure uses TimeStamp or
		' VersioningInteger. Example: tbl_updatesproc True, tbl_updateconcurrency TimeStamp and
		' tbl_versioncolumn "" add the rule, but with tbl_updatesproc False the same concurrency
		' setting is ignored.
		If (Me.tbl_updatesproc AndAlso (Me.tbl_updateconcurrency = ConcurrencyTypeOptions.TimeStamp OrElse Me.tbl_updateconcurrency = ConcurrencyTypeOptions.VersioningInteger)) OrElse _
		   (Me.tbl_deletesproc AndAlso (Me.tbl_deleteconcurrency = ConcurrencyTypeOptions.TimeStamp OrElse Me.tbl_deleteconcurrency = ConcurrencyTypeOptions.VersioningInteger)) Then
			If Me.tbl_versioncolumn.Length = 0 Then
				AddBrokenRule(DBETablesBOFieldNames.tbl_versioncolumn, "This field requires entry if using row versioning on either UPDATE or DELETE stored procedures.")
			End If
		End If

	End Sub

	''' <summary>
	''' Fills defaults on a new row. Both sproc flags start False, so the versioning rule cannot
	''' fire on defaults alone, while tbl_name and tbl_filegroup are left for the caller, and the
	''' rules require them.
	''' </summary>
	Private Sub DBETablesBO_SetDefaultValues() Handles Me.SetDefaultValues

		Me.tbl_insertsproc = False
		Me.tbl_updatesproc = False
		' Update and delete start with different concurrency settings, and neither default is
		' TimeStamp or VersioningInteger.
		Me.tbl_updateconcurrency = ConcurrencyTypeOptions.OptimisticAllFields
		Me.tbl_deletesproc = False
		Me.tbl_deleteconcurrency = ConcurrencyTypeOptions.None
		Me.tbl_schema = "dbo"
		' Records the local creation time, not UTC.
		Me.tbl_timestamp = System.DateTime.Now
           Me.tbl_AutoPkIndexGeneration = True

       End Sub

       #End Region

End Class
