' Maps the DBEDeploymentData table onto a BusinessLayer business object. Typed properties, field
' metadata dictionaries and property descriptors all read and write the base object's current
' DataRow. The dictionaries and the FieldDescriptor set are shared, built once for the type and
' returned to every instance. The base raises CheckRulesOnCurrentRow, and the handler here runs
' three checks: a per-profile name uniqueness query, then a credential check when Windows
' authentication is off, then a file-existence check for the XML file import type. The query
' methods walk DBERelationships breadth first from the deployment's table, up to its child-level
' count. They either list the child tables or build nested SELECT ... IN (SELECT ...) statements
' that limit each child to rows related to its parent's selection.
Option Strict On
Option Explicit On

Imports System.Text
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.DBEngine.SQL
Imports VelmeNex.StrataFrame.UI.Windows.Forms


''' <summary>
''' Business object for deployment records; implementing IProfile lets profile-oriented callers load
''' a profile's records through GetAllByProfilePK without knowing this type's other methods.
''' </summary>
Public Class DBEDeploymentDataBO
    Inherits BusinessLayer
    Implements IProfile

#Region "Constructors and Designer generated code"
    ''' <summary>
    ''' BusinessLayer Constructor
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base constructor runs before InitializeComponent, so the base object is set up
        ' before the seven required-field rules and the concurrency option are applied to it.
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' BusinessLayer Constructor
    ''' </summary>
    ''' <param name="Container"></param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' Container must not be Nothing, since Container.Add is called without a check; once
        ' added, the object is disposed along with the container's other components.
        MyBase.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' BusinessLayer Dispose
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit Dispose call (disposing True);
        ' a call with disposing False skips it and goes straight to the base.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs in both cases, after this class's own container has been handled.
        MyBase.Dispose(disposing)

    End Sub

    ' Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' BusinessLayer Initialize Component
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Dim _dd_name As New VelmeNex.StrataFrame.Business.RequiredField()
        Dim _dd_desc As New VelmeNex.StrataFrame.Business.RequiredField()
        Dim _dd_type As New VelmeNex.StrataFrame.Business.RequiredField()
        Dim _dd_serverorfilename As New VelmeNex.StrataFrame.Business.RequiredField()
        Dim _dd_sourcedatabase As New VelmeNex.StrataFrame.Business.RequiredField()
        Dim _dd_database As New VelmeNex.StrataFrame.Business.RequiredField()
        Dim _dd_table As New VelmeNex.StrataFrame.Business.RequiredField()
        _dd_name.FieldName = "dd_name"
        _dd_name.FieldType = System.Data.SqlDbType.Text
        _dd_desc.FieldName = "dd_desc"
        _dd_desc.FieldType = System.Data.SqlDbType.Text
        _dd_type.FieldName = "dd_type"
        _dd_type.FieldType = System.Data.SqlDbType.Int
        _dd_serverorfilename.FieldName = "dd_serverorfilename"
        _dd_serverorfilename.FieldType = System.Data.SqlDbType.Text
        _dd_sourcedatabase.FieldName = "dd_sourcedatabase"
        _dd_sourcedatabase.FieldType = System.Data.SqlDbType.Text
        _dd_database.FieldName = "dd_database"
        _dd_database.FieldType = System.Data.SqlDbType.Int
        _dd_table.FieldName = "dd_table"
        _dd_table.FieldType = System.Data.SqlDbType.Int
        Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {_dd_name, _dd_desc, _dd_type, _dd_serverorfilename, _dd_sourcedatabase, _dd_database, _dd_table})
        Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None

    End Sub


    ''' <summary>
    ''' RequiredFields
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            ' Pure pass-through to the base collection; the override adds nothing but the
            ' attributes above, which keep the property out of the property grid and out of
            ' designer-generated code.
            Return MyBase.RequiredFields
        End Get
        Set(ByVal value As RequiredFieldsCollection)
            MyBase.RequiredFields = value
        End Set
    End Property

    ''' <summary>
    ''' Parent Relationship
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            ' Same pattern as RequiredFields: reads and writes go straight to the base, and the
            ' attributes only hide the property from designers.
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal value As IBusinessParentRelationship)
            MyBase.ParentRelationship = value
        End Set
    End Property


#End Region

#Region " IDBEntity Implementation "

    ''' <summary>
    ''' Returns all the columns in the table
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            ' Bracketed list of all 17 columns, in the same order as CreateTableSchema,
            ' AllFieldsList and the field enum; a new column has to be added to each of them in
            ' the same position to keep them aligned.
            Return "[dd_pk],[dd_dbe_pk],[dd_name],[dd_desc],[dd_type],[dd_serverorfilename],[dd_windowsauth],[dd_username],[dd_password],[dd_sourcedatabase],[dd_database],[dd_table],[dd_selectioncriteria],[dd_childlevels],[dd_mergetype],[dd_fld_IfExistsField],[dd_created]"
        End Get
    End Property

    ''' <summary>
    ''' Returns StrataFrame
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Database() As String
        Get
            ' The database name this object reports to the base; the table itself is identified by
            ' TableName and TableSchema.
            Return "StrataFrame"
        End Get
    End Property

    ''' <summary>
    ''' A single-column key array shared by every instance; the same array object is handed out on
    ''' each read, so a caller that changes its contents changes it for all objects of this type.
    ''' </summary>
    Private Shared _PrimaryKeyFields As String() = {"dd_pk"}

    ''' <summary>
    ''' Returns the primary key fields for DBEDeploymentData
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

    ''' <summary>
    ''' Returns the Deployment Data table name, dbo.DBEDeploymentData.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TableName() As String
        Get
            ' Together with TableSchema this names dbo.DBEDeploymentData; the hand-written SQL
            ' further down uses the bare name DBEDeploymentData, so a rename has to touch both
            ' places.
            Return "DBEDeploymentData"
        End Get
    End Property

    ''' <summary>
    ''' Returns dbo
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

    ''' <summary>
    ''' Creates table schema
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CreateTableSchema() As DataColumn()
        ' Builds the in-memory columns with .NET types that line up with FieldDbTypes: Int32
        ' columns as Integer, AnsiString columns as String, dd_windowsauth as Boolean and
        ' dd_created as DateTime. dd_childlevels and dd_mergetype are stored as Integer even
        ' though their properties expose enum types; the CType casts in those properties bridge
        ' the two.
        Return New DataColumn() {New DataColumn("dd_pk", GetType(Integer)), New DataColumn("dd_dbe_pk", GetType(Integer)), New DataColumn("dd_name", GetType(String)), New DataColumn("dd_desc", GetType(String)), New DataColumn("dd_type", GetType(Integer)), New DataColumn("dd_serverorfilename", GetType(String)), New DataColumn("dd_windowsauth", GetType(Boolean)), New DataColumn("dd_username", GetType(String)), New DataColumn("dd_password", GetType(String)), New DataColumn("dd_sourcedatabase", GetType(String)), New DataColumn("dd_database", GetType(Integer)), New DataColumn("dd_table", GetType(Integer)), New DataColumn("dd_selectioncriteria", GetType(String)), New DataColumn("dd_childlevels", GetType(Integer)), New DataColumn("dd_mergetype", GetType(Integer)), New DataColumn("dd_fld_IfExistsField", GetType(Integer)), New DataColumn("dd_created", GetType(DateTime))}
    End Function


