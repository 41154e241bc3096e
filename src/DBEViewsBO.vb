''' <summary>
''' DBEViewsBO generated managed extension
''' </summary>
Public Class DBEViewsBO

    Inherits BusinessLayer
    Implements IProfile

#Region " Component Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.new()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.new()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerNonUserCode()> Private Sub InitializeComponent()
        Dim _parentRel As New Business.BusinessParentRelationship
        Dim _requiredFieldList As New Business.RequiredField
        Dim _requiredFieldList1 As New Business.RequiredField
        Dim _requiredFieldList2 As New Business.RequiredField
        _parentRel.ForeignKeyField = New System.String() {"vw_db_pk"}
        _parentRel.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEDatabasesBO"
        _parentRel.ParentPrimaryKeyField = New System.String() {"db_pk"}
        Me.ParentRelationship = _parentRel
        _requiredFieldList.FieldName = "vw_schema"
        _requiredFieldList.FieldType = System.Data.SqlDbType.Text
        _requiredFieldList1.FieldName = "vw_name"
        _requiredFieldList1.FieldType = System.Data.SqlDbType.Text
        _requiredFieldList2.FieldName = "vw_sqltext"
        _requiredFieldList2.FieldType = System.Data.SqlDbType.Text
        Me.RequiredFields.AddRange(New Business.RequiredField() {_requiredFieldList, _requiredFieldList1, _requiredFieldList2})
        MyBase.UpdateConcurrencyType = Data.ConcurrencyTypeOptions.OriginalValues
    End Sub

#End Region

#Region " Public Overloads Properties "
    ''' <summary>
    ''' The required fields collection for this business layer.
    ''' The fields in this collection will be set to Allowed and Required on instantiation.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property

    ''' <summary>
    ''' The relationship to a parent business layer object
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal Value As IBusinessParentRelationship)
            MyBase.ParentRelationship = Value
        End Set
    End Property
#End Region


#Region " Public Overrides Properties "
    ''' <summary>
    ''' Stores all fields for the table in a comma deliminted string.
    ''' </summary>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            ' This list must name the same columns, in the same order, as CreateTableSchema,
            ' AllFieldsList and the field enum.
            Return "[vw_pk],[vw_db_pk],[vw_priority],[vw_schema],[vw_name],[vw_desc],[vw_sqltext],[vw_bindtoschema],[vw_created]"
        End Get
    End Property

    ''' <summary>
    ''' Provides the a proxy for dynamic SQL requests made by this business layer.
    ''' </summary>
    Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    ''' <summary>
    ''' Provides the Primary Key field names found in the TableSchema.
    ''' </summary>
    Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property
    ''' <summary>
    ''' The shared array is returned itself, so a caller that changes an element changes it for
    ''' every instance.
    ''' </summary>
    Private Shared _PrimaryKeyFields() As String = New String() {"vw_pk"}

    ''' <summary>
    ''' Contains the name of the table the BusinessLayer is associated with.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBEViews"
        End Get
    End Property

    ''' <summary>
    ''' Contains the schema of the table the BusinessLayer is associated with.
    ''' </summary>
    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

    ''' <summary>
    ''' Used to create the table schema within the Data Table component.
    ''' </summary>
    Protected Overrides Function CreateTableSchema() As DataColumn()
        Dim _columns() As System.Data.DataColumn = New System.Data.DataColumn() _
        {New System.Data.DataColumn("vw_pk", GetType(System.Int32)), _
        New System.Data.DataColumn("vw_db_pk", GetType(System.Int32)), _
        New System.Data.DataColumn("vw_priority", GetType(System.Int32)), _
        New System.Data.DataColumn("vw_schema", GetType(System.String)), _
        New System.Data.DataColumn("vw_name", GetType(System.String)), _
        New System.Data.DataColumn("vw_desc", GetType(System.String)), _
        New System.Data.DataColumn("vw_sqltext", GetType(System.String)), _
        New System.Data.DataColumn("vw_bindtoschema", GetType(System.Boolean)), _
        New System.Data.DataColumn("vw_created", GetType(System.DateTime))}
        Return _columns
    End Function
#End Region

#Region " Public Enumerators "
    ''' <summary>
    ''' Contains the fields in the associated table on the database.
    ''' </summary>
    Public Enum DBEViewsBOFieldNames
        vw_pk
        vw_db_pk
        vw_priority
        vw_schema
        vw_name
        vw_desc
        vw_sqltext
        vw_bindtoschema
        vw_created
        ''' <summary>
        ''' CUSTOM_FIELD has no column; it appears only in FieldEnums, and FieldDescriptor
        ''' throws for it.
        ''' </summary>
        CUSTOM_FIELD
    End Enum
#End Region

