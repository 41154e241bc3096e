Option Strict On
Option Explicit On

#Region " Imports "
Imports VelmeNex.StrataFrame
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.Security
Imports VelmeNex.StrataFrame.UI.Windows
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports System.ComponentModel
#End Region


Public Class DBERelationshipsBO
    Inherits VelmeNex.StrataFrame.Business.BusinessLayer
    Implements IProfile

    Private components As IContainer

    #Region " Constructors "

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'Required for Windows.Forms Class Composition Designer support
        InitializeComponent()

    End Sub

    <DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As IContainer)
        MyBase.New()
        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is only disposed when disposing is True, that is, from Dispose() and not from
        ' a finalizer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        'Initialize the parent relationship object
            Dim ParentRelationship As New VelmeNex.StrataFrame.Business.BusinessParentRelationship()
            Dim RequiredField_1 As New VelmeNex.StrataFrame.Business.RequiredField()
            Dim RequiredField_2 As New VelmeNex.StrataFrame.Business.RequiredField()
            Dim RequiredField_3 As New VelmeNex.StrataFrame.Business.RequiredField()
            Dim RequiredField_4 As New VelmeNex.StrataFrame.Business.RequiredField()
            ParentRelationship.ForeignKeyField = New String() {"rl_tbl_pk"}
            ParentRelationship.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBETablesBO"
            ParentRelationship.ParentPrimaryKeyField = New String() {"tbl_pk"}
            Me.ParentRelationship = ParentRelationship
            RequiredField_1.FieldName = "rl_name"
            RequiredField_1.FieldType = System.Data.SqlDbType.Text
            RequiredField_2.FieldName = "rl_PrimaryKeyField"
            RequiredField_2.FieldType = System.Data.SqlDbType.Int
            RequiredField_3.FieldName = "rl_ForeignKeyTable"
            RequiredField_3.FieldType = System.Data.SqlDbType.Int
            RequiredField_4.FieldName = "rl_ForeignKeyField"
            RequiredField_4.FieldType = System.Data.SqlDbType.Int
            Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {RequiredField_1, RequiredField_2, RequiredField_3, RequiredField_4})
            Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.[Default]
    End Sub