#End Region

#Region "Field Names"
    ''' <summary>
    ''' Field Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DBEDeploymentDataBOFieldNames
        ''' <summary>
        ''' dd_pk as DBEDeploymentData.dd_pk
        ''' </summary>
        ''' <remarks></remarks>
        dd_pk
        ''' <summary>
        ''' dd_dbe_pk as DBEDeploymentData.dd_dbe_pk
        ''' </summary>
        ''' <remarks></remarks>
        dd_dbe_pk
        ''' <summary>
        ''' dd_name as DBEDeploymentData.dd_name
        ''' </summary>
        ''' <remarks></remarks>
        dd_name
        ''' <summary>
        ''' dd_desc as DBEDeploymentData.dd_desc
        ''' </summary>
        ''' <remarks></remarks>
        dd_desc
        ''' <summary>
        ''' dd_type as DBEDeploymentData.dd_type
        ''' </summary>
        ''' <remarks></remarks>
        dd_type
        ''' <summary>
        ''' dd_serverorfilename as DBEDeploymentData.dd_serverorfilename
        ''' </summary>
        ''' <remarks></remarks>
        dd_serverorfilename
        ''' <summary>
        ''' dd_windowsauth as DBEDeploymentData.dd_windowsauth
        ''' </summary>
        ''' <remarks></remarks>
        dd_windowsauth
        ''' <summary>
        ''' dd_username as DBEDeploymentData.dd_username
        ''' </summary>
        ''' <remarks></remarks>
        dd_username
        ''' <summary>
        ''' dd_password as DBEDeploymentData.dd_password
        ''' </summary>
        ''' <remarks></remarks>
        dd_password
        ''' <summary>
        ''' dd_sourcedatabase as DBEDeploymentData.dd_sourcedatabase
        ''' </summary>
        ''' <remarks></remarks>
        dd_sourcedatabase
        ''' <summary>
        ''' dd_database as DBEDeploymentData.dd_database
        ''' </summary>
        ''' <remarks></remarks>
        dd_database
        ''' <summary>
        ''' dd_table as DBEDeploymentData.dd_table
        ''' </summary>
        ''' <remarks></remarks>
        dd_table
        ''' <summary>
        ''' dd_selectioncriteria as DBEDeploymentData.dd_selectioncriteria
        ''' </summary>
        ''' <remarks></remarks>
        dd_selectioncriteria
        ''' <summary>
        ''' dd_childlevels as DBEDeploymentData.dd_childlevels
        ''' </summary>
        ''' <remarks></remarks>
        dd_childlevels
        ''' <summary>
        ''' dd_mergetype as DBEDeploymentData.dd_mergetype
        ''' </summary>
        ''' <remarks></remarks>
        dd_mergetype
        ''' <summary>
        ''' dd_fld_IfExistsField as DBEDeploymentData.dd_fld_IfExistsField
        ''' </summary>
        ''' <remarks></remarks>
        dd_fld_IfExistsField
        ''' <summary>
        ''' dd_created as DBEDeploymentData.dd_created
        ''' </summary>
        ''' <remarks></remarks>
        dd_created
        ''' <summary>
        ''' Custom Field used to inspect permissions that are not database bound fields.
        ''' </summary>
        ''' <remarks></remarks>
        CUSTOM_FIELD
    End Enum


    ''' <summary>
    ''' Adds a Broken Rule
    ''' </summary>
    ''' <param name="Field"></param>
    ''' <param name="ErrorMessage"></param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEDeploymentDataBOFieldNames, ByVal ErrorMessage As String)
        ' The enum overload hands the field enum to the base; the string overloads below serve
        ' callers that name the field by its column text, as the rule checks in this class do.
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule
    ''' </summary>
    ''' <param name="FieldName"></param>
    ''' <param name="ErrorMessage"></param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        ' FieldName should match one of the column names in AllFieldsList for the broken rule to
        ' attach to a real field.
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule
    ''' </summary>
    ''' <param name="Field"></param>
    ''' <param name="ErrorMessageKey"></param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEDeploymentDataBOFieldNames, ByVal ErrorMessageKey As String)
        ' Passes ErrorMessageKey, rather than a literal message, on to the base.
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Adds a Broken Rule
    ''' </summary>
    ''' <param name="FieldName"></param>
    ''' <param name="ErrorMessageKey"></param>
    ''' <remarks></remarks>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        ' String-named variant of the key overload; the same column-name rule as the other string
        ' overload applies.
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' All field names property.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            ' Returns the shared list itself, not a copy, so additions or removals through this
            ' property affect every object of this type.
            Return _AllFieldsList
        End Get
    End Property

    ''' <summary>
    ''' Shared list of the 17 column names, with its capacity preset to that count; the order
    ''' matches AllFieldNames.
    ''' </summary>
    Private Shared _AllFieldsList As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)(17) From {"dd_pk", "dd_dbe_pk", "dd_name", "dd_desc", "dd_type", "dd_serverorfilename", "dd_windowsauth", "dd_username", "dd_password", _
         "dd_sourcedatabase", "dd_database", "dd_table", "dd_selectioncriteria", "dd_childlevels", "dd_mergetype", "dd_fld_IfExistsField", "dd_created"}

    ''' <summary>
    ''' DbTypes Dictionary property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
        Get
            ' Shared dictionary, returned by reference like the other metadata properties.
            Return _FieldDbTypes
        End Get
    End Property

    ''' <summary>
    ''' Maps each column to its ADO.NET DbType: the text columns are AnsiString, the integer and
    ''' enum-backed columns Int32, dd_windowsauth Boolean and dd_created DateTime;
    ''' GetDeploymentDataCount's VarChar parameter for dd_name agrees with the AnsiString entry.
    ''' </summary>
    Private Shared _FieldDbTypes As System.Collections.Generic.Dictionary(Of String, System.Data.DbType) = New System.Collections.Generic.Dictionary(Of String, System.Data.DbType)(17) From {{"dd_pk", DbType.Int32}, {"dd_dbe_pk", DbType.Int32}, {"dd_name", DbType.AnsiString}, {"dd_desc", DbType.AnsiString}, {"dd_type", DbType.Int32}, {"dd_serverorfilename", DbType.AnsiString}, _
         {"dd_windowsauth", DbType.Boolean}, {"dd_username", DbType.AnsiString}, {"dd_password", DbType.AnsiString}, {"dd_sourcedatabase", DbType.AnsiString}, {"dd_database", DbType.Int32}, {"dd_table", DbType.Int32}, _
         {"dd_selectioncriteria", DbType.AnsiString}, {"dd_childlevels", DbType.Int32}, {"dd_mergetype", DbType.Int32}, {"dd_fld_IfExistsField", DbType.Int32}, {"dd_created", DbType.DateTime}}

    ''' <summary>
    ''' Access FieldEnum based on string fieldname.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property

    ''' <summary>
    ''' Capacity 18 because it holds the 17 columns plus CUSTOM_FIELD, the one entry that lets a
    ''' name string resolve to the enum value that has no column behind it.
    ''' </summary>
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary = New BusinessLayerFieldEnumDictionary(18) From {{"dd_pk", DBEDeploymentDataBOFieldNames.dd_pk}, {"dd_dbe_pk", DBEDeploymentDataBOFieldNames.dd_dbe_pk}, {"dd_name", DBEDeploymentDataBOFieldNames.dd_name}, {"dd_desc", DBEDeploymentDataBOFieldNames.dd_desc}, {"dd_type", DBEDeploymentDataBOFieldNames.dd_type}, {"dd_serverorfilename", DBEDeploymentDataBOFieldNames.dd_serverorfilename}, _
         {"dd_windowsauth", DBEDeploymentDataBOFieldNames.dd_windowsauth}, {"dd_username", DBEDeploymentDataBOFieldNames.dd_username}, {"dd_password", DBEDeploymentDataBOFieldNames.dd_password}, {"dd_sourcedatabase", DBEDeploymentDataBOFieldNames.dd_sourcedatabase}, {"dd_database", DBEDeploymentDataBOFieldNames.dd_database}, {"dd_table", DBEDeploymentDataBOFieldNames.dd_table}, _
         {"dd_selectioncriteria", DBEDeploymentDataBOFieldNames.dd_selectioncriteria}, {"dd_childlevels", DBEDeploymentDataBOFieldNames.dd_childlevels}, {"dd_mergetype", DBEDeploymentDataBOFieldNames.dd_mergetype}, {"dd_fld_IfExistsField", DBEDeploymentDataBOFieldNames.dd_fld_IfExistsField}, {"dd_created", DBEDeploymentDataBOFieldNames.dd_created}, {"CUSTOM_FIELD", DBEDeploymentDataBOFieldNames.CUSTOM_FIELD}}

    ''' <summary>
    ''' Dictionary that holds Field Naems and field length.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property

    ''' <summary>
    ''' Per-column lengths: 4 for the Int32 columns, 1 for the Boolean, 8 for the DateTime, and 50
    ''' or 255 for bounded text. dd_desc, dd_serverorfilename and dd_selectioncriteria carry -1
    ''' instead of a positive length.
    ''' </summary>
    Private Shared _FieldLengths As System.Collections.Generic.Dictionary(Of String, Integer) = New System.Collections.Generic.Dictionary(Of String, Integer)(17) From {{"dd_pk", 4}, {"dd_dbe_pk", 4}, {"dd_name", 50}, {"dd_desc", -1}, {"dd_type", 4}, {"dd_serverorfilename", -1}, _
         {"dd_windowsauth", 1}, {"dd_username", 50}, {"dd_password", 50}, {"dd_sourcedatabase", 255}, {"dd_database", 4}, {"dd_table", 4}, _
         {"dd_selectioncriteria", -1}, {"dd_childlevels", 4}, {"dd_mergetype", 4}, {"dd_fld_IfExistsField", 4}, {"dd_created", 8}}

    ''' <summary>
    ''' Dictionary that holds Field Names and Native DbType.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    ''' <summary>
    ''' Per-column integer codes: every Int32 column shares one code, every text column another, and
    ''' the Boolean and DateTime columns have their own. A new column should reuse the code of an
    ''' existing column of the same type.
    ''' </summary>
    Private Shared _FieldNativeDbTypes As System.Collections.Generic.Dictionary(Of String, Integer) = New System.Collections.Generic.Dictionary(Of String, Integer)(17) From {{"dd_pk", 8}, {"dd_dbe_pk", 8}, {"dd_name", 22}, {"dd_desc", 22}, {"dd_type", 8}, {"dd_serverorfilename", 22}, _
         {"dd_windowsauth", 2}, {"dd_username", 22}, {"dd_password", 22}, {"dd_sourcedatabase", 22}, {"dd_database", 8}, {"dd_table", 8}, _
         {"dd_selectioncriteria", 22}, {"dd_childlevels", 8}, {"dd_mergetype", 8}, {"dd_fld_IfExistsField", 8}, {"dd_created", 4}}

    ''' <summary>
    ''' Dictionary that holds Field Names and Permission Keys.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

    ''' <summary>
    ''' Created empty with only a capacity, so no column has a permission key of its own and lookups
    ''' by column name find nothing here.
    ''' </summary>
    Private Shared _FieldPermissionKeys As System.Collections.Generic.Dictionary(Of String, String) = New System.Collections.Generic.Dictionary(Of String, String)(17)