#Region " Public Overridable Functions "
    ''' <summary>
    ''' Adds a business rule indicated the associated Field has not passed a business rule confirmation.
    ''' </summary>
    Protected Sub AddBrokenRule(ByVal Field As DBEViewsBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds a business rule indicated the associated Field has not passed a business rule confirmation.
    ''' </summary>
    Protected Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds a business rule indicated the associated Field has not passed a business rule confirmation.
    ''' </summary>
    ''' <param name="ErrorMessageKey">Looks up the message based on its Message Key in the UI Message Manager (XML Message File).</param>
    Protected Sub AddBrokenRuleByKey(ByVal Field As DBEViewsBOFieldNames, _
     ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Adds a business rule indicated the associated Field has not passed a business rule confirmation.
    ''' </summary>
    ''' <param name="ErrorMessageKey">Looks up the message based on its Message Key in the UI Message Manager (XML Message File).</param>
    Protected Sub AddBrokenRuleByKey(ByVal FieldName As String, _
     ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

#End Region

#Region " MetaData Region "
    ''' <summary>
    ''' Presents a list of fields in the Table Schema by the defined order.
    ''' </summary>
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property
    Private Shared _AllFieldsList As System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' Provides a Collection of Field DB Type to Field Name
    ''' </summary>
    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property
    Private Shared _FieldDbTypes As System.Collections.Generic.Dictionary(Of String, DbType)

    ''' <summary>
    ''' Provides a collection of Fields and their associated Enum
    ''' </summary>
    Public Overrides ReadOnly Property FieldEnums() As Business.BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property
    Private Shared _FieldEnums As Business.BusinessLayerFieldEnumDictionary

    ''' <summary>
    ''' Provides a Collection of Field names and their associated length based on the Field indexer.
    ''' Variable length fields have a value of -1.
    ''' </summary>
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property
    Private Shared _FieldLengths As System.Collections.Generic.Dictionary(Of String, Integer)

    ''' <summary>
    ''' Provides a Collection of Field names and their associated native database types.
    ''' </summary>
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property
    Private Shared _FieldNativeDbTypes As System.Collections.Generic.Dictionary(Of String, Integer)

    ''' <summary>
    ''' Provides the Permission Key raised by the CheckFieldSecurity event
    ''' </summary>
    ''' <remarks>
    ''' PermissionKeys are used to assign a permission value to a field which may differ from the Business Layer Name.
    ''' When a Business Layer name changes, its associated permissions change as well. This behavior prevents the need
    ''' to alter the database records when renaming a business layer.
    ''' </remarks>
    Public Overrides ReadOnly Property FieldPermissionKeys() As Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property
    Private Shared _FieldPermissionKeys As Generic.Dictionary(Of String, String)

#End Region

#Region " Public Fields "
    ''' <summary>
    ''' Primary Key
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("Primary Key"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_pk() As Int32
        Get
            ' Each getter casts the column value directly, so it needs a current row and a
            ' value that is not DBNull.
            Return CType(CurrentRow("vw_pk"), Int32)
        End Get
        Set(ByVal Value As Int32)
            CurrentRow("vw_pk") = Value
        End Set
    End Property

    ''' <summary>
    ''' Foreign Key
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("Foreign Key"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_db_pk() As Int32
        Get
            Return CType(CurrentRow("vw_db_pk"), Int32)
        End Get
        Set(ByVal Value As Int32)
            CurrentRow("vw_db_pk") = Value
        End Set
    End Property

    ''' <summary>
    ''' Contains the deployment priority for the view
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("Contains the deployment priority for the view"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_priority() As Int32
        Get
            Return CType(CurrentRow("vw_priority"), Int32)
        End Get
        Set(ByVal Value As Int32)
            CurrentRow("vw_priority") = Value
        End Set
    End Property

    ''' <summary>
    ''' Schema Name
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("Schema Name"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_schema() As String
        Get
            Return CType(CurrentRow("vw_schema"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("vw_schema") = Value
        End Set
    End Property

    ''' <summary>
    ''' View Name
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("View Name"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_name() As String
        Get
            Return CType(CurrentRow("vw_name"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("vw_name") = Value
        End Set
    End Property

    ''' <summary>
    ''' Description
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("Description"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_desc() As String
        Get
            Return CType(CurrentRow("vw_desc"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("vw_desc") = Value
        End Set
    End Property

    ''' <summary>
    ''' View SQL Code
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("View SQL Code"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_sqltext() As String
        Get
            Return CType(CurrentRow("vw_sqltext"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("vw_sqltext") = Value
        End Set
    End Property

    ''' <summary>
    ''' Bind to Schema
    ''' </summary>
    ''' <remarks>Bind to schema option allows the view to be created with the WITH SCHEMABINDING clause to prevent the underlying tables from being altered without being confirmed first.  Also, it prevents virutal table expansion when the SELECT * syntax is used.  Virutal table expansion occurs when the virutal table fields do not match the underlying tables when a view is defined with the SELECT * syntax</remarks>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("Bind to Schema"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_bindtoschema() As Boolean
        Get
            Return CType(CurrentRow("vw_bindtoschema"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("vw_bindtoschema") = Value
        End Set
    End Property

    ''' <summary>
    ''' Time Stamp
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.DescriptionAttribute("Time Stamp"), _
    System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vw_created() As DateTime
        Get
            Return CType(CurrentRow("vw_created"), DateTime)
        End Get
        Set(ByVal Value As DateTime)
            CurrentRow("vw_created") = Value
        End Set
    End Property

#End Region

#Region " Base Class Interface "

    ''' <summary>
    ''' Returns an instance of the FieldNames Enumerator associated with the business layer
    ''' </summary>
    ''' <returns><c>IEnum</c> containing the enumerator for the business layer.</returns>
    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DBEViewsBO.DBEViewsBOFieldNames)
    End Function

    ''' <summary>
    ''' Packages the CheckFieldSecurity Event parameters in the appropriate Translated Enumerator type
    ''' </summary>
    ''' <remarks>
    ''' This method instantiates a Translated CheckFieldSecurityEventArgs of the appropriate type for the
    ''' business layer field enumerator.
    ''' </remarks>
    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As Security.PermissionInfo) As Business.CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DBEViewsBO.DBEViewsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function


    ''' <summary>
    ''' Raised when calling user code to check for field security
    ''' </summary>
    Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEViewsBO.DBEViewsBOFieldNames))

    ''' <summary>
    ''' Call this method to raise the CheckFieldSecurity Event
    ''' </summary>
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As Business.CheckFieldSecurityEventArgsBase)
        ' The DirectCast relies on CreateNewFieldSecurityEventArgs producing the generic args
        ' type for this enum; any other args type would throw here.
        RaiseEvent CheckFieldSecurity(Me, DirectCast(e, CheckFieldSecurityEventArgs(Of DBEViewsBO.DBEViewsBOFieldNames)))
    End Sub
#End Region

#Region " Shared Constructor "
    Shared Sub New()

        'Define Field Enumerator API Change Dictionary
        _PropertyDescriptors = New PropertyDescriptorDictionary(14)
        ' Every key here must match a field property name and its enum member; GetValue and
        ' SetValue switch on the enum.
        _PropertyDescriptors.Add("vw_pk", New FieldDescriptor(DBEViewsBOFieldNames.vw_pk, GetType(Integer)))
        _PropertyDescriptors.Add("vw_db_pk", New FieldDescriptor(DBEViewsBOFieldNames.vw_db_pk, GetType(Integer)))
        _PropertyDescriptors.Add("vw_priority", New FieldDescriptor(DBEViewsBOFieldNames.vw_priority, GetType(Integer)))
        _PropertyDescriptors.Add("vw_schema", New FieldDescriptor(DBEViewsBOFieldNames.vw_schema, GetType(String)))
        _PropertyDescriptors.Add("vw_name", New FieldDescriptor(DBEViewsBOFieldNames.vw_name, GetType(String)))
        _PropertyDescriptors.Add("vw_desc", New FieldDescriptor(DBEViewsBOFieldNames.vw_desc, GetType(String)))
        _PropertyDescriptors.Add("vw_sqltext", New FieldDescriptor(DBEViewsBOFieldNames.vw_sqltext, GetType(String)))
        _PropertyDescriptors.Add("vw_bindtoschema", New FieldDescriptor(DBEViewsBOFieldNames.vw_bindtoschema, GetType(Boolean)))
        _PropertyDescriptors.Add("vw_created", New FieldDescriptor(DBEViewsBOFieldNames.vw_created, GetType(DateTime)))

        'Define Data Dictionary
        _AllFieldsList = New List(Of String)(9)
        _AllFieldsList.Add("vw_pk")
        _AllFieldsList.Add("vw_db_pk")
        _AllFieldsList.Add("vw_priority")
        _AllFieldsList.Add("vw_schema")
        _AllFieldsList.Add("vw_name")
        _AllFieldsList.Add("vw_desc")
        _AllFieldsList.Add("vw_sqltext")
        _AllFieldsList.Add("vw_bindtoschema")
        _AllFieldsList.Add("vw_created")

        _FieldDbTypes = New Collections.Generic.Dictionary(Of String, DbType)(9)
        _FieldDbTypes.Add("vw_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("vw_db_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("vw_priority", System.Data.DbType.Int32)
        _FieldDbTypes.Add("vw_schema", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("vw_name", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("vw_desc", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("vw_sqltext", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("vw_bindtoschema", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("vw_created", System.Data.DbType.DateTime)

        ' This dictionary holds ten entries, where the others hold nine, because it also maps
        ' CUSTOM_FIELD.
        _FieldEnums = New BusinessLayerFieldEnumDictionary(10)
        _FieldEnums.Add("vw_pk", DBEViewsBOFieldNames.vw_pk)
        _FieldEnums.Add("vw_db_pk", DBEViewsBOFieldNames.vw_db_pk)
        _FieldEnums.Add("vw_priority", DBEViewsBOFieldNames.vw_priority)
        _FieldEnums.Add("vw_schema", DBEViewsBOFieldNames.vw_schema)
        _FieldEnums.Add("vw_name", DBEViewsBOFieldNames.vw_name)
        _FieldEnums.Add("vw_desc", DBEViewsBOFieldNames.vw_desc)
        _FieldEnums.Add("vw_sqltext", DBEViewsBOFieldNames.vw_sqltext)
        _FieldEnums.Add("vw_bindtoschema", DBEViewsBOFieldNames.vw_bindtoschema)
        _FieldEnums.Add("vw_created", DBEViewsBOFieldNames.vw_created)
        _FieldEnums.Add("CUSTOM_FIELD", DBEViewsBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Collections.Generic.Dictionary(Of String, Integer)(9)
        _FieldLengths.Add("vw_pk", 4)
        _FieldLengths.Add("vw_db_pk", 4)
        _FieldLengths.Add("vw_priority", 4)
        _FieldLengths.Add("vw_schema", 256)
        _FieldLengths.Add("vw_name", 255)
        ' -1 marks a variable-length field, as described for FieldLengths.
        _FieldLengths.Add("vw_desc", -1)
        _FieldLengths.Add("vw_sqltext", -1)
        _FieldLengths.Add("vw_bindtoschema", 1)
        _FieldLengths.Add("vw_created", 8)

        _FieldNativeDbTypes = New Collections.Generic.Dictionary(Of String, Integer)(9)
        _FieldNativeDbTypes.Add("vw_pk", System.Data.SqlDbType.Int)
        _FieldNativeDbTypes.Add("vw_db_pk", System.Data.SqlDbType.Int)
        _FieldNativeDbTypes.Add("vw_priority", System.Data.SqlDbType.Int)
        _FieldNativeDbTypes.Add("vw_schema", System.Data.SqlDbType.VarChar)
        _FieldNativeDbTypes.Add("vw_name", System.Data.SqlDbType.VarChar)
        _FieldNativeDbTypes.Add("vw_desc", System.Data.SqlDbType.VarChar)
        _FieldNativeDbTypes.Add("vw_sqltext", System.Data.SqlDbType.VarChar)
        _FieldNativeDbTypes.Add("vw_bindtoschema", System.Data.SqlDbType.Bit)
        _FieldNativeDbTypes.Add("vw_created", System.Data.SqlDbType.DateTime)

        ' No permission keys are added, so no field has its own key in this dictionary.
        _FieldPermissionKeys = New Collections.Generic.Dictionary(Of String, String)(9)

    End Sub
#End Region

#Region " Property Descriptors "
    ''' <summary>
    ''' Determines whether custom Property Descriptors have been evaluated in the
    ''' shared constructor.
    ''' </summary>
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            ' The flag is shared, so only the very first read in the process returns False;
            ' every later read, from any instance, returns True.
            Dim _result As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return _result
        End Get
    End Property
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False

    ''' <summary>
    ''' Dynamically defines Property Descriptors found on the BusinessLayer.
    ''' </summary>
    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property
    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary

    ''' <summary>
    ''' Defines the parameters for each field property.
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEViewsBO.DBEViewsBOFieldNames)
        Private Shared _ComponentType As Type = GetType(DBEViewsBO)

        Public Sub New(ByVal [field] As DBEViewsBOFieldNames, ByVal fieldType As Type)
            MyBase.New([field], fieldType)
        End Sub

        ''' <summary>
        ''' Returns the value associated with the defined Field when binding to
        ''' a DataGridColumn object.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' A component that is not a DBEViewsBO fails the DirectCast and throws.
            Select Case MyBase.Field
                Case DBEViewsBOFieldNames.vw_pk
                    Return DirectCast(component, DBEViewsBO).vw_pk
                Case DBEViewsBOFieldNames.vw_db_pk
                    Return DirectCast(component, DBEViewsBO).vw_db_pk
                Case DBEViewsBOFieldNames.vw_priority
                    Return DirectCast(component, DBEViewsBO).vw_priority
                Case DBEViewsBOFieldNames.vw_schema
                    Return DirectCast(component, DBEViewsBO).vw_schema
                Case DBEViewsBOFieldNames.vw_name
                    Return DirectCast(component, DBEViewsBO).vw_name
                Case DBEViewsBOFieldNames.vw_desc
                    Return DirectCast(component, DBEViewsBO).vw_desc
                Case DBEViewsBOFieldNames.vw_sqltext
                    Return DirectCast(component, DBEViewsBO).vw_sqltext
                Case DBEViewsBOFieldNames.vw_bindtoschema
                    Return DirectCast(component, DBEViewsBO).vw_bindtoschema
                Case DBEViewsBOFieldNames.vw_created
                    Return DirectCast(component, DBEViewsBO).vw_created
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        ''' <summary>
        ''' Sets field values when provided by a DataGridColumn object
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The CType calls need a value that converts to the field's type; anything else
            ' throws before the row is touched.
            Select Case MyBase.Field
                Case DBEViewsBOFieldNames.vw_pk
                    DirectCast(component, DBEViewsBO).vw_pk = CType(value, Int32)
                Case DBEViewsBOFieldNames.vw_db_pk
                    DirectCast(component, DBEViewsBO).vw_db_pk = CType(value, Int32)
                Case DBEViewsBOFieldNames.vw_priority
                    DirectCast(component, DBEViewsBO).vw_priority = CType(value, Int32)
                Case DBEViewsBOFieldNames.vw_schema
                    DirectCast(component, DBEViewsBO).vw_schema = CType(value, String)
                Case DBEViewsBOFieldNames.vw_name
                    DirectCast(component, DBEViewsBO).vw_name = CType(value, String)
                Case DBEViewsBOFieldNames.vw_desc
                    DirectCast(component, DBEViewsBO).vw_desc = CType(value, String)
                Case DBEViewsBOFieldNames.vw_sqltext
                    DirectCast(component, DBEViewsBO).vw_sqltext = CType(value, String)
                Case DBEViewsBOFieldNames.vw_bindtoschema
                    DirectCast(component, DBEViewsBO).vw_bindtoschema = CType(value, Boolean)
                Case DBEViewsBOFieldNames.vw_created
                    DirectCast(component, DBEViewsBO).vw_created = CType(value, DateTime)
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

    ''' <summary>
    ''' Returns all views of the databases in the given profile.
    ''' </summary>
    Public Sub GetAllByProfilePK(ByVal ProfilePK As Int32) Implements IProfile.GetAllByProfilePK
        ' Rows come only through the joins, so a view whose database row or profile row is
        ' missing is not returned. The sort is by priority only, so views with the same
        ' priority come back in no defined order.
        FillDataTable("SELECT dbeviews.* FROM dbeviews,dbedatabases, dbeprofile WHERE vw_db_pk = DBEDatabases.db_pk " & _
                      "AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = " & ProfilePK.ToString & _
                      " ORDER BY vw_priority")
    End Sub

    ''' <summary>
    ''' Returns all views of the given database.
    ''' </summary>
    Public Sub GetAll(ByVal DatabasePK As Int32)
        ' Schema and then name break ties within a priority, so the order is repeatable for
        ' views that share a priority.
        FillDataTable("Select * from DBEViews WHERE vw_db_pk=" & DatabasePK.ToString & _
                      " ORDER BY vw_priority, vw_schema, vw_name")
    End Sub

    Public Function GetViewName(ByVal ViewPK As Int32) As String
        Return CType(ExecuteScalar("SELECT vw_name FROM DBEViews WHERE vw_pk = " & ViewPK.ToString), String)
    End Function

    Public Function GetViewParentPK(ByVal ViewPK As Int32) As Integer
        Return CType(ExecuteScalar("SELECT vw_db_pk FROM DBEViews WHERE vw_pk = " & ViewPK.ToString), Integer)
    End Function

    ''' <summary>
    ''' Used to validate if the same view name is associated with objects in other operations.
    ''' </summary>
    ''' <param name="DatabasePK">Contains the primary key of the database the view resides</param>
    ''' <param name="ViewName">Contains the corresponding view name</param>
    ''' <returns>The number of occurances of the view across other operations</returns>
    Public Function GetViewNameCount(ByVal DatabasePK As Integer, ByVal ViewName As String) As Int32
        Dim _Cmd As New SqlClient.SqlCommand
        Dim _CurrRowPK As Int32
        ' With no rows loaded there is no current vw_pk to read, so -1 is compared against
        ' instead; only rows whose key is -1 are then left out of the count.
        If Count = 0 Then
            _CurrRowPK = -1
        Else
            _CurrRowPK = Me.vw_pk
        End If
        With _Cmd
            ' Leaving out the current row's own key keeps a saved view from counting itself as
            ' a duplicate when it is checked again on a later save.
            .CommandText = "SELECT Count(*) FROM DBEViews WHERE vw_pk != @vw_pk"
            ' vw_db_pk comes from the DatabasePK argument and not from the current row, so a
            ' caller can check a name against any database.
            .CommandText += " AND vw_name=@vw_name AND vw_db_pk=@vw_db_pk"
            .Parameters.Add(New SqlClient.SqlParameter("@vw_pk", System.Data.SqlDbType.Int))
            .Parameters.Add(New SqlClient.SqlParameter("@vw_db_pk", System.Data.SqlDbType.Int))
            ' The name goes in as a parameter value, so quotes or brackets in a view name
            ' reach the server as data and not as SQL text.
            .Parameters.Add(New SqlClient.SqlParameter("@vw_name", System.Data.SqlDbType.VarChar))
            .Parameters("@vw_pk").Value = _CurrRowPK
            .Parameters("@vw_db_pk").Value = DatabasePK
            .Parameters("@vw_name").Value = ViewName
        End With
        Return CType(ExecuteScalar(_Cmd), Int32)
    End Function

    ''' <summary>
    ''' Both rules run on every check, so one name can collect both broken rules at once.
    ''' </summary>
    Private Sub DBEViewsBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow
        'Check Name Usage in the target operation
        If GetViewNameCount(Me.vw_db_pk, Me.vw_name) > 0 Then
            Me.AddBrokenRule(DBEViewsBOFieldNames.vw_name, "A view with this name already exists within the database.")
        End If

        'Check Name Syntax
        If Text.RegularExpressions.Regex.IsMatch(Me.vw_name, "^[A-Z_][A-Z0-9_]*$", Text.RegularExpressions.RegexOptions.IgnoreCase) = False Then
            Me.AddBrokenRule(DBEViewsBOFieldNames.vw_name, "The view name cannot contain spaces or begin with a numeric value.")
        End If

    End Sub

    ''' <summary>
    ''' These defaults apply to new rows. A priority of 10 places a new view at 10 in the
    ''' vw_priority order that both loaders sort by.
    ''' </summary>
    Private Sub DBEViewsBO_SetDefaultValues() Handles Me.SetDefaultValues
        Me.vw_bindtoschema = False
        Me.vw_schema = "dbo"
        ' Date.Now is local machine time.
        Me.vw_created = Date.Now
        Me.vw_priority = 10
    End Sub

    ''' <summary>
    ''' Retreives the tables listed after the FROM clause of the SQL query
    ''' </summary>
    ''' <returns>Collection of table names</returns>
    Public Function GetTablesInView() As Collections.Specialized.StringCollection
        Dim _Table As New Collections.Specialized.StringCollection
        Dim _Matches As Text.RegularExpressions.MatchCollection

        'Provide table detection based on JOIN syntax first, followed by trapping for non-JOIN syntax
        If Me.vw_sqltext.ToUpper.Contains(" JOIN") = True Then
            ' This character set has no space, so only a table name that runs straight up to
            ' the join keyword is captured. "FROM dbo.A a INNER JOIN" yields nothing for the
            ' FROM side, because the alias sits in between.
            _Matches = Text.RegularExpressions.Regex.Matches(Me.vw_sqltext, "(?<=FROM[ \n\r\t]+)([A-Z0-9_\]\[,.\r\n\t]+?)(?=[ \r\n\t]+(?:INNER|OUTER|LEFT|RIGHT|FULL))", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.Singleline)
            Me.AddMatchesToCollection(_Table, _Matches)
            ' Each joined table is read up to " ON". Example: "FROM dbo.A INNER JOIN dbo.B ON
            ' ..." yields "dbo.A" from the previous match and "dbo.B" from this one.
            _Matches = Text.RegularExpressions.Regex.Matches(Me.vw_sqltext, "(?<=JOIN[ \n\r\t]+)([A-Z0-9_\]\[,.\r\n\t]+?)(?=[ \r\n\t]+ON)", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.Singleline)
            Me.AddMatchesToCollection(_Table, _Matches)
        Else
            ' Here the set includes spaces, so a comma list is read whole. "FROM dbo.A, dbo.B
            ' WHERE" captures "dbo.A, dbo.B"; the split below gives "dbo.A" and " dbo.B" with
            ' its leading space kept.
            _Matches = Text.RegularExpressions.Regex.Matches(Me.vw_sqltext, "(?<=FROM[ \n\r\t]+)([A-Z0-9_\]\[,. \r\n\t]+?)(?=[ \r\n\t]+(?:WHERE|HAVING|ORDER BY|GROUP BY))", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.Singleline)
            If _Matches.Count = 0 Then
                ' This fallback covers a FROM list that runs to the end of the text with no
                ' WHERE, HAVING, ORDER BY or GROUP BY after it. The \b keeps a word that
                ' merely ends in FROM from starting the match.
                _Matches = Text.RegularExpressions.Regex.Matches(Me.vw_sqltext, "(?<=\bFROM[ \r\n\t]+)([A-Z0-9_\]\[,. \r\n\t]+)", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.Singleline)
            End If
            ' Only the first match is used, so in this branch a second FROM later in the text
            ' adds no tables.
            If _Matches.Count > 0 Then
                If _Matches(0).Captures.Count > 0 Then
                    _Table.AddRange(_Matches(0).Captures(0).Value.Split(","c))
                End If
            End If
        End If

        Return _Table
    End Function

    ''' <summary>
    ''' Determines if a given word is a SELECT statement keyword.
    ''' </summary>
    ''' <param name="Word">Contains the word to evaluate.</param>
    ''' <returns>True if the word is a SELECT statement keyword; False otherwise.</returns>
    Private Function IsSELECTStatementKeyWord(ByVal Word As String) As Boolean
        'Check each keyword of the SELECT statement for a starting point
        Dim _IsKeyWord As Boolean = False

        ' The matching is ordinal and ignores case, so "distinct" and "Distinct" both count.
        ' Only these five words are treated as keywords.
        If Word.Equals("DISTINCT", StringComparison.OrdinalIgnoreCase) = True Then
            _IsKeyWord = True
        ElseIf Word.Equals("TOP", StringComparison.OrdinalIgnoreCase) = True Then
            _IsKeyWord = True
        ElseIf Word.Equals("PERCENT", StringComparison.OrdinalIgnoreCase) = True Then
            _IsKeyWord = True
        ElseIf Word.Equals("WITH", StringComparison.OrdinalIgnoreCase) = True Then
            _IsKeyWord = True
        ElseIf Word.Equals("ALL", StringComparison.OrdinalIgnoreCase) = True Then
            _IsKeyWord = True
        End If

        Return _IsKeyWord
    End Function

    ''' <summary>
    ''' Determines the starting statement for evaluating the field(s) between the SELECT statement and FROM clause
    ''' </summary>
    ''' <returns>The starting statement for evaluating the fields in the SQL command (Ex: SELECT or SELECT DISTINCT)</returns>
    Private Function GetStartingStatement() As String
        ' With no keyword after SELECT, the fields are read straight after SELECT itself.
        Dim _Start As String = "SELECT"
        Dim _Matches As Text.RegularExpressions.MatchCollection
        Dim _Keywords As New Collections.Specialized.StringCollection

        'The Starting Statement is either SELECT or the first keyword defined after the SELECT statement


        'Isolate the field(s) between the SELECT statement and the FROM clause
        'This step is important, since the field(s) after the SELECT statement
        ' can be confused as additional fields in the view to parse for.
        'Example being: SELECT DISTINCT InstrumentPK, InstrumentName
        '               FROM ....
        ' DISTINCT would be deemed are additional field
        'The FROM clause is mandatory when a SELECT statement is used, so it is used as our termination point
        'ONE CONCERN: If the FROM clause's definition is default and it is preceeded by additional characters,
        '             this operation could break.  (Ex: SELECT ... USE [TheInstanceName].[TheDBName].FROM )
        'I removed the above concern by adding [ \n\r\t] to the (?=[ \n\r\t]FROM) assertion

        _Matches = Text.RegularExpressions.Regex.Matches(Me.vw_sqltext, "(?<=SELECT[ \n\r\t]+)([A-Z0-9,.* _\r\n\t]+)(?=[ \r\n\t]FROM)", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.Singleline)

        'Get the string between SELECT and the FROM in to a collection. Split based on spaces
        If _Matches.Count > 0 Then
            ' Only spaces separate the tokens, so a keyword followed by a line break or tab
            ' stays joined to the next word and is not recognised as a keyword.
            _Keywords.AddRange(_Matches(0).Captures(0).Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
        End If

        'If a keyword is identified, use it as our starting point for parsing for fields
        Dim _Word As String
        Dim _Index As Integer
        ' The loop does not stop at the first keyword, so the last keyword found wins.
        ' Example: "SELECT DISTINCT TOP 10 Name, Id FROM" splits into DISTINCT, TOP, 10,
        ' "Name,", Id; the start becomes "DISTINCT", then "TOP 10".
        For _Index = 0 To _Keywords.Count - 1
            _Word = _Keywords(_Index)
            If Me.IsSELECTStatementKeyWord(_Word) = True Then
                _Start = _Word
                'If we identified TOP add the word after it
                If _Word.Equals("TOP", StringComparison.OrdinalIgnoreCase) = True AndAlso _Index + 2 <= _Keywords.Count Then
                    _Start += " " + _Keywords(_Index + 1)
                End If
            End If
        Next

        Return _Start
    End Function

    ''' <summary>
    ''' Determines if the view can be created with schema binding.  This requires that the fields are defined for the view and the views are schema qualified.
    ''' </summary>
    ''' <returns>True if the view can be built with schema binding; false otherwise.</returns>
    Public Function IsValidForSchemaBinding() As Boolean
        ' The view qualifies only when it has at least one field, no field named "All Fields",
        ' at least one table, and every table name contains a dot. "dbo.Orders" and
        ' "[dbo].[Orders]" pass; "Orders" fails.
        Dim _isValid As Boolean = True
        Dim _current As Integer = 0
        Dim _Fields As List(Of ViewFieldDefinition) = Me.GetFieldsInView
        'Verify Fields
        For Each _field In _Fields
            _current += 1
            If _field.FieldName.Equals("All Fields", StringComparison.OrdinalIgnoreCase) = True Then
                _isValid = False
                Exit For
            End If
        Next
        ' An empty field list also fails, for instance when the SELECT text did not match the
        ' field pattern at all.
        If _current = 0 Then
            'No fields defined
            _isValid = False
        End If

        'Verify that all tables are schema qualified if the current fields check was valid
        If _isValid = True Then
            _current = 0
            Dim _Tables As Collections.Specialized.StringCollection = Me.GetTablesInView
            For Each _table In _Tables
                _current += 1
                If _table.Contains(".") = False Then
                    _isValid = False
                    Exit For
                End If
            Next
            ' No parsed tables counts as invalid, in the same way as no fields.
            If _current = 0 Then
                'No tables defined
                _isValid = False
            End If
        End If

        Return _isValid
    End Function

    ''' <summary>
    ''' Parses the SQL View text and returns a collection of Table and Column Names
    ''' </summary>
    ''' <returns>List of Table And Column Names</returns>
    Public Function GetFieldsInView() As List(Of ViewFieldDefinition)
        Dim _csvString As String
        Dim _Tables As Collections.Specialized.StringCollection
        Dim _mCaptures As Text.RegularExpressions.CaptureCollection
        Dim _mCap As Text.RegularExpressions.Capture
        Dim _mCol As Text.RegularExpressions.MatchCollection
        Dim _mGrp As Text.RegularExpressions.Match
        Dim _vf As ViewFieldDefinition
        Dim _Fields As New List(Of ViewFieldDefinition)

        ' Tables are read first so that a field with no table can be given one when the view
        ' uses exactly one table.
        _Tables = GetTablesInView()

        'Bug 587
        'Changes made to allow the distinct operator to be used in the view when selecting fields.
        _mCol = Text.RegularExpressions.Regex.Matches(Me.vw_sqltext, "(?<=" + Me.GetStartingStatement + "[ \n\r\t]+)([A-Z0-9,.* _\r\n\t]+)(?=[ \r\n\t]FROM)", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.Singleline)

        For Each _mGrp In _mCol
            'get the captures between SELECT and FROM
            _mCaptures = _mGrp.Captures
            For Each _mCap In _mCaptures
                'split based on commas
                For Each _csvString In _mCap.Value.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    'create view field
                    _vf = New ViewFieldDefinition(_csvString.Trim(), Me.vw_db_pk)
                    ' A field is only given a table when exactly one table was found. With two
                    ' or more tables the field keeps "Unknown", because it cannot be tied to
                    ' either of them.
                    If _vf.TableName.Equals("Unknown", StringComparison.OrdinalIgnoreCase) AndAlso _Tables.Count = 1 Then
                        _vf.TableName = _Tables(0)
                    End If
                    _Fields.Add(_vf)
                Next
            Next
        Next

        Return _Fields
    End Function

    ''' <summary>
    ''' Converts RegEx Matches to the StringCollection 
    ''' </summary>
    Private Sub AddMatchesToCollection(ByRef Strings As Collections.Specialized.StringCollection, _
     ByVal Matches As Text.RegularExpressions.MatchCollection)
        Dim _MT As Text.RegularExpressions.Match
        Dim _MC As Text.RegularExpressions.Capture

        For Each _MT In Matches
            For Each _MC In _MT.Captures
                Strings.Add(_MC.Value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Retrieves the view information and creates a datatable containing the field and table names.
    ''' </summary>
    ''' <param name="ViewPK">Contains the primary key of the target view.</param>
    Public Sub FillWithFieldsAndTables(ByVal ViewPK As Int32)
        ' The result table has one row per parsed field, and each row repeats the view's key
        ' and created time.
        Dim _dt As New System.Data.DataTable("ViewFields")
        _dt.Columns.Add("vw_pk", GetType(System.Int32))
        _dt.Columns.Add("vw_fieldname", GetType(System.String))
        _dt.Columns.Add("vw_tablename", GetType(System.String))
        _dt.Columns.Add("vw_created", GetType(DateTime))

        ' The view row must be loaded first, because GetFieldsInView and GetTablesInView read
        ' vw_sqltext from the current row. When the key is not found, Count is 0 and the empty
        ' table is still copied in below.
        MyBase.FillByPrimaryKey(ViewPK)

        Dim _vf As ViewFieldDefinition
        Dim _dr As System.Data.DataRow

        If Me.Count > 0 Then
            'Obtain a collection of view fields via the GetFieldsInView method
            For Each _vf In Me.GetFieldsInView
                _dr = _dt.NewRow
                'populate data as indicated by the datatable
                _dr("vw_pk") = Me.vw_pk
                _dr("vw_fieldname") = _vf.FieldName
                _dr("vw_tablename") = _vf.TableName
                _dr("vw_created") = Me.vw_created
                _dt.Rows.Add(_dr)
            Next
        End If

        'Sort by Table then Field
        _dt.DefaultView.Sort = "vw_tablename,vw_fieldname"

        'Copy the data and dispose
        CopyDataFrom(_dt, BusinessCloneDataType.CloneSchema)
        ' _dt is disposed only after CopyDataFrom has run, because the copy reads from it.
        _dt.Dispose()
    End Sub

End Class