#End Region

    ''' <summary>
    ''' Gets or sets the required fields.
    ''' </summary>
    ''' <value>The required fields.</value>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal value As RequiredFieldsCollection)
            MyBase.RequiredFields = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the parent table relationship.
    ''' </summary>
    ''' <value>The parent table relationship.</value>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As VelmeNex.StrataFrame.Business.IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal value As VelmeNex.StrataFrame.Business.IBusinessParentRelationship)
            MyBase.ParentRelationship = value
        End Set
    End Property

    ''' <summary>
    ''' Returns all fields from the table enclosed in square brackets.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            ' Listing the columns, each in brackets, gives the exact set and order of fields that
            ' are read; it has to stay in step with CreateTableSchema.
            Return "[rl_pk],[rl_tbl_pk],[rl_name],[rl_desc],[rl_PrimaryKeyTable],[rl_PrimaryKeyField],[rl_ForeignKeyTable],[rl_ForeignKeyField],[rl_EnforceInsertsUpdates],[rl_CascadeUpdates],[rl_CascadeDeletes],[rl_enforcereplication],[rl_checkexistingdata],[rl_timestamp]"
        End Get
    End Property

    ''' <summary>
    ''' Gets the name of the current database (catalog) that the table object is connected to.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    ''' <summary>
    ''' Shared array returned as is by PrimaryKeyFields, so changing its contents affects every
    ''' instance.
    ''' </summary>
    Private Shared _PrimaryKeyFields() As String = {"rl_pk"}
    ''' <summary>
    ''' Returns the names of the columns that comprise the primary key for the table.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

    ''' <summary>
    ''' Gets the name of the database table that the business object encapsulates.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBERelationships"
        End Get
    End Property

    ''' <summary>
    ''' Gets the name of the schema that owns the database table that the business object encapsulates.
    ''' </summary>
    ''' <value>The name of the schema that owns the database table.</value>
    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

    ''' <summary>
    ''' Creates the table schema by adding columns to the DataTable object.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        ' VB arrays are declared by upper bound, so 13 gives 14 columns, indexes 0 through 13.
        Dim DataColumns(13) As System.Data.DataColumn
        ' Column order here matches AllFieldNames, the field-name enum and the shared lists in the
        ' Shared constructor; a new field has to be added to all of them in the same position.
        DataColumns(0) = New System.Data.DataColumn("rl_pk", System.Type.GetType("System.Int32"))
        DataColumns(1) = New System.Data.DataColumn("rl_tbl_pk", System.Type.GetType("System.Int32"))
        DataColumns(2) = New System.Data.DataColumn("rl_name", System.Type.GetType("System.String"))
        DataColumns(3) = New System.Data.DataColumn("rl_desc", System.Type.GetType("System.String"))
        DataColumns(4) = New System.Data.DataColumn("rl_PrimaryKeyTable", System.Type.GetType("System.Int32"))
        DataColumns(5) = New System.Data.DataColumn("rl_PrimaryKeyField", System.Type.GetType("System.Int32"))
        DataColumns(6) = New System.Data.DataColumn("rl_ForeignKeyTable", System.Type.GetType("System.Int32"))
        DataColumns(7) = New System.Data.DataColumn("rl_ForeignKeyField", System.Type.GetType("System.Int32"))
        DataColumns(8) = New System.Data.DataColumn("rl_EnforceInsertsUpdates", System.Type.GetType("System.Boolean"))
        DataColumns(9) = New System.Data.DataColumn("rl_CascadeUpdates", System.Type.GetType("System.Int32"))
        DataColumns(10) = New System.Data.DataColumn("rl_CascadeDeletes", System.Type.GetType("System.Int32"))
        DataColumns(11) = New System.Data.DataColumn("rl_enforcereplication", System.Type.GetType("System.Boolean"))
        DataColumns(12) = New System.Data.DataColumn("rl_checkexistingdata", System.Type.GetType("System.Boolean"))
        DataColumns(13) = New System.Data.DataColumn("rl_timestamp", System.Type.GetType("System.DateTime"))
        Return DataColumns
    End Function

    ''' <summary>
    ''' Enumeration that names of the DBERelationshipsBO fields.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DBERelationshipsBOFieldNames
        ''' <summary>
        ''' Enum order matches the column order in CreateTableSchema.
        ''' </summary>
        rl_pk
        rl_tbl_pk
        rl_name
        rl_desc
        rl_PrimaryKeyTable
        rl_PrimaryKeyField
        rl_ForeignKeyTable
        rl_ForeignKeyField
        rl_EnforceInsertsUpdates
        rl_CascadeUpdates
        rl_CascadeDeletes
        rl_enforcereplication
        rl_checkexistingdata
        rl_timestamp
        ''' <summary>
        ''' CUSTOM_FIELD has no column behind it; it is why FieldEnums holds 15 entries while the
        ''' other field lists hold 14.
        ''' </summary>
        [CUSTOM_FIELD]
    End Enum

    ''' <summary>
    ''' Adds a Broken Rule associated with a specific field to the Broken Rules collection.
    ''' </summary>
    ''' <param name="Field">The DBERelationshipsBOFieldNames that identifies the field.</param>
    ''' <param name="ErrorMessage">The error message text.</param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBERelationshipsBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule associated with a specific field to the Broken Rules collection.
    ''' </summary>
    ''' <param name="FieldName">The name of the field.</param>
    ''' <param name="ErrorMessage">The error message text.</param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule associated with a specific field to the Broken Rules collection.
    ''' </summary>
    ''' <param name="Field">The DBERelationshipsBOFieldNames that identifies the field.</param>
    ''' <param name="ErrorMessageKey">The error message key.</param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBERelationshipsBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule associated with a specific field to the Broken Rules collection.
    ''' </summary>
    ''' <param name="FieldName">The name of the field.</param>
    ''' <param name="ErrorMessageKey">The error message key.</param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

    Private Shared _AllFieldsList As System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' Returns a list of all of the business layer object's fields.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    Private Shared _FieldDbTypes As Generic.Dictionary(Of String, System.Data.DbType)

    ''' <summary>
    ''' The field DbType dictionary.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property FieldDbTypes() As Generic.Dictionary(Of String, System.Data.DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property

    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary

    ''' <summary>
    ''' The field enumeratios dictionary.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property

    Private Shared _FieldLengths As Generic.Dictionary(Of String, Integer)

    ''' <summary>
    ''' The field length dictionary.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property FieldLengths() As Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property

    Private Shared _FieldNativeDbTypes As Generic.Dictionary(Of String, Integer)

    ''' <summary>
    ''' The field native DbType dictionary.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property FieldNativeDbTypes() As Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    Private Shared _FieldPermissionKeys As Generic.Dictionary(Of String, String)

    ''' <summary>
    ''' The field permission keys dictionary.
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property FieldPermissionKeys() As Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

#Region " Business Layer Strongly-typed Field Accessors "

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Primary Key")> _
Public Property rl_pk() As Integer
        Get
            ' The getter casts straight from the row, so a DBNull value raises
            ' InvalidCastException; it relies on the column being non-null, as "Allow DB Null -
            ' False" states.
            Return CType(Me.CurrentRow("rl_pk"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_pk") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Foreign Key")> _
Public Property rl_tbl_pk() As Integer
        Get
            Return CType(Me.CurrentRow("rl_tbl_pk"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_tbl_pk") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 100
    '''   Native SQL DbType - varchar - System.Data.DbType.AnsiString
    '''   SQL DbType - varchar - System.Data.SqlDbType.VarChar
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Relationship Name")> _
Public Property rl_name() As String
        Get
            ' A DBNull name raises InvalidCastException here, and the rule check reads this
            ' property, so a new row needs rl_name set before rules are checked.
            Return CType(Me.CurrentRow("rl_name"), String)
        End Get
        Set(ByVal value As String)
            Me.CurrentRow("rl_name") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - Max
    '''   Native SQL DbType - varchar - System.Data.DbType.AnsiString
    '''   SQL DbType - varchar - System.Data.SqlDbType.VarChar
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Description")> _
Public Property rl_desc() As String
        Get
            Return CType(Me.CurrentRow("rl_desc"), String)
        End Get
        Set(ByVal value As String)
            Me.CurrentRow("rl_desc") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Primary Key Table")> _
Public Property rl_PrimaryKeyTable() As Integer
        Get
            Return CType(Me.CurrentRow("rl_PrimaryKeyTable"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_PrimaryKeyTable") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Primary Key FIeld")> _
Public Property rl_PrimaryKeyField() As Integer
        Get
            Return CType(Me.CurrentRow("rl_PrimaryKeyField"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_PrimaryKeyField") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Foreign Key Table")> _
Public Property rl_ForeignKeyTable() As Integer
        Get
            Return CType(Me.CurrentRow("rl_ForeignKeyTable"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_ForeignKeyTable") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Foreign Key Field")> _
Public Property rl_ForeignKeyField() As Integer
        Get
            Return CType(Me.CurrentRow("rl_ForeignKeyField"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_ForeignKeyField") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 1
    '''   Native SQL DbType - bit - System.Data.DbType.Boolean
    '''   SQL DbType - bit - System.Data.SqlDbType.Bit
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Enforce Inserts / Updates")> _
Public Property rl_EnforceInsertsUpdates() As Boolean
        Get
            Return CType(Me.CurrentRow("rl_EnforceInsertsUpdates"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.CurrentRow("rl_EnforceInsertsUpdates") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Cascade Updates")> _
Public Property rl_CascadeUpdates() As Integer
        Get
            Return CType(Me.CurrentRow("rl_CascadeUpdates"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_CascadeUpdates") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 4
    '''   Native SQL DbType - int - System.Data.DbType.Int32
    '''   SQL DbType - int - System.Data.SqlDbType.Int
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Cascade Deletes")> _
Public Property rl_CascadeDeletes() As Integer
        Get
            Return CType(Me.CurrentRow("rl_CascadeDeletes"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me.CurrentRow("rl_CascadeDeletes") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 1
    '''   Native SQL DbType - bit - System.Data.DbType.Boolean
    '''   SQL DbType - bit - System.Data.SqlDbType.Bit
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Enforce Replication")> _
Public Property rl_enforcereplication() As Boolean
        Get
            Return CType(Me.CurrentRow("rl_enforcereplication"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.CurrentRow("rl_enforcereplication") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 1
    '''   Native SQL DbType - bit - System.Data.DbType.Boolean
    '''   SQL DbType - bit - System.Data.SqlDbType.Bit
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Check Existing Data")> _
Public Property rl_checkexistingdata() As Boolean
        Get
            Return CType(Me.CurrentRow("rl_checkexistingdata"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.CurrentRow("rl_checkexistingdata") = value
        End Set
    End Property

    ''' <summary>
    '''   Field Length  - 8
    '''   Native SQL DbType - datetime - System.Data.DbType.DateTime
    '''   SQL DbType - datetime - System.Data.SqlDbType.DateTime
    '''   Allow DB Null - False
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), BusinessFieldDisplayInEditor(), Description("Time Stamp")> _
Public Property rl_timestamp() As Date
        Get
            Return CType(Me.CurrentRow("rl_timestamp"), Date)
        End Get
        Set(ByVal value As Date)
            Me.CurrentRow("rl_timestamp") = value
        End Set
    End Property