#End Region

#Region "Fields and Properties"

    ''' <summary>
    ''' Primary Key
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Primary Key"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_pk() As Integer
        Get
            ' Every typed property reads and writes MyBase.CurrentRow, so a row must be loaded and
            ' positioned before access. CType of a DBNull value to Integer throws
            ' InvalidCastException, so a null column makes the getter fail instead of returning a
            ' default.
            Return CType(MyBase.CurrentRow.Item("dd_pk"), Integer)
        End Get
        Set(ByVal value As Integer)
            ' The setter writes straight into the row without checks; validation happens later, in
            ' the CheckRulesOnCurrentRow handler.
            MyBase.CurrentRow.Item("dd_pk") = value

        End Set
    End Property

    ''' <summary>
    ''' Foreign Key
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Foreign Key"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_dbe_pk() As Integer
        Get
            ' Key of the owning profile; GetAll, GetDeploymentDataCount and the duplicate-name
            ' rule all filter on it.
            Return CType(MyBase.CurrentRow.Item("dd_dbe_pk"), Integer)
        End Get
        Set(ByVal value As Integer)
            MyBase.CurrentRow.Item("dd_dbe_pk") = value

        End Set
    End Property

    ''' <summary>
    ''' Title
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Title"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_name() As String
        Get
            ' This name must be unique within a profile, which the CheckRulesOnCurrentRow handler
            ' enforces; FieldLengths gives it 50 characters.
            Return CType(MyBase.CurrentRow.Item("dd_name"), String)
        End Get
        Set(ByVal value As String)
            MyBase.CurrentRow.Item("dd_name") = value

        End Set
    End Property

    ''' <summary>
    ''' Description
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Description"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_desc() As String
        Get
            ' One of the text columns whose FieldLengths entry is -1 rather than a bounded size.
            Return CType(MyBase.CurrentRow.Item("dd_desc"), String)
        End Get
        Set(ByVal value As String)
            MyBase.CurrentRow.Item("dd_desc") = value

        End Set
    End Property

    ''' <summary>
    ''' Deployment Type
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Deployment Type"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_type() As Integer
        Get
            ' VerifyConnection reads this as DBEDeploymentDataImportType, and SetDefaultValues
            ' starts new records at 1.
            Return CType(MyBase.CurrentRow.Item("dd_type"), Integer)
        End Get
        Set(ByVal value As Integer)
            MyBase.CurrentRow.Item("dd_type") = value

        End Set
    End Property

    ''' <summary>
    ''' Server or File Name
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Server or File Name"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_serverorfilename() As String
        Get
            ' When dd_type is the XML file import type, VerifyConnection checks this value with
            ' File.Exists.
            Return CType(MyBase.CurrentRow.Item("dd_serverorfilename"), String)
        End Get
        Set(ByVal value As String)
            MyBase.CurrentRow.Item("dd_serverorfilename") = value

        End Set
    End Property

    ''' <summary>
    ''' Windows Authentication
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Windows Authentication"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_windowsauth() As Boolean
        Get
            ' When this is False, CheckSQLSecuritySettings requires non-blank dd_username and
            ' dd_password; new records start with True.
            Return CType(MyBase.CurrentRow.Item("dd_windowsauth"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            MyBase.CurrentRow.Item("dd_windowsauth") = value

        End Set
    End Property

    ''' <summary>
    ''' User Name
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("User Name"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_username() As String
        Get
            ' Only validated when dd_windowsauth is False; Trim is applied to the value, so it
            ' must not be Nothing at that point.
            Return CType(MyBase.CurrentRow.Item("dd_username"), String)
        End Get
        Set(ByVal value As String)
            MyBase.CurrentRow.Item("dd_username") = value

        End Set
    End Property

    ''' <summary>
    ''' Password
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Password"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_password() As String
        Get
            Return CType(MyBase.CurrentRow.Item("dd_password"), String)
        End Get
        Set(ByVal value As String)
            MyBase.CurrentRow.Item("dd_password") = value

        End Set
    End Property

    ''' <summary>
    ''' Source Database
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Source Database"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_sourcedatabase() As String
        Get
            ' Required by InitializeComponent and held to 255 characters in FieldLengths.
            Return CType(MyBase.CurrentRow.Item("dd_sourcedatabase"), String)
        End Get
        Set(ByVal value As String)
            MyBase.CurrentRow.Item("dd_sourcedatabase") = value

        End Set
    End Property

    ''' <summary>
    ''' Destination Database
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Destination Database"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_database() As Integer
        Get
            ' Stored as an integer key, not a name, unlike dd_sourcedatabase, which holds text.
            Return CType(MyBase.CurrentRow.Item("dd_database"), Integer)
        End Get
        Set(ByVal value As Integer)
            MyBase.CurrentRow.Item("dd_database") = value

        End Set
    End Property

    ''' <summary>
    ''' Destination Table
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Destination Table"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_table() As Integer
        Get
            ' Key of the DBETables row that GetAllChildTables and GetItemSelectQueries start their
            ' walk from; GetItemSelectQueries joins on it to reach the table's schema and name.
            Return CType(MyBase.CurrentRow.Item("dd_table"), Integer)
        End Get
        Set(ByVal value As Integer)
            MyBase.CurrentRow.Item("dd_table") = value

        End Set
    End Property

    ''' <summary>
    ''' Selection Criteria
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Selection Criteria"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_selectioncriteria() As String
        Get
            ' Text inserted after WHERE in the top-level query of GetItemSelectQueries and carried
            ' into every nested child query; an empty or whitespace-only value means no filter.
            Return CType(MyBase.CurrentRow.Item("dd_selectioncriteria"), String)
        End Get
        Set(ByVal value As String)
            MyBase.CurrentRow.Item("dd_selectioncriteria") = value

        End Set
    End Property

    ''' <summary>
    ''' Child Levels
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Child Levels"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_childlevels() As DBEDeploymentChildrenLevels
        Get
            ' Stored in an integer column and cast to the enum here;
            ' GetAllChildTables(DeployDataPK) passes it on as the number of relationship levels to
            ' walk.
            Return CType(MyBase.CurrentRow.Item("dd_childlevels"), DBEDeploymentChildrenLevels)
        End Get
        Set(ByVal value As DBEDeploymentChildrenLevels)
            MyBase.CurrentRow.Item("dd_childlevels") = value

        End Set
    End Property

    ''' <summary>
    ''' Merge Type
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Merge Type"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_mergetype() As DBEDeploymentMergeType
        Get
            ' Integer column exposed as DBEDeploymentMergeType; new records default to NoAction.
            Return CType(MyBase.CurrentRow.Item("dd_mergetype"), DBEDeploymentMergeType)
        End Get
        Set(ByVal value As DBEDeploymentMergeType)
            MyBase.CurrentRow.Item("dd_mergetype") = value

        End Set
    End Property

    ''' <summary>
    ''' Foreign Key to If Exists Field
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Foreign Key to If Exists Field"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_fld_IfExistsField() As Integer
        Get
            ' Integer key like dd_dbe_pk; nothing else in this class reads it.
            Return CType(MyBase.CurrentRow.Item("dd_fld_IfExistsField"), Integer)
        End Get
        Set(ByVal value As Integer)
            MyBase.CurrentRow.Item("dd_fld_IfExistsField") = value

        End Set
    End Property

    ''' <summary>
    ''' Time Stamp
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Description("Time Stamp"), _
    BusinessFieldDisplayInEditorAttribute()> _
    Public Property dd_created() As DateTime
        Get
            ' Set to DateTime.Now, the machine's local time, when SetDefaultValues runs.
            Return CType(MyBase.CurrentRow.Item("dd_created"), DateTime)
        End Get
        Set(ByVal value As DateTime)
            MyBase.CurrentRow.Item("dd_created") = value

        End Set
    End Property

#End Region

#Region "FieldDescriptor"

    ''' <summary>
    ''' Gets the DBEDeploymentDataBOFieldNames type.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetFieldEnumType() As Type
        ' Reports the enum that names this object's fields; FieldDescriptor and the field-security
        ' event args are typed on the same enum.
        Return GetType(DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames)

    End Function

    ''' <summary>
    ''' Property descriptor bound to one field enum value. GetValue and SetValue route through the
    ''' typed properties, so descriptor access goes through the same casts and the same CurrentRow
    ''' as direct property access.
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames)
        ''' <summary>
        ''' Shared, so every descriptor reports the same component type without repeating the
        ''' GetType call.
        ''' </summary>
        Private Shared _ComponentType As Type = GetType(DBEDeploymentDataBO)

        Public Sub New(ByVal field As DBEDeploymentDataBOFieldNames, ByVal fieldType As Type)
            MyBase.New(field, fieldType)

        End Sub
        ''' <summary>
        ''' Casts component to DBEDeploymentDataBO, so any other object throws InvalidCastException.
        ''' Enum-typed fields come back boxed as their enum, not as Integer.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim currentValue As Object

            ' The Select dispatches on the field this descriptor was built for; every case except
            ' CUSTOM_FIELD has a matching property.
            Select Case MyBase.Field
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_pk
                    currentValue = CType(component, DBEDeploymentDataBO).dd_pk
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_dbe_pk
                    currentValue = CType(component, DBEDeploymentDataBO).dd_dbe_pk
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_name
                    currentValue = CType(component, DBEDeploymentDataBO).dd_name
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_desc
                    currentValue = CType(component, DBEDeploymentDataBO).dd_desc
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_type
                    currentValue = CType(component, DBEDeploymentDataBO).dd_type
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_serverorfilename
                    currentValue = CType(component, DBEDeploymentDataBO).dd_serverorfilename
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_windowsauth
                    currentValue = CType(component, DBEDeploymentDataBO).dd_windowsauth
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_username
                    currentValue = CType(component, DBEDeploymentDataBO).dd_username
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_password
                    currentValue = CType(component, DBEDeploymentDataBO).dd_password
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_sourcedatabase
                    currentValue = CType(component, DBEDeploymentDataBO).dd_sourcedatabase
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_database
                    currentValue = CType(component, DBEDeploymentDataBO).dd_database
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_table
                    currentValue = CType(component, DBEDeploymentDataBO).dd_table
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_selectioncriteria
                    currentValue = CType(component, DBEDeploymentDataBO).dd_selectioncriteria
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_childlevels
                    currentValue = CType(component, DBEDeploymentDataBO).dd_childlevels
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_mergetype
                    currentValue = CType(component, DBEDeploymentDataBO).dd_mergetype
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_fld_IfExistsField
                    currentValue = CType(component, DBEDeploymentDataBO).dd_fld_IfExistsField
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_created
                    currentValue = CType(component, DBEDeploymentDataBO).dd_created

                Case Else
                    ' Reached by CUSTOM_FIELD, which has no column, and by any value outside the
                    ' enum.
                    Throw New BusinessLayerException("Field not supported.")
            End Select

            Return currentValue
        End Function

        ''' <summary>
        ''' value must be convertible by CType to the field's property type. For example, a boxed
        ''' Integer 2 for dd_mergetype becomes the DBEDeploymentMergeType whose underlying value is
        ''' 2.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            Select Case MyBase.Field
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_pk
                    CType(component, DBEDeploymentDataBO).dd_pk = CType(value, Integer)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_dbe_pk
                    CType(component, DBEDeploymentDataBO).dd_dbe_pk = CType(value, Integer)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_name
                    CType(component, DBEDeploymentDataBO).dd_name = CType(value, String)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_desc
                    CType(component, DBEDeploymentDataBO).dd_desc = CType(value, String)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_type
                    CType(component, DBEDeploymentDataBO).dd_type = CType(value, Integer)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_serverorfilename
                    CType(component, DBEDeploymentDataBO).dd_serverorfilename = CType(value, String)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_windowsauth
                    CType(component, DBEDeploymentDataBO).dd_windowsauth = CType(value, Boolean)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_username
                    CType(component, DBEDeploymentDataBO).dd_username = CType(value, String)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_password
                    CType(component, DBEDeploymentDataBO).dd_password = CType(value, String)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_sourcedatabase
                    CType(component, DBEDeploymentDataBO).dd_sourcedatabase = CType(value, String)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_database
                    CType(component, DBEDeploymentDataBO).dd_database = CType(value, Integer)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_table
                    CType(component, DBEDeploymentDataBO).dd_table = CType(value, Integer)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_selectioncriteria
                    CType(component, DBEDeploymentDataBO).dd_selectioncriteria = CType(value, String)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_childlevels
                    CType(component, DBEDeploymentDataBO).dd_childlevels = CType(value, DBEDeploymentChildrenLevels)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_mergetype
                    CType(component, DBEDeploymentDataBO).dd_mergetype = CType(value, DBEDeploymentMergeType)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_fld_IfExistsField
                    CType(component, DBEDeploymentDataBO).dd_fld_IfExistsField = CType(value, Integer)
                Case DBEDeploymentDataBO.DBEDeploymentDataBOFieldNames.dd_created
                    CType(component, DBEDeploymentDataBO).dd_created = CType(value, DateTime)

                Case Else
                    ' Same guard as in GetValue, so the two methods accept exactly the same
                    ' fields.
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

#Region "CheckFieldSecurity"

    ''' <summary>
    ''' Delegate specialised to this object's field enum, so handlers receive event args typed on
    ''' DBEDeploymentDataBOFieldNames.
    ''' </summary>
    Public Delegate Sub CheckFieldSecurityEventHandler(sender As Object, e As CheckFieldSecurityEventArgs(Of DBEDeploymentDataBOFieldNames))

    ''' <summary>
    ''' CheckFieldSecurity Event. Used to see if permission was denied on a specific field.  
    ''' Handle this event if your business object's fields' permission keys are not the table's
    ''' permission key.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event CheckFieldSecurity As CheckFieldSecurityEventHandler

    ''' <summary>
    ''' Fires the CheckFieldSecurity event
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        ' DirectCast requires e to be CheckFieldSecurityEventArgs of this enum, which is the type
        ' CreateNewFieldSecurityEventArgs creates; any other args type throws InvalidCastException
        ' here.
        RaiseEvent CheckFieldSecurity(Me, DirectCast(e, CheckFieldSecurityEventArgs(Of DBEDeploymentDataBOFieldNames)))

    End Sub


    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        ' Factory paired with OnCheckFieldSecurity. Field arrives as System.Enum and is handed to
        ' the generic args constructor with the custom field name, permission key and permission
        ' info unchanged.
        Return New CheckFieldSecurityEventArgs(Of DBEDeploymentDataBOFieldNames)(Field, CustomField, PermissionKey, Perm)

    End Function

#End Region

#Region "Property Descriptors"

    ''' <summary>
    ''' Shared flag, so it changes once for the whole type, not once per instance.
    ''' </summary>
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(22)

    ''' <summary>
    ''' AreCustomDescriptorsEvaluated
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            '' Flag the _AreCustomDescriptorsEvaluated flag to indicate that descriptors have been evaluated.
            Dim tempValue As Boolean = _AreCustomDescriptorsEvaluated
            ' Returns the old value and then sets True, so the first read from any instance
            ' returns False and every later read, from any instance, returns True.
            _AreCustomDescriptorsEvaluated = True
            Return tempValue
        End Get
    End Property

    ''' <summary>
    ''' The shared constructor runs once, before the type is first used, and fills the descriptor
    ''' dictionary. Each entry's type must match the property's declared type, which is why
    ''' dd_childlevels and dd_mergetype use their enum types while CreateTableSchema stores them as
    ''' Integer.
    ''' </summary>
    Shared Sub New()

        ' Only the 17 column fields get descriptors; CUSTOM_FIELD has none, matching its Case Else
        ' in FieldDescriptor.
        _PropertyDescriptors.Add("dd_pk", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_pk, GetType(Integer)))
        _PropertyDescriptors.Add("dd_dbe_pk", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_dbe_pk, GetType(Integer)))
        _PropertyDescriptors.Add("dd_name", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_name, GetType(String)))
        _PropertyDescriptors.Add("dd_desc", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_desc, GetType(String)))
        _PropertyDescriptors.Add("dd_type", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_type, GetType(Integer)))
        _PropertyDescriptors.Add("dd_serverorfilename", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_serverorfilename, GetType(String)))
        _PropertyDescriptors.Add("dd_windowsauth", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_windowsauth, GetType(Boolean)))
        _PropertyDescriptors.Add("dd_username", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_username, GetType(String)))
        _PropertyDescriptors.Add("dd_password", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_password, GetType(String)))
        _PropertyDescriptors.Add("dd_sourcedatabase", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_sourcedatabase, GetType(String)))
        _PropertyDescriptors.Add("dd_database", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_database, GetType(Integer)))
        _PropertyDescriptors.Add("dd_table", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_table, GetType(Integer)))
        _PropertyDescriptors.Add("dd_selectioncriteria", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_selectioncriteria, GetType(String)))
        _PropertyDescriptors.Add("dd_childlevels", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_childlevels, GetType(DBEDeploymentChildrenLevels)))
        _PropertyDescriptors.Add("dd_mergetype", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_mergetype, GetType(DBEDeploymentMergeType)))
        _PropertyDescriptors.Add("dd_fld_IfExistsField", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_fld_IfExistsField, GetType(Integer)))
        _PropertyDescriptors.Add("dd_created", New FieldDescriptor(DBEDeploymentDataBOFieldNames.dd_created, GetType(DateTime)))
    End Sub

    ''' <summary>
    ''' PropertyDescriptors
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            ' The same shared dictionary is returned to every instance.
            Return _PropertyDescriptors
        End Get
    End Property

#End Region

#Region "Strongly Typed Methods"

    ''' <summary>
    ''' Loads every deployment row for the profile, ordered by dd_pk so records come back in key
    ''' order.
    ''' </summary>
    Public Sub GetAll(ByVal ProfilePK As Integer)
        FillDataTable("SELECT * FROM DBEDeploymentData WHERE dd_dbe_pk=" & ProfilePK.ToString() & " ORDER BY dd_pk")

    End Sub

    ''' <summary>
    ''' IProfile entry point; it delegates to GetAll, so both names load the same rows.
    ''' </summary>
    Public Overloads Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        GetAll(ProfilePK)

    End Sub

    ''' <summary>
    ''' Gets all the children tables of the specified table n levels deep
    ''' </summary>
    ''' <param name="TablePK"></param>
    ''' <param name="ChildLevels"></param>
    ''' <returns></returns>
    ''' <remarks>Returns a DataTable</remarks>
    Public Function GetAllChildTables(ByVal TablePK As Integer, ByVal ChildLevels As Integer) As DataTable
        ' Breadth-first walk over relationships. The starting table forms level 1, and each pass
        ' of the loop asks GetChildTables for the children of every table found on the previous
        ' pass, adding one row per relationship to dt. Example: ChildLevels 2 from table 10, whose
        ' child is 20 and grandchild 30, gives rows for 10, 20 and 30; ChildLevels 0 skips the
        ' loop and returns only the row for 10.
        Dim dt As New DataTable
        Dim uniqueTables As New System.Collections.Generic.List(Of String)
        Dim dr As DataRow
        Dim CurrentChildLevel As Integer = 1
        ' Replaced on each GetChildTables call; only its keys, the child table keys, are carried
        ' forward.
        Dim tempChildrenTables As New Dictionary(Of Integer, String)
        Dim tempChildList As New System.Collections.Generic.List(Of Integer)

        ' Result columns: the table key and name, plus, for child rows, the foreign key column
        ' name and the parent table and parent key column names.
        dt.Columns.Add(New DataColumn("tbl_pk", GetType(Integer)))
        dt.Columns.Add(New DataColumn("tbl_name", GetType(String), ""))
        dt.Columns.Add(New DataColumn("rl_foreignkeyfield", GetType(String), ""))
        dt.Columns.Add(New DataColumn("rl_primarykeytable", GetType(String), ""))
        dt.Columns.Add(New DataColumn("rl_primarykeyfield", GetType(String), ""))


        dr = dt.NewRow
        ' The root row gets only tbl_pk and tbl_name; its relationship columns are left unset
        ' because it has no parent in the result.
        dr("tbl_name") = ExecuteScalar("SELECT tbl_name FROM DBETables WHERE tbl_pk = " & TablePK.ToString)
        dr("tbl_pk") = TablePK
        dt.Rows.Add(dr)

        tempChildList.Add(TablePK)

        ' A table reached through two parents, or through a cycle, is visited again on the next
        ' pass, so its rows can appear more than once; the level limit is what ends a cyclic walk.
        While CurrentChildLevel <= ChildLevels
            '' Escape if no child list was found.
            If tempChildList.Count <= 0 Then
                ' Stops early once a level yields no children, so a large ChildLevels does no
                ' extra queries past the deepest table.
                Exit While
            End If

            '' Create new list to store this iterations children
            Dim newChildList As New System.Collections.Generic.List(Of Integer)

            For Each tbl As Integer In tempChildList
                tempChildrenTables = GetChildTables(tbl, dt)

                For Each child As Integer In tempChildrenTables.Keys
                    newChildList.Add(child)

                Next

            Next

            '' Move childlist.
            tempChildList = newChildList

            '' increment iteration
            CurrentChildLevel += 1
        End While


        ' Rows are in discovery order: the root first, then each level's children grouped by the
        ' parent they were found under.
        Return dt
    End Function

    ''' <summary>
    ''' Loads the deployment record into this object first, which changes its loaded data and
    ''' current row, then reads dd_table and dd_childlevels from it; the enum goes on as its integer
    ''' value. DeployDataPK must match a row for those reads to work.
    ''' </summary>
    Public Function GetAllChildTables(ByVal DeployDataPK As Integer) As DataTable
        FillDataTable("SELECT * FROM DBEDeploymentData WHERE dd_pk = " & DeployDataPK.ToString)
        Return GetAllChildTables(dd_table, dd_childlevels)

    End Function

    ''' <summary>
    ''' Runs a three-table join to find the relationships whose parent is TablePK, adds one row per
    ''' relationship to ReturnTable in place, and returns the child table keys with their names for
    ''' the caller's next level. The same child appearing in two relationships of one parent makes
    ''' Dictionary.Add throw ArgumentException.
    ''' </summary>
    Private Function GetChildTables(ByVal TablePK As Integer, ByRef ReturnTable As DataTable) As Dictionary(Of Integer, String)
        Dim dr As DataRow
        Dim Row As DataRow
        Dim dt As DataTable = GetDataTable("SELECT tbl_name, rl_foreignkeytable, fld_name, rl_primarykeyfield " & _
                                           "FROM DBETables, DBERelationships, DBEFields " & _
                                           "WHERE rl_foreignkeyfield = fld_pk " & _
                                           "AND tbl_pk = rl_foreignkeytable " & _
                                           "AND rl_primarykeytable = " & TablePK.ToString)
        Dim childTables As New Dictionary(Of Integer, String)

        For Each dr In dt.Rows
            Row = ReturnTable.NewRow
            ' The child keys collected here drive the next level of GetAllChildTables.
            childTables.Add(CType(dr("rl_foreignkeytable"), Integer), dr("tbl_name").ToString)
            Row("tbl_pk") = dr("rl_foreignkeytable")
            Row("tbl_name") = dr("tbl_name")
            Row("rl_foreignkeyfield") = dr("fld_name")
            ' The join supplies only the child side, so two scalar lookups per relationship fill
            ' in the parent: the table name from TablePK and the key column name from
            ' rl_primarykeyfield.
            Row("rl_primarykeytable") = ExecuteScalar("SELECT tbl_name FROM DBETables WHERE tbl_pk = " & TablePK.ToString)
            Row("rl_primarykeyfield") = ExecuteScalar("SELECT fld_name FROM DBEFields WHERE fld_pk = " & dr("rl_primarykeyfield").ToString)

            ReturnTable.Rows.Add(Row)

        Next
        ' Releases the query result once its rows have been copied into ReturnTable.
        dt.Dispose()

        Return childTables

    End Function

    ''' <summary>
    ''' Different from GetAllChildTables
    ''' In this method, all child tables are take into account.  The next query into the database will reflect a JOIN statement using delivered criteria to limit the number of records.
    ''' See code below for better undrstanding.
    ''' </summary>
    ''' <param name="DeployDataPK"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemSelectQueries(ByVal DeployDataPK As Integer) As String()
        ' Returns the top-level SELECT first, then the child queries level by level in discovery
        ' order. Query maps each table key to the text after its own column list, closed with one
        ' extra parenthesis, so a child can embed it as the subquery of its IN clause.
        Dim Queries As New List(Of String)
        Dim dr As DataRow
        Dim dt As DataTable
        Dim ReturnQueries As New List(Of Integer)
        Dim TempReturn As List(Of Integer)
        Dim TempChildLevel As Integer
        Dim CurrentChildLevel As Integer = 1
        Dim SubChildQueries As Dictionary(Of Integer, String)
        Dim Query As New Dictionary(Of Integer, String)
        Dim BuiltQueries As New Dictionary(Of Integer, String)
        Dim FieldSB As New System.Text.StringBuilder(1024)
        Dim SelectString As String
        ' Helper business object used only for GetColumnsInRankOrder; it is disposed before the
        ' method returns.
        Dim tblBO As New DBETablesBO
        Dim columnName As String
        Dim CriteriaString As String = String.Empty

        '' Get the top level query
        dt = GetDataTable("SELECT *, tbl_name FROM DBEDeploymentData, DBETables WHERE dd_table = tbl_pk AND dd_pk = " & DeployDataPK.ToString)

        ' DeployDataPK must match a deployment row whose dd_table has a DBETables row; otherwise
        ' Rows(0) throws IndexOutOfRangeException.
        dr = dt.Rows(0)
        ' The enum column read as a plain Integer; it bounds how many levels the loop below
        ' descends.
        TempChildLevel = CType(dr("dd_childlevels"), Integer)

        FieldSB.Append("SELECT ")

        ' Column order comes from GetColumnsInRankOrder, and each name is wrapped in brackets so
        ' names with spaces or reserved words still parse.
        For Each columnName In tblBO.GetColumnsInRankOrder(CType(dr("dd_table"), Integer))
            FieldSB.Append("[")
            FieldSB.Append(columnName)
            FieldSB.Append("], ")
        Next

        ' Drops the trailing comma and space left by the loop; the table needs at least one column
        ' for this to leave a valid select list.
        FieldSB.Length -= 2
        FieldSB.Append(" FROM ")
        ' The table is qualified by its schema from DBETables rather than by the TableSchema
        ' property of any business object.
        FieldSB.Append(dr("tbl_schema").ToString)
        FieldSB.Append(".")
        FieldSB.Append(dr("tbl_name").ToString)

        SelectString = FieldSB.ToString

        '' add criteria if necessary
        If dr("dd_selectioncriteria").ToString.Trim.Length > 0 Then
            ' The criteria text is inserted as written after WHERE, so it must be a valid SQL
            ' predicate for this table.
            CriteriaString = " WHERE " & dr("dd_selectioncriteria").ToString
        End If

        SelectString &= CriteriaString

        ' The top-level query is always the first element of the returned array.
        Queries.Add(SelectString)

        '' Strip off the select column list
        Query.Add(CType(dr("dd_table"), Integer), " FROM " & dr("tbl_schema").ToString & "." & dr("tbl_name").ToString & CriteriaString & ")")

        ' Seeds level one with the deployment's table key; each later pass replaces this list with
        ' the keys found on that pass.
        ReturnQueries.Add(CType(dr("dd_table"), Integer))

        '' Get the child tables
        While CurrentChildLevel <= TempChildLevel
            '' Escape if there are no children.
            If ReturnQueries.Count <= 0 Then
                ' Stops once a level yields no children, however high dd_childlevels is.
                Exit While
            End If

            '' create new temp list to store next level
            TempReturn = New List(Of Integer)

            For Each aTbl As Integer In ReturnQueries
                ' Example: with dbo.Orders as the top table and criteria Status=1, Query holds '
                ' FROM dbo.Orders WHERE Status=1)'. A child OrderLines linked on OrderID then gets
                ' 'SELECT [LineID], [OrderID] FROM dbo.OrderLines WHERE OrderID IN (SELECT OrderID
                ' FROM dbo.Orders WHERE Status=1)'.
                SubChildQueries = BuildQueriesForChildren(aTbl, Query(aTbl))

                ' Each child's stored fragment starts at the first ' FROM ', just past its column
                ' list, and gains one more ')' so it can sit inside a grandchild's IN; OrderLines
                ' stores ' FROM dbo.OrderLines WHERE OrderID IN (SELECT OrderID FROM dbo.Orders
                ' WHERE Status=1))'. A table reached twice makes Query.Add throw
                ' ArgumentException.
                For Each SubChild As Integer In SubChildQueries.Keys
                    '' Record the query that was built
                    Query.Add(SubChild, SubChildQueries(SubChild).Substring(SubChildQueries(SubChild).IndexOf(" FROM ")) & ")")

                    '' add the built query to the queries list
                    Queries.Add(SubChildQueries(SubChild))

                    '' add the table to the return list
                    TempReturn.Add(SubChild)
                Next
            Next

            '' set the return list
            ReturnQueries = TempReturn

            CurrentChildLevel += 1
        End While


        ' Disposes the column-list helper once every level has been built.
        tblBO.Dispose()


        Return Queries.ToArray()

    End Function

    ''' <summary>
    ''' Builds item select queries for the children of the specified table.  The queries returned
    ''' depend on the evaluation of the resultset returned from the query gotten from the parent
    ''' queries.
    ''' </summary>
    ''' <param name="TablePK"></param>
    ''' <param name="BaseQuery"></param>
    ''' <returns></returns>
    ''' <remarks>A modified dictionary object</remarks>
    Private Function BuildQueriesForChildren(ByVal TablePK As Integer, ByVal BaseQuery As String) As Dictionary(Of Integer, String)
        ' For each relationship whose parent is TablePK, builds a SELECT of the child's ranked
        ' columns filtered by 'foreign key IN (SELECT parent key' followed by BaseQuery, whose
        ' trailing ')' closes the subquery. Results are keyed by child table key, so two
        ' relationships to the same child throw on Add.
        Dim dr As DataRow
        Dim ItemSelectQueries As New Dictionary(Of Integer, String)
        Dim tblBO As New DBETablesBO
        Dim DDrow As DataRow
        Dim dtRelationships As DataTable

        Dim SelectCLTable As String
        Dim SelectCLField As String
        Dim ColumnName As String
        Dim FieldSB As System.Text.StringBuilder


        '' Get the parent table record
        DDrow = GetDataTable("SELECT * FROM DBETables WHERE tbl_pk = " & TablePK.ToString).Rows(0)

        '' Query to get relationships
        dtRelationships = GetDataTable("SELECT DBERelationships.*, tbl_name, tbl_schema, fld_name FROM DBERelationships, DBEFields, DBETables " & _
                                       "WHERE rl_foreignkeyfield = fld_pk " & _
                                       "AND rl_foreignkeytable = tbl_pk " & _
                                       "AND rl_primarykeytable = " & TablePK.ToString)

        Dim SelectTable As String = DDrow("tbl_schema").ToString & "." & DDrow("tbl_name").ToString


        '' For each relationship (child) record, create a query that filters based on the parent query.
        For Each dr In dtRelationships.Rows
            ' A new builder for each relationship, so column lists do not carry over from one
            ' child to the next.
            FieldSB = New System.Text.StringBuilder(1024)
            SelectCLTable = dr("tbl_schema").ToString & "." & dr("tbl_name").ToString
            SelectCLField = dr("fld_name").ToString

            '' Get the name of the parent field
            '' Primary key may not be the first column to be inserted.
            ColumnName = CType(ExecuteScalar("SELECT fld_name FROM DBEFields WHERE fld_pk = " & dr("rl_primarykeyfield").ToString), String)

            ' Lists the columns of the child table, the foreign key side, in rank order.
            For Each col As String In tblBO.GetColumnsInRankOrder(CType(dr("rl_foreignkeytable"), Integer))
                FieldSB.Append("[")
                FieldSB.Append(col)
                FieldSB.Append("], ")
            Next

            ' Trims the final ', '; an empty column list would make Length negative and throw
            ' ArgumentOutOfRangeException.
            FieldSB.Length -= 2

            ' Unlike the bracketed select list, the foreign key and parent key column names go
            ' into the WHERE clause unbracketed.
            ItemSelectQueries.Add(CType(dr("rl_foreignkeytable"), Integer), "SELECT " & FieldSB.ToString & " FROM " & SelectCLTable & " WHERE " & _
                                   SelectCLField & " IN (SELECT " & ColumnName & BaseQuery)
        Next

        ' Releases the helper object; the built query strings stay in ItemSelectQueries.
        tblBO.Dispose()

        Return ItemSelectQueries

    End Function