#End Region

#Region " Public Enumerations Accessors "

    ''' <summary>
    ''' Returns the field enumerations type.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DBERelationshipsBOFieldNames)
    End Function

#End Region

#Region " CheckFieldSecurity Event "

    ''' <summary>
    ''' Creates new field security event args.
    ''' </summary>
    ''' <param name="Field">The field.</param>
    ''' <param name="CustomField">The custom field name.</param>
    ''' <param name="PermissionKey">The permission key</param>
    ''' <param name="Perm">The permission info object to place the event args results into. The object is also sent into the event.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CreateNewFieldSecurityEventArgs(Field As System.Enum, CustomField As String, PermissionKey As String, Perm As PermissionInfo) As CheckFieldSecurityEventArgsBase
        ' Builds the typed args that OnCheckFieldSecurity later casts back; the two generic types
        ' have to match.
        Return New CheckFieldSecurityEventArgs(Of DBERelationshipsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">A CheckFieldSecurityEventArgs(Of DBERelationshipsBOFieldNames) that contains the event data.</param>
    Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBERelationshipsBOFieldNames))

    ''' <summary>
    ''' CheckFieldSecurity event raising method.
    ''' <remarks>This protected method is the event raiser that allows derived classes to override the event and also allows the use of the AddHandler and RemoveHandler statements to add/remove delegates to the event at run time.  It also provides a central point to add tracing for the business object's security checks.</remarks>
    ''' </summary>
    ''' <param name="e">The event args</param>
    ''' <remarks>Do not invoke this method directly.  The CheckSecurity() method will automatically call this method to raise the CheckFieldSecurity event.</remarks>
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        ' The cast only works for args built by CreateNewFieldSecurityEventArgs below; any other
        ' CheckFieldSecurityEventArgsBase raises InvalidCastException.
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBERelationshipsBOFieldNames)))
    End Sub

#End Region

#Region " FieldPropertyDescriptor "

    ''' <summary>
    ''' FieldDescriptor class
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBERelationshipsBOFieldNames)
        Private Shared _ComponentType As System.Type = GetType(DBERelationshipsBO)

        ''' <summary>
        ''' Create a new instance of the FieldPropertyDescriptor class.
        ''' </summary>
        ''' <param name="field"></param>
        ''' <param name="fieldType"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal field As DBERelationshipsBOFieldNames, ByVal fieldType As System.Type)
            MyBase.new(field, fieldType)
        End Sub

        ''' <summary>
        ''' Throws InvalidCastException if component is not a DBERelationshipsBO.
        ''' </summary>
        Public Overloads Overrides Function GetValue(ByVal component As Object) As Object
            Select Case (MyBase.Field)
                Case DBERelationshipsBOFieldNames.rl_pk
                    Return CType(component, DBERelationshipsBO).rl_pk
                Case DBERelationshipsBOFieldNames.rl_tbl_pk
                    Return CType(component, DBERelationshipsBO).rl_tbl_pk
                Case DBERelationshipsBOFieldNames.rl_name
                    Return CType(component, DBERelationshipsBO).rl_name
                Case DBERelationshipsBOFieldNames.rl_desc
                    Return CType(component, DBERelationshipsBO).rl_desc
                Case DBERelationshipsBOFieldNames.rl_PrimaryKeyTable
                    Return CType(component, DBERelationshipsBO).rl_PrimaryKeyTable
                Case DBERelationshipsBOFieldNames.rl_PrimaryKeyField
                    Return CType(component, DBERelationshipsBO).rl_PrimaryKeyField
                Case DBERelationshipsBOFieldNames.rl_ForeignKeyTable
                    Return CType(component, DBERelationshipsBO).rl_ForeignKeyTable
                Case DBERelationshipsBOFieldNames.rl_ForeignKeyField
                    Return CType(component, DBERelationshipsBO).rl_ForeignKeyField
                Case DBERelationshipsBOFieldNames.rl_EnforceInsertsUpdates
                    Return CType(component, DBERelationshipsBO).rl_EnforceInsertsUpdates
                Case DBERelationshipsBOFieldNames.rl_CascadeUpdates
                    Return CType(component, DBERelationshipsBO).rl_CascadeUpdates
                Case DBERelationshipsBOFieldNames.rl_CascadeDeletes
                    Return CType(component, DBERelationshipsBO).rl_CascadeDeletes
                Case DBERelationshipsBOFieldNames.rl_enforcereplication
                    Return CType(component, DBERelationshipsBO).rl_enforcereplication
                Case DBERelationshipsBOFieldNames.rl_checkexistingdata
                    Return CType(component, DBERelationshipsBO).rl_checkexistingdata
                Case DBERelationshipsBOFieldNames.rl_timestamp
                    Return CType(component, DBERelationshipsBO).rl_timestamp
                Case Else
                    ' CUSTOM_FIELD and any value not listed above end up here, because no
                    ' descriptor has a property behind it.
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        Public Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case (MyBase.Field)
                Case DBERelationshipsBOFieldNames.rl_pk
                    ' CType of Nothing to Integer or Boolean gives 0 or False, while a DBNull
                    ' value raises InvalidCastException.
                    CType(component, DBERelationshipsBO).rl_pk = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_tbl_pk
                    CType(component, DBERelationshipsBO).rl_tbl_pk = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_name
                    CType(component, DBERelationshipsBO).rl_name = CType(value, String)
                Case DBERelationshipsBOFieldNames.rl_desc
                    CType(component, DBERelationshipsBO).rl_desc = CType(value, String)
                Case DBERelationshipsBOFieldNames.rl_PrimaryKeyTable
                    CType(component, DBERelationshipsBO).rl_PrimaryKeyTable = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_PrimaryKeyField
                    CType(component, DBERelationshipsBO).rl_PrimaryKeyField = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_ForeignKeyTable
                    CType(component, DBERelationshipsBO).rl_ForeignKeyTable = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_ForeignKeyField
                    CType(component, DBERelationshipsBO).rl_ForeignKeyField = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_EnforceInsertsUpdates
                    CType(component, DBERelationshipsBO).rl_EnforceInsertsUpdates = CType(value, Boolean)
                Case DBERelationshipsBOFieldNames.rl_CascadeUpdates
                    CType(component, DBERelationshipsBO).rl_CascadeUpdates = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_CascadeDeletes
                    CType(component, DBERelationshipsBO).rl_CascadeDeletes = CType(value, Integer)
                Case DBERelationshipsBOFieldNames.rl_enforcereplication
                    CType(component, DBERelationshipsBO).rl_enforcereplication = CType(value, Boolean)
                Case DBERelationshipsBOFieldNames.rl_checkexistingdata
                    CType(component, DBERelationshipsBO).rl_checkexistingdata = CType(value, Boolean)
                Case DBERelationshipsBOFieldNames.rl_timestamp
                    CType(component, DBERelationshipsBO).rl_timestamp = CType(value, Date)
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

    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False

    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim Retval As Boolean = _AreCustomDescriptorsEvaluated
            ' Reading this property changes it: the first read in the process returns False and
            ' every later read, on any instance, returns True, because the flag is shared across
            ' the type.
            _AreCustomDescriptorsEvaluated = True
            Return Retval
        End Get
    End Property

    ''' <summary>
    ''' The constructor argument is the initial capacity; the Shared constructor adds 14
    ''' descriptors.
    ''' </summary>
    Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(19)

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

    ''' <summary>
    ''' Runs once per type before first use and fills every shared lookup; all instances return
    ''' these same shared objects, so changing one changes it for all of them.
    ''' </summary>
    Shared Sub New()
        ' Each key must match the property name exactly, since it is the name the descriptor is
        ' stored under.
        _PropertyDescriptors.Add("rl_pk", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_pk, GetType(Integer)))
        _PropertyDescriptors.Add("rl_tbl_pk", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_tbl_pk, GetType(Integer)))
        _PropertyDescriptors.Add("rl_name", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_name, GetType(String)))
        _PropertyDescriptors.Add("rl_desc", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_desc, GetType(String)))
        _PropertyDescriptors.Add("rl_PrimaryKeyTable", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_PrimaryKeyTable, GetType(Integer)))
        _PropertyDescriptors.Add("rl_PrimaryKeyField", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_PrimaryKeyField, GetType(Integer)))
        _PropertyDescriptors.Add("rl_ForeignKeyTable", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_ForeignKeyTable, GetType(Integer)))
        _PropertyDescriptors.Add("rl_ForeignKeyField", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_ForeignKeyField, GetType(Integer)))
        _PropertyDescriptors.Add("rl_EnforceInsertsUpdates", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_EnforceInsertsUpdates, GetType(Boolean)))
        _PropertyDescriptors.Add("rl_CascadeUpdates", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_CascadeUpdates, GetType(Integer)))
        _PropertyDescriptors.Add("rl_CascadeDeletes", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_CascadeDeletes, GetType(Integer)))
        _PropertyDescriptors.Add("rl_enforcereplication", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_enforcereplication, GetType(Boolean)))
        _PropertyDescriptors.Add("rl_checkexistingdata", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_checkexistingdata, GetType(Boolean)))
        _PropertyDescriptors.Add("rl_timestamp", New FieldDescriptor(DBERelationshipsBOFieldNames.rl_timestamp, GetType(Date)))

        ' Same 14 names, in the same order, as AllFieldNames and CreateTableSchema.
        _AllFieldsList = New System.Collections.Generic.List(Of String)(14)
        _AllFieldsList.Add("rl_pk")
        _AllFieldsList.Add("rl_tbl_pk")
        _AllFieldsList.Add("rl_name")
        _AllFieldsList.Add("rl_desc")
        _AllFieldsList.Add("rl_PrimaryKeyTable")
        _AllFieldsList.Add("rl_PrimaryKeyField")
        _AllFieldsList.Add("rl_ForeignKeyTable")
        _AllFieldsList.Add("rl_ForeignKeyField")
        _AllFieldsList.Add("rl_EnforceInsertsUpdates")
        _AllFieldsList.Add("rl_CascadeUpdates")
        _AllFieldsList.Add("rl_CascadeDeletes")
        _AllFieldsList.Add("rl_enforcereplication")
        _AllFieldsList.Add("rl_checkexistingdata")
        _AllFieldsList.Add("rl_timestamp")

        ' AnsiString matches the varchar columns; changing a column's type means updating this and
        ' FieldNativeDbTypes together.
        _FieldDbTypes = New Generic.Dictionary(Of String, System.Data.DbType)(14)
        _FieldDbTypes.Add("rl_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_tbl_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_name", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("rl_desc", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("rl_PrimaryKeyTable", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_PrimaryKeyField", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_ForeignKeyTable", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_ForeignKeyField", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_EnforceInsertsUpdates", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("rl_CascadeUpdates", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_CascadeDeletes", System.Data.DbType.Int32)
        _FieldDbTypes.Add("rl_enforcereplication", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("rl_checkexistingdata", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("rl_timestamp", System.Data.DbType.DateTime)

        ' Capacity is 15 because CUSTOM_FIELD is mapped here along with the 14 columns.
        _FieldEnums = New BusinessLayerFieldEnumDictionary(15)
        _FieldEnums.Add("rl_pk", DBERelationshipsBOFieldNames.rl_pk)
        _FieldEnums.Add("rl_tbl_pk", DBERelationshipsBOFieldNames.rl_tbl_pk)
        _FieldEnums.Add("rl_name", DBERelationshipsBOFieldNames.rl_name)
        _FieldEnums.Add("rl_desc", DBERelationshipsBOFieldNames.rl_desc)
        _FieldEnums.Add("rl_PrimaryKeyTable", DBERelationshipsBOFieldNames.rl_PrimaryKeyTable)
        _FieldEnums.Add("rl_PrimaryKeyField", DBERelationshipsBOFieldNames.rl_PrimaryKeyField)
        _FieldEnums.Add("rl_ForeignKeyTable", DBERelationshipsBOFieldNames.rl_ForeignKeyTable)
        _FieldEnums.Add("rl_ForeignKeyField", DBERelationshipsBOFieldNames.rl_ForeignKeyField)
        _FieldEnums.Add("rl_EnforceInsertsUpdates", DBERelationshipsBOFieldNames.rl_EnforceInsertsUpdates)
        _FieldEnums.Add("rl_CascadeUpdates", DBERelationshipsBOFieldNames.rl_CascadeUpdates)
        _FieldEnums.Add("rl_CascadeDeletes", DBERelationshipsBOFieldNames.rl_CascadeDeletes)
        _FieldEnums.Add("rl_enforcereplication", DBERelationshipsBOFieldNames.rl_enforcereplication)
        _FieldEnums.Add("rl_checkexistingdata", DBERelationshipsBOFieldNames.rl_checkexistingdata)
        _FieldEnums.Add("rl_timestamp", DBERelationshipsBOFieldNames.rl_timestamp)
        _FieldEnums.Add("CUSTOM_FIELD", DBERelationshipsBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Generic.Dictionary(Of String, Integer)(14)
        _FieldLengths.Add("rl_pk", 4)
        _FieldLengths.Add("rl_tbl_pk", 4)
        _FieldLengths.Add("rl_name", 100)
        ' -1 marks rl_desc as a varchar(max) column, matching "Field Length - Max" on its
        ' accessor.
        _FieldLengths.Add("rl_desc", -1)
        _FieldLengths.Add("rl_PrimaryKeyTable", 4)
        _FieldLengths.Add("rl_PrimaryKeyField", 4)
        _FieldLengths.Add("rl_ForeignKeyTable", 4)
        _FieldLengths.Add("rl_ForeignKeyField", 4)
        _FieldLengths.Add("rl_EnforceInsertsUpdates", 1)
        _FieldLengths.Add("rl_CascadeUpdates", 4)
        _FieldLengths.Add("rl_CascadeDeletes", 4)
        _FieldLengths.Add("rl_enforcereplication", 1)
        _FieldLengths.Add("rl_checkexistingdata", 1)
        _FieldLengths.Add("rl_timestamp", 8)

        _FieldNativeDbTypes = New Generic.Dictionary(Of String, Integer)(14)
        ' Stored as the integer value of SqlDbType, since the dictionary holds Integer rather than
        ' the enum.
        _FieldNativeDbTypes.Add("rl_pk", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_tbl_pk", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_name", CInt(System.Data.SqlDbType.VarChar))
        _FieldNativeDbTypes.Add("rl_desc", CInt(System.Data.SqlDbType.VarChar))
        _FieldNativeDbTypes.Add("rl_PrimaryKeyTable", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_PrimaryKeyField", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_ForeignKeyTable", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_ForeignKeyField", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_EnforceInsertsUpdates", CInt(System.Data.SqlDbType.Bit))
        _FieldNativeDbTypes.Add("rl_CascadeUpdates", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_CascadeDeletes", CInt(System.Data.SqlDbType.Int))
        _FieldNativeDbTypes.Add("rl_enforcereplication", CInt(System.Data.SqlDbType.Bit))
        _FieldNativeDbTypes.Add("rl_checkexistingdata", CInt(System.Data.SqlDbType.Bit))
        _FieldNativeDbTypes.Add("rl_timestamp", CInt(System.Data.SqlDbType.DateTime))

        ' No entries are added, so this dictionary holds no permission key for any field.
        _FieldPermissionKeys = New Generic.Dictionary(Of String, String)(14)
    End Sub

#Region " Custom Methods "

    ''' <summary>
    ''' Gets all DBERelationshipsBO records for the specified DBETablesBO primary key.
    ''' </summary>
    ''' <param name="TablePK">The primary key to search by.</param>
    ''' <remarks></remarks>
    Public Sub GetAll(ByVal TablePK As Integer)
        ' Loads every relationship owned by one table, sorted by name.
        Dim SearchCommand As New SqlClient.SqlCommand("Select * from DBERelationships WHERE rl_tbl_pk=@TablePK ORDER BY rl_name")
        SearchCommand.Parameters.Add("@TablePK", System.Data.SqlDbType.Int).Value = TablePK
        Me.FillDataTable(SearchCommand)
    End Sub

    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        ' Walks table, then database, then profile, and filters on the database's db_dbe_pk, so
        ' only relationships whose table belongs to a database in that profile are returned.
        Dim SearchCommand As New SqlClient.SqlCommand("SELECT dberelationships.* FROM dberelationships,dbetables,dbedatabases, dbeprofile WHERE rl_tbl_pk = dbetables.tbl_pk AND tbl_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = @ProfilePK")
        SearchCommand.Parameters.Add("@ProfilePK", System.Data.SqlDbType.Int).Value = ProfilePK
        Me.FillDataTable(SearchCommand)
    End Sub

    ''' <summary>
    ''' Gets all relationship objects that reference the specified table primary key.
    ''' </summary>
    ''' <param name="TablePK">The table priamry key.</param>
    ''' <remarks></remarks>
    Public Sub GetAllByTableReference(ByVal TablePK As Integer)
        ' Matches the table on either side of a relationship, so a relationship from a table to
        ' itself is returned once.
        Dim SearchCommand As New SqlClient.SqlCommand("Select * from DBERelationships WHERE rl_primarykeytable=@TablePK OR rl_foreignkeytable=@TablePK ORDER BY rl_name")
        SearchCommand.Parameters.Add("@TablePK", System.Data.SqlDbType.Int).Value = TablePK
        Me.FillDataTable(SearchCommand)
    End Sub

    ''' <summary>
    ''' Gets a string array containing all of the table names that are connected to the specified foreign key table.
    ''' </summary>
    ''' <param name="ForeignKeyTablePK">The foreign key table.</param>
    ''' <returns>A string array containing all of the names of the primary key tables that the foreign key table is connected to.</returns>
    ''' <remarks></remarks>
    Public Function GetAllPrimaryTableNames(ByVal ForeignKeyTablePK As Integer) As String()
        Dim TableList As New DBETablesBO
        Dim TableNames As New List(Of String)
        ' DISTINCT returns each table name once even when several relationships link the same pair
        ' of tables.
        Dim SearchCommand As New SqlClient.SqlCommand("SELECT DISTINCT tbl_name FROM dbetables INNER JOIN dberelationships ON tbl_pk = rl_primarykeytable WHERE rl_foreignkeytable = @ForeignKeyTablePK ORDER BY tbl_name")
        SearchCommand.Parameters.Add("@ForeignKeyTablePK", System.Data.SqlDbType.Int).Value = ForeignKeyTablePK
        TableList.FillDataTable(SearchCommand)
        ' MoveFirst is False when nothing matched, so the result is an empty array, never Nothing.
        If TableList.MoveFirst Then
            Do
                TableNames.Add(TableList.tbl_name)
            Loop While TableList.MoveNext
        End If
        ' The name list has already been copied out, so the business object can be disposed before
        ' returning.
        TableList.Dispose()
        Return TableNames.ToArray
    End Function

    ''' <summary>
    ''' Gets all of the foriegn tables names with a relationship to the specified primary key table.
    ''' </summary>
    ''' <param name="PrimaryKeyTablePK">Primary key table primary key.</param>
    ''' <returns>String array containing the names of the foreign tables that have a relationship to the specified table.</returns>
    ''' <remarks></remarks>
    Public Function GetAllForeignTableNames(ByVal PrimaryKeyTablePK As Integer) As String()
        Dim TableList As New DBETablesBO
        Dim TableNames As New List(Of String)
        ' Mirror of GetAllPrimaryTableNames: joins on the foreign side and filters on the primary
        ' side.
        Dim SearchCommand As New SqlClient.SqlCommand("SELECT DISTINCT tbl_name FROM dbetables INNER JOIN dberelationships ON tbl_pk = rl_foreignkeytable WHERE rl_primarykeytable = @PrimaryKeyTablePK ORDER BY tbl_name")
        SearchCommand.Parameters.Add("@PrimaryKeyTablePK", System.Data.SqlDbType.Int).Value = PrimaryKeyTablePK
        TableList.FillDataTable(SearchCommand)
        If TableList.MoveFirst Then
            Do
                TableNames.Add(TableList.tbl_name)
            Loop While TableList.MoveNext
        End If
        TableList.Dispose()
        Return TableNames.ToArray
    End Function


    ''' <summary>
    ''' Gets the database primary key for the specified table primary key.
    ''' </summary>
    ''' <param name="TablePK">The table primary key.</param>
    ''' <returns>The database primary key value for the table.</returns>
    ''' <remarks></remarks>
    Public Function GetDatabasePrimaryKey(ByVal TablePK As Integer) As Integer
        Dim SearchCommand As New SqlClient.SqlCommand("SELECT db_pk FROM dbetables,dbedatabases WHERE tbl_db_pk = DBEDatabases.db_pk AND DBETables.tbl_pk = @TablePK")
        SearchCommand.Parameters.Add("@TablePK", System.Data.SqlDbType.Int).Value = TablePK
        ' The scalar is cast straight to Integer; the table key has to belong to a table that has
        ' a database row.
        Return CType(Me.ExecuteScalar(SearchCommand), Integer)
    End Function

    ''' <summary>
    ''' Gets the number of records in the current database with the specified relationship name.
    ''' </summary>
    ''' <param name="RelationshipName">The relationship name to look for.</param>
    ''' <returns>Returns the number of existing records that have the same name.</returns>
    ''' <remarks></remarks>
    Public Function GetRelationshipNameCount(ByVal RelationshipName As String) As Integer
        Dim SearchCommand As New SqlClient.SqlCommand
        Dim PK As Integer
        ' With no row loaded, -1 is used for the key, and rows are then excluded only by rl_pk !=
        ' -1.
        If Me.Count = 0 Then
            PK = -1
        Else
            ' Leaving the current record's own key out of the count means a saved relationship
            ' being edited does not collide with its own name.
            PK = Me.rl_pk
        End If

        ' The name only has to be unique within one database: the count joins through the table's
        ' tbl_db_pk, so "FK_Orders" in two different databases gives a count of 0 for each.
        SearchCommand.CommandText = "SELECT Count(*) FROM dberelationships,dbetables WHERE rl_tbl_pk = dbetables.tbl_pk AND (DBETables.tbl_db_pk = @db_pk) AND (rl_pk != @rl_pk) AND (rl_name=@rl_name)"
        SearchCommand.Parameters.Add(New SqlClient.SqlParameter("@db_pk", System.Data.SqlDbType.Int))
        SearchCommand.Parameters.Add(New SqlClient.SqlParameter("@rl_pk", System.Data.SqlDbType.Int))
        SearchCommand.Parameters.Add(New SqlClient.SqlParameter("@rl_name", System.Data.SqlDbType.VarChar))
        ' The database key is looked up from the current row's rl_tbl_pk, so the name check
        ' depends on rl_tbl_pk being set before rules are checked.
        SearchCommand.Parameters("@db_pk").Value = Me.GetDatabasePrimaryKey(Me.rl_tbl_pk)
        SearchCommand.Parameters("@rl_pk").Value = PK
        SearchCommand.Parameters("@rl_name").Value = RelationshipName
        ' Count(*) always returns one row, so the cast gets a number even when nothing matches.
        Return CType(Me.ExecuteScalar(SearchCommand), Integer)
    End Function

    ''' <summary>
    ''' Gets the number of records that already exist with the same field relationship.
    ''' </summary>
    ''' <param name="PrimaryKeyField">The primary key field selected.</param>
    ''' <param name="ForeignKeyField">The foreign key field selected.</param>
    ''' <returns>An integer that is the number of records that already exist with the specified relationship.  It should be unlikely that this value is greater than 0, but the list is checked predominantly for future expandability.</returns>
    ''' <remarks></remarks>
    Public Function GetRelationshipFieldCount(ByVal PrimaryKeyField As Integer, ByVal ForeignKeyField As Integer) As Integer
        Dim SearchCommand As New SqlClient.SqlCommand
        ' Counts a pair in either direction, so with PrimaryKeyField 5 and ForeignKeyField 9, an
        ' existing row holding (5, 9) or (9, 5) both count toward the total.
        SearchCommand.CommandText = "Select Count(*) From DBERelationships WHERE (rl_pk != @rl_pk) AND ((rl_primarykeyfield=@rl_primarykeyfield AND rl_foreignkeyfield=@rl_foreignkeyfield) OR (rl_primarykeyfield=@rl_foreignkeyfield AND rl_foreignkeyfield=@rl_primarykeyfield))"
        SearchCommand.Parameters.Add(New SqlClient.SqlParameter("@rl_pk", System.Data.SqlDbType.Int))
        SearchCommand.Parameters.Add(New SqlClient.SqlParameter("@rl_primarykeyfield", System.Data.SqlDbType.Int))
        SearchCommand.Parameters.Add(New SqlClient.SqlParameter("@rl_foreignkeyfield", System.Data.SqlDbType.Int))
        ' Leaves the current record out of the count so that re-saving an existing relationship
        ' does not match itself.
        SearchCommand.Parameters("@rl_pk").Value = Me.rl_pk
        SearchCommand.Parameters("@rl_primarykeyfield").Value = PrimaryKeyField
        SearchCommand.Parameters("@rl_foreignkeyfield").Value = ForeignKeyField
        Return CType(Me.ExecuteScalar(SearchCommand), Integer)
    End Function

    ''' <summary>
    ''' Gets the number of records in the relationships table that use the specified Foreign Key table.
    ''' </summary>
    ''' <param name="ForeignKeyTablePK">The Foreign Key table primary key.</param>
    ''' <returns>Returns an integer containing the number of records that reference the Foreign Key table.</returns>
    ''' <remarks></remarks>
    Public Function GetCountByForeignKeyTablePK(ByVal ForeignKeyTablePK As Integer) As Integer
        ' Counts only the foreign-key side; relationships where the table is the primary-key table
        ' are not included.
        Dim SearchCommand As New SqlClient.SqlCommand("SELECT COUNT(*) FROM DBERelationships WHERE rl_ForeignKeyTable = @ForeignKeyTablePK")
        SearchCommand.Parameters.Add("@ForeignKeyTablePK", System.Data.SqlDbType.Int).Value = ForeignKeyTablePK
        Return CType(Me.ExecuteScalar(SearchCommand), Integer)
    End Function

    Public Function GetCountByFieldPK(ByVal FieldPK As Integer) As Integer
        ' A relationship that uses the field on both sides matches the OR once, so it adds 1 to
        ' the count, not 2.
        Dim SearchCommand As New SqlClient.SqlCommand("SELECT COUNT(*) FROM DBERelationships WHERE rl_PrimaryKeyField = @FieldPK OR rl_ForeignKeyField = @FieldPK")
        SearchCommand.Parameters.Add("@FieldPK", System.Data.SqlDbType.Int).Value = FieldPK
        Return CType(Me.ExecuteScalar(SearchCommand), Integer)
    End Function

#End Region

#Region " Business Rule Checking "

    Private Sub DBERelationshipsBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow

        ' This runs a database query on every rule check and is not skipped when other rules fail,
        ' so a bad name can get both this message and the format message below.
        If Me.GetRelationshipNameCount(Me.rl_name) > 0 Then
            Me.AddBrokenRule("rl_name", "Relationship with this name already exists in the database.")
        End If
        ' Adds its own broken rules for the key fields; its Boolean result is not used here.
        Me.ValidateCyclicalRelationship()

        ' Zero is treated as "not selected" for these key columns.
        If Me.rl_ForeignKeyTable = 0 Then
            Me.AddBrokenRule("rl_foreignkeytable", "Foreign key table name must be selected.")
        End If

        If Me.rl_PrimaryKeyField = 0 Then
            Me.AddBrokenRule("rl_primarykeyfield", "Primary key field name must be selected.")
        End If

        If Me.rl_ForeignKeyField = 0 Then
            Me.AddBrokenRule("rl_foreignkeyfield", "Foreign key field name must be selected.")
        End If

        ' Names must start with a letter or underscore and hold only letters, digits and
        ' underscores; IgnoreCase lets lower case through. "FK_Orders_1" passes, while "1FK", "FK
        ' Orders" and an empty string fail.
        If System.Text.RegularExpressions.Regex.IsMatch(Me.rl_name, "^[A-Z_][A-Z0-9_]*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) = False Then
            Me.AddBrokenRule("rl_name", "The relationship name cannot contain spaces or begin with a numeric value.")
        End If

    End Sub

    Private Sub DBERelationshipsBO_SetDefaultValues() Handles Me.SetDefaultValues
        ' New relationships enforce inserts and updates and check existing data by default, but
        ' are not enforced for replication.
        Me.rl_EnforceInsertsUpdates = True
        Me.rl_CascadeUpdates = 0
        ' Cascade settings are stored as integers, not flags; new rows start with 1 for deletes
        ' and 0 for updates.
        Me.rl_CascadeDeletes = 1
        Me.rl_checkexistingdata = True
        Me.rl_enforcereplication = False
        ' Local time of creation; it is not updated by anything in this class.
        Me.rl_timestamp = Date.Now
    End Sub

#End Region

    Private Function ValidateCyclicalRelationship() As Boolean
        Dim Valid As Boolean = True
        ' Any existing relationship between the same two fields, in either direction, blocks the
        ' save, so B-to-A cannot be added once A-to-B exists.
        If Me.GetRelationshipFieldCount(Me.rl_PrimaryKeyField, Me.rl_ForeignKeyField) > 0 Then
            Valid = False
            ' The same message goes on both key fields so each bound editor shows the error.
            Me.AddBrokenRule("rl_foreignkeyfield", "Relationship between primary and foreign fields already exists.")
            Me.AddBrokenRule("rl_primarykeyfield", "Relationship between primary and foreign fields already exists.")
        End If

        Return Valid
    End Function

End Class