#End Region

#Region "Hand written code."

    ''' <summary>
    ''' Gets the count of the specified Deployment Data based on the profile primary key
    ''' </summary>
    ''' <param name="ProfilePK"></param>
    ''' <param name="DeployDataName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDeploymentDataCount(ByVal ProfilePK As Integer, ByVal DeployDataName As String) As Integer
        ' Counts other records in the same profile that have this name. Example: editing record 7
        ' named Nightly in profile 3 counts rows with dd_dbe_pk 3 and dd_name Nightly whose dd_pk
        ' is not 7, so saving a record again does not count it against itself.
        Dim cmd As New System.Data.SqlClient.SqlCommand
        Dim pk As Integer

        ' A Count of 0 means no current row, so dd_pk cannot be read; -1 is used as the excluded
        ' key instead.
        If MyBase.Count = 0 Then
            pk = -1
        Else
            pk = Me.dd_pk
        End If

        ' All three values travel as parameters, so the name is compared as data and is not
        ' spliced into the SQL text.
        cmd.CommandText = "SELECT Count(*) FROM DBEDeploymentData WHERE dd_pk != @dd_pk AND dd_dbe_pk=@dd_dbe_pk AND dd_name=@dd_name"

        cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dd_pk", SqlDbType.Int))
        cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dd_dbe_pk", SqlDbType.Int))
        ' VarChar matches the AnsiString mapping of dd_name in FieldDbTypes.
        cmd.Parameters.Add(New System.Data.SqlClient.SqlParameter("@dd_name", SqlDbType.VarChar))

        cmd.Parameters("@dd_pk").Value = pk
        cmd.Parameters("@dd_dbe_pk").Value = ProfilePK
        cmd.Parameters("@dd_name").Value = DeployDataName


        ' COUNT(*) yields one number, which is cast to Integer for the rule check.
        Return CType(ExecuteScalar(cmd), Integer)

    End Function

    ''' <summary>
    ''' Handler for the base's CheckRulesOnCurrentRow event. It checks the duplicate name first,
    ''' then the credentials, then the file. Each failure adds a broken rule and checking continues,
    ''' so several rules can fail on one save attempt.
    ''' </summary>
    Private Sub DBEDeploymentDataBO_CheckRulesOnCurrentRow(e As CheckRulesEventArgs) Handles MyBase.CheckRulesOnCurrentRow

        ' Passes the row's own profile key and name; the current record's key is excluded inside
        ' GetDeploymentDataCount.
        If Me.GetDeploymentDataCount(Me.dd_dbe_pk, Me.dd_name) > 0 Then
            AddBrokenRule("dd_name", "A deployment package with this name already exists.")
        End If

        '' Check user name and password if necessary.
        CheckSQLSecuritySettings()

        '' Verify connection
        VerifyConnection()

    End Sub

    ''' <summary>
    ''' Defaults for a new record: dd_type 1, Windows authentication on, a no-action merge, all
    ''' child levels and the current local time. With Windows authentication on, the credential
    ''' checks add no rules until a user turns it off.
    ''' </summary>
    Private Sub DBEDeploymentDataBO_SetDefaultValues() Handles MyBase.SetDefaultValues

        '' Set default deployment type
        Me.dd_type = 1

        '' Set to windows authentication
        Me.dd_windowsauth = True

        '' Set default merge type
        Me.dd_mergetype = DBEDeploymentMergeType.NoAction

        '' Use all child levels
        Me.dd_childlevels = DBEDeploymentChildrenLevels.All

        '' set current time
        Me.dd_created = System.DateTime.Now

    End Sub

    ''' <summary>
    ''' Only the XML file import type is checked here; any other dd_type adds no rule.
    ''' </summary>
    Private Sub VerifyConnection()

        ' CType converts the stored integer to the import-type enum without a range check, so an
        ' unknown number simply fails to match XMLFile.
        Dim defType As DBEDeploymentDataImportType = CType(Me.dd_type, DBEDeploymentDataImportType)

        '' SQL Stuff already verified above.


        '' See if the file exists is the deployment type is an XML file
        If defType = DBEDeploymentDataImportType.XMLFile Then
            ' File.Exists returns False for an empty path, a missing file, or a file the process
            ' cannot access, so each of those breaks the rule.
            If IO.File.Exists(Me.dd_serverorfilename) = False Then
                AddBrokenRule("dd_serverorfilename", "The specified file could not be located.  Make sure the file exists and try again.")

            End If

        End If



    End Sub

    ''' <summary>
    ''' Applies only with SQL authentication. Because of Trim, whitespace-only values count as
    ''' blank. The two fields are checked independently, so both rules can be added together.
    ''' </summary>
    Private Sub CheckSQLSecuritySettings()
        If Me.dd_windowsauth = False Then
            If Me.dd_username.Trim.Length = 0 Then
                AddBrokenRule("dd_username", "A user must be specified when using SQL security.")
            End If

            If Me.dd_password.Trim.Length = 0 Then
                AddBrokenRule("dd_password", "A password must be specified for the user name.")
            End If
        End If
    End Sub

#End Region



End Class
