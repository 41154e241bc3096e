' Maps one database table of profile records to a strongly typed business object. Each column gets
' a property that reads and writes the current row, and several parallel metadata tables (column
' list, schema columns, field enum, types, lengths and property descriptors) are kept for the
' inherited business layer to read. The shared constructor builds that metadata once per process,
' and every instance shares the same objects. Rows are loaded by the fill methods, which pass
' SELECT text to FillDataTable, and are edited through the properties or through FieldDescriptor
' objects. When the base raises CheckRulesOnCurrentRow, the handler checks title uniqueness,
' version and package folder, and the SetDefaultValues handler supplies starting values.
Option Strict On
Option Explicit On

Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.IO.Compression
Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' Every column appears in several parallel lists: AllFieldNames, CreateTableSchema, the field
''' enum, the typed properties, both Select blocks in FieldDescriptor and each table in the shared
''' constructor. Adding, renaming or reordering a column means changing all of them the same way and
''' in the same order.
''' </summary>
Public Class DBEProfileBO
    Inherits BusinessLayer

#Region "Custom Fields"

#End Region 'Custom Fields

    ''' <summary>
    ''' MyBase.New must be the first statement in a Visual Basic constructor. InitializeComponent
    ''' then registers the required fields and the concurrency option on this instance.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Container.Add registers this object with the container, so disposing the container disposes
    ''' it too. A Nothing container throws NullReferenceException before InitializeComponent runs,
    ''' leaving the required fields unregistered.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        Me.InitializeComponent()
    End Sub

#Region " Component Designer generated code "

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit Dispose call and only if one
        ' was created. The base Dispose runs in both cases, so its own cleanup is never skipped.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'NOTE TO DEVELOPERS:
        ' You may ignore validations by clearing the
        ' RequiredFields collection.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim dbe_titleField As New RequiredField
        Dim dbe_descriptionField As New RequiredField
        Dim dbe_PackageLocationField As New RequiredField
        Dim dbe_PackageNameField As New RequiredField

        dbe_titleField.FieldName = "dbe_title"
        dbe_titleField.FieldType = SqlDbType.Text

        dbe_descriptionField.FieldName = "dbe_desc"
        dbe_descriptionField.FieldType = SqlDbType.Text

        dbe_PackageLocationField.FieldName = "dbe_PackageLocation"
        dbe_PackageLocationField.FieldType = SqlDbType.Text

        dbe_PackageNameField.FieldName = "dbe_PackageName"
        dbe_PackageNameField.FieldType = SqlDbType.Text


        Me.RequiredFields.AddRange(New RequiredField() {dbe_titleField, dbe_descriptionField, dbe_PackageLocationField, dbe_PackageNameField})
        Me.UpdateConcurrencyType = ConcurrencyTypeOptions.None
    End Sub

#End Region

    ''' <summary>
    ''' Hides the RequiredFields property from the UI.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As VelmeNex.StrataFrame.Business.RequiredFieldsCollection
        Get
            ' Both accessors pass straight through to the base, so the value and behavior are
            ' unchanged. The override only carries attributes, and the Hidden serialization
            ' setting also keeps the designer from writing this collection into generated code.
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As VelmeNex.StrataFrame.Business.RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Hides the ParentRelationship property from the UI.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As VelmeNex.StrataFrame.Business.IBusinessParentRelationship
        Get
            ' This is the same pass-through as RequiredFields. The base keeps the value, and only
            ' the designer visibility and serialization attributes differ.
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal Value As VelmeNex.StrataFrame.Business.IBusinessParentRelationship)
            MyBase.ParentRelationship = Value
        End Set
    End Property

    ''' <summary>
    ''' Override the AllFieldNames property.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            ' GetAll and FillAllByCategory use this column list. Each name is bracketed and joined
            ' by commas with no trailing comma. The order matches CreateTableSchema and the field
            ' enum, so result ordinals line up with enum values (dbe_pk is 0 and dbe_timestamp is
            ' 14).
            Return _
            "[dbe_pk]" & "," & _
            "[dbe_title]" & "," & _
            "[dbe_Category]" & "," & _
            "[dbe_desc]" & "," & _
            "[dbe_profileversion]" & "," & _
            "[dbe_databaseversion]" & "," & _
            "[dbe_tableversion]" & "," & _
            "[dbe_packagelocation]" & "," & _
            "[dbe_packagename]" & "," & _
            "[dbe_packagepassword]" & "," & _
            "[dbe_packagedata]" & "," & _
            "[dbe_PackageCompression]" & "," & _
            "[dbe_omitdeptypes]" & "," & _
            "[dbe_allownulldefault]" & "," & _
            "[dbe_timestamp]"
        End Get
    End Property

    ''' <summary>
    ''' Overrides the Database property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    ''' <summary>
    ''' Overrides the PrimaryKeyFields property.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared _PrimaryKeyFields() As String = {"dbe_pk"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            ' The same shared array is returned to every caller. Writing into the returned array
            ' would change the key list for all instances of this class.
            Return _PrimaryKeyFields
        End Get
    End Property

    ''' <summary>
    ''' Overrides the TableName property.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TableName() As String
        Get
            ' TableName and TableSchema are not used by FillWithDistinctCategories or
            ' GetTitleCount, which write the table name directly. Renaming the table means
            ' changing those queries as well.
            Return "DBEProfile"
        End Get
    End Property

    ''' <summary>
    ''' Overrides the TableSchema property.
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
    ''' Overrides the CreateTableSchema method.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CreateTableSchema() As DataColumn()
        ' Builds the in-memory columns in the same order as AllFieldNames. The .NET types here
        ' must agree with the CType conversions in the property getters. dbe_PackageCompression is
        ' held as Int32 and becomes CompressionType only inside its property.
        Return New DataColumn() { _
                   New DataColumn("dbe_pk", GetType(Integer)), _
                   New DataColumn("dbe_title", GetType(String)), _
                   New DataColumn("dbe_Category", GetType(String)), _
                   New DataColumn("dbe_desc", GetType(String)), _
                   New DataColumn("dbe_profileversion", GetType(Integer)), _
                   New DataColumn("dbe_databaseversion", GetType(Integer)), _
                   New DataColumn("dbe_tableversion", GetType(Integer)), _
                   New DataColumn("dbe_packagelocation", GetType(String)), _
                   New DataColumn("dbe_packagename", GetType(String)), _
                   New DataColumn("dbe_packagepassword", GetType(String)), _
                   New DataColumn("dbe_packagedata", GetType(Int32)), _
                   New DataColumn("dbe_PackageCompression", GetType(Int32)), _
                   New DataColumn("dbe_omitdeptypes", GetType(Boolean)), _
                   New DataColumn("dbe_allownulldefault", GetType(Boolean)), _
                   New DataColumn("dbe_timestamp", GetType(Date))}
    End Function

    ' * Field enumeration that provides named constants for each field, that
    ' * can be used as a substitute for the field name. Typically, the enumeration
    ' * is used in code to avoid hard-coded strings, and in parameters to
    ' * validation functions.
    ' * The enumeration is ordered the same as the field ordinal, allowing
    ' * conversion from Integer to the enumeration to be used when looping through
    ' * the fields collection.
    Public Enum DBEProfileBOFieldNames
        ''' <summary>
        ''' Values count up from 0 in declaration order, so dbe_pk is 0 and dbe_timestamp is 14,
        ''' matching each column's position in AllFieldNames and CreateTableSchema. Integers can
        ''' therefore be converted to these values while looping over fields.
        ''' </summary>
        dbe_pk
        dbe_title
        dbe_Category
        dbe_desc
        dbe_profileversion
        dbe_databaseversion
        dbe_tableversion
        dbe_packagelocation
        dbe_packagename
        dbe_packagepassword
        dbe_packagedata
        dbe_PackageCompression
        dbe_omitdeptypes
        dbe_allownulldefault
        dbe_timestamp
        ''' <summary>
        ''' CUSTOM_FIELD is 15, one past the last column. It has no property, so both
        ''' FieldDescriptor Select blocks fall through to their Case Else and throw for it.
        ''' </summary>
        CUSTOM_FIELD
    End Enum

    ' * Adds a broken rule to the RuleBrokenRules collection given a field
    ' * name enum and a custom message.
    ' ** Do not add broken rules for other rules. **
    ' ** These will be added during the call to Validate.
    ' ** Adding broken rules in response to other rules may
    ' ** cause rules be processed repeatedly and cause
    ' ** incorrect results.
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEProfileBOFieldNames, ByVal ErrorMessage As String)
        ' This overload lets rule code name a field by enum value instead of a string. Both
        ' overloads only forward to the base, which records the message against that field.
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    ''' <summary>
    ''' String overload for naming a field by text, for example one the enum does not list. It
    ''' forwards unchanged, like the enum overload.
    ''' </summary>
    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    ' * Adds a broken rule to the RuleBrokenRules collection given a field
    ' * name enum and a error message key.
    ' ** Do not add broken rules for other rules. **
    ' ** These will be added during the call to Validate.
    ' ** Adding broken rules in response to other rules may
    ' ** cause rules be processed repeatedly and cause
    ' ** incorrect results.
    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEProfileBOFieldNames, ByVal ErrorMessageKey As String)
        ' Takes a message key rather than message text. The key is passed to the base unchanged,
        ' in both the enum and string forms.
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Each shared field here is filled once by the shared constructor, and its property returns
    ''' that same instance to every object. Adding to or removing from a returned list or dictionary
    ''' therefore affects all instances.
    ''' </summary>
    Private Shared _AllFieldsList As List(Of String)
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    ''' <summary>
    ''' Maps each column name to an ADO.NET DbType. The text columns use AnsiString, which
    ''' corresponds to the VarChar parameter type that GetTitleCount uses for dbe_title.
    ''' </summary>
    Private Shared _FieldDbTypes As Dictionary(Of String, System.Data.DbType)
    Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, System.Data.DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property

    ''' <summary>
    ''' Keys are column names and values are enum members. It also maps CUSTOM_FIELD, so it holds 16
    ''' entries where the other tables hold 15.
    ''' </summary>
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property

    ''' <summary>
    ''' Holds one size value per column. For example, dbe_title is listed at 100, dbe_packagename at
    ''' 100 and dbe_packagepassword at 20.
    ''' </summary>
    Private Shared _FieldLengths As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property

    ''' <summary>
    ''' Holds one integer code per column, filled alongside the other tables. Columns of the same
    ''' kind share a code; for example, every text column carries the same value.
    ''' </summary>
    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    ''' <summary>
    ''' The shared constructor creates this dictionary with capacity 15 but adds nothing, so no
    ''' column has a permission key entry.
    ''' </summary>
    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
    Public Overrides ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

#Region "Properties"

    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Primary Key"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_pk() As Integer
        Get
            ' Every field getter reads straight from CurrentRow and converts with CType. If the
            ' column holds DBNull, the conversion throws InvalidCastException, so a row must hold
            ' values before its properties are read.
            Return CType(CurrentRow("dbe_pk"), Int32)
        End Get
        Set(ByVal Value As Integer)
            ' Setters write into the current row without any checks. Rules run only in the
            ' CheckRulesOnCurrentRow handler at the end of the class.
            CurrentRow("dbe_pk") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the title of the profile.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Title"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_title() As String
        Get
            ' The title must be unique across the table. GetTitleCount and the rule handler
            ' enforce this at validation time, not this setter.
            Return CType(CurrentRow("dbe_title"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("dbe_title") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the profile category.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Category"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_Category() As String
        Get
            ' FillAllByCategory uses this column as its first sort key, and it is the only column
            ' FillWithDistinctCategories returns.
            Return CType(CurrentRow("dbe_Category"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("dbe_Category") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the profile description.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Description"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_desc() As String
        Get
            Return CType(CurrentRow("dbe_desc"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("dbe_desc") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the version of the profile.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Profile Version"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_profileversion() As Integer
        Get
            ' The value must be at least 1 to pass validation, and SetDefaultValues starts new
            ' records at 1.
            Return CType(CurrentRow("dbe_profileversion"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbe_profileversion") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the database version stamp of the profile.
    ''' This value indicates the database version when the profile
    ''' was saved.  This value has no significance to the normal
    ''' operation of the DBE.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Database Version"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_databaseversion() As Integer
        Get
            Return CType(CurrentRow("dbe_databaseversion"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbe_databaseversion") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the table version stamp of the profile.
    ''' This value indicates the tables version stamp when the profile
    ''' was saved.  This value is ultimately compared to the table
    ''' schema version to determine whether the profile is applicable.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Table Version"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_tableversion() As Integer
        Get
            Return CType(CurrentRow("dbe_tableversion"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbe_tableversion") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the file path of the package file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Package Location"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_packagelocation() As String
        Get
            ' Validation requires this to name a folder that exists, checked with
            ' Directory.Exists.
            Return CType(CurrentRow("dbe_packagelocation"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("dbe_packagelocation") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the file name of the package file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Package Name"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_packagename() As String
        Get
            Return CType(CurrentRow("dbe_packagename"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("dbe_packagename") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the package file password.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Package Password"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_packagepassword() As String
        Get
            Return CType(CurrentRow("dbe_packagepassword"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("dbe_packagepassword") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the creation options of the package file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Package Creation Options"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_packagedata() As Integer
        Get
            ' Held as a plain Int32 in both the table schema and this property, with no enum
            ' conversion.
            Return CType(CurrentRow("dbe_packagedata"), Int32)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("dbe_packagedata") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the compression type used in creating the 
    ''' package file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Package Compression Type"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_PackageCompression() As CompressionType
        Get
            ' The column holds an Int32, and this getter converts it to CompressionType.
            ' SetDefaultValues stores -1 cast to this enum.
            Return CType(CurrentRow("dbe_PackageCompression"), CompressionType)
        End Get
        Set(ByVal Value As CompressionType)
            CurrentRow("dbe_PackageCompression") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines whether depreciated
    ''' SQL Server data types should be omitted from the DataFaceSchema.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Omit Depreciated Data Type"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_omitdeptypes() As Boolean
        Get
            Return CType(CurrentRow("dbe_omitdeptypes"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("dbe_omitdeptypes") = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the Allow Null option will be checked by default
    ''' when the profile is created in the DBE.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Determines the default Allow Null setting"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_allownulldefault() As Boolean
        Get
            Return CType(CurrentRow("dbe_allownulldefault"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("dbe_allownulldefault") = Value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the time this profile was last modified.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Time Stamp"), System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property dbe_timestamp() As Date
        Get
            ' SetDefaultValues sets this to Date.Now, which is local time. Nothing in this class
            ' changes it on later edits.
            Return CType(CurrentRow("dbe_timestamp"), Date)
        End Get
        Set(ByVal Value As Date)
            CurrentRow("dbe_timestamp") = Value
        End Set
    End Property

#End Region

    Public Overrides Function GetFieldEnumType() As System.Type
        ' Reports DBEProfileBOFieldNames as the field enum. Its members match the FieldEnums keys
        ' and the FieldDescriptor cases.
        Return GetType(DBEProfileBOFieldNames)
    End Function

    ' * NOTE TO DEVELOPERS:
    ' * Return true for each field for which security resolution
    ' * should be performed. If security resolution should be performed
    ' * for all fields, the RunPermissionResolutionForAllFields method
    ' * can be used.
    ' * If a GetFieldPermission IS NOT overridden,
    ' * the values from GetTablePermission will be used for all fields.
    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        ' Builds the event args typed with this class's field enum, which is the type
        ' OnCheckFieldSecurity casts back to.
        Return New CheckFieldSecurityEventArgs(Of DBEProfileBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function
    ''' <summary>
    ''' Shadows the base event, so subscribers receive args typed with DBEProfileBOFieldNames
    ''' instead of the base args type.
    ''' </summary>
    Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEProfileBOFieldNames))
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        ' The CType expects args built by CreateNewFieldSecurityEventArgs. Args of any other type
        ' would make this throw InvalidCastException before the event is raised.
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEProfileBOFieldNames)))
    End Sub

#Region " Custom Descriptors "

    ''' <summary>
    ''' Describes one column for data binding. It stores the enum member and .NET type, and GetValue
    ''' and SetValue switch on that member to call the matching typed property. Bound access
    ''' therefore goes through the same CurrentRow conversions as direct code.
    ''' </summary>
    Private Class FieldDescriptor

        Inherits FieldPropertyDescriptor(Of DBEProfileBOFieldNames)

        ''' <summary>
        ''' One Type object is shared by every descriptor instance and returned by ComponentType.
        ''' </summary>
        Private Shared _ComponentType As Type = GetType(DBEProfileBO)

        Public Sub New(ByVal field As DBEProfileBOFieldNames, ByVal fieldType As Type)
            MyBase.New(field, fieldType)
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' DirectCast requires the component to be a DBEProfileBO. Any other object throws
            ' InvalidCastException before the Select runs.
            Dim bo As DBEProfileBO = DirectCast(component, DBEProfileBO)

            Select Case MyBase.Field
                Case DBEProfileBOFieldNames.dbe_pk
                    Return bo.dbe_pk

                Case DBEProfileBOFieldNames.dbe_title
                    Return bo.dbe_title

                Case DBEProfileBOFieldNames.dbe_Category
                    Return bo.dbe_Category

                Case DBEProfileBOFieldNames.dbe_desc
                    Return bo.dbe_desc

                Case DBEProfileBOFieldNames.dbe_profileversion
                    Return bo.dbe_profileversion

                Case DBEProfileBOFieldNames.dbe_databaseversion
                    Return bo.dbe_databaseversion

                Case DBEProfileBOFieldNames.dbe_tableversion
                    Return bo.dbe_tableversion

                Case DBEProfileBOFieldNames.dbe_packagelocation
                    Return bo.dbe_packagelocation

                Case DBEProfileBOFieldNames.dbe_packagename
                    Return bo.dbe_packagename

                Case DBEProfileBOFieldNames.dbe_packagepassword
                    Return bo.dbe_packagepassword

                Case DBEProfileBOFieldNames.dbe_packagedata
                    Return bo.dbe_packagedata

                Case DBEProfileBOFieldNames.dbe_PackageCompression
                    Return bo.dbe_PackageCompression

                Case DBEProfileBOFieldNames.dbe_omitdeptypes
                    Return bo.dbe_omitdeptypes

                Case DBEProfileBOFieldNames.dbe_allownulldefault
                    Return bo.dbe_allownulldefault

                Case DBEProfileBOFieldNames.dbe_timestamp
                    Return bo.dbe_timestamp

                ' Reached only for CUSTOM_FIELD or an integer outside the enum's range, since
                ' every column has its own case above.
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The incoming Object is converted with CInt, CStr, CBool, CDate or CType before
            ' assignment. For example, the string "42" becomes 42 for dbe_profileversion, while
            ' text that is not a number throws InvalidCastException.
            Dim bo As DBEProfileBO = DirectCast(component, DBEProfileBO)

            Select Case MyBase.Field
                Case DBEProfileBOFieldNames.dbe_pk
                    bo.dbe_pk = CInt(value)

                Case DBEProfileBOFieldNames.dbe_title
                    bo.dbe_title = CStr(value)

                Case DBEProfileBOFieldNames.dbe_Category
                    bo.dbe_Category = CStr(value)

                Case DBEProfileBOFieldNames.dbe_desc
                    bo.dbe_desc = CStr(value)

                Case DBEProfileBOFieldNames.dbe_profileversion
                    bo.dbe_profileversion = CInt(value)

                Case DBEProfileBOFieldNames.dbe_databaseversion
                    bo.dbe_databaseversion = CInt(value)

                Case DBEProfileBOFieldNames.dbe_tableversion
                    bo.dbe_tableversion = CInt(value)

                Case DBEProfileBOFieldNames.dbe_packagelocation
                    bo.dbe_packagelocation = CStr(value)

                Case DBEProfileBOFieldNames.dbe_packagename
                    bo.dbe_packagename = CStr(value)

                Case DBEProfileBOFieldNames.dbe_packagepassword
                    bo.dbe_packagepassword = CStr(value)

                Case DBEProfileBOFieldNames.dbe_packagedata
                    bo.dbe_packagedata = CInt(value)

                Case DBEProfileBOFieldNames.dbe_PackageCompression
                    bo.dbe_PackageCompression = CType(value, CompressionType)

                Case DBEProfileBOFieldNames.dbe_omitdeptypes
                    bo.dbe_omitdeptypes = CBool(value)

                Case DBEProfileBOFieldNames.dbe_allownulldefault
                    bo.dbe_allownulldefault = CBool(value)

                Case DBEProfileBOFieldNames.dbe_timestamp
                    bo.dbe_timestamp = CDate(value)

                ' Mirrors GetValue: CUSTOM_FIELD has no property to assign, so it throws here too.
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Sub

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return FieldDescriptor._ComponentType
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This flag is Shared, so it is tracked once per process rather than per instance.
    ''' </summary>
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            ' Reading this property changes it. The first read, from any instance, returns False
            ' and sets the flag, and every later read returns True.
            Dim Evaluated As Boolean = _AreCustomDescriptorsEvaluated

            _AreCustomDescriptorsEvaluated = True

            Return Evaluated
        End Get
    End Property

    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary

    ''' <summary>
    ''' Runs once, before the class is first used, and builds every shared metadata table, so all
    ''' instances share one set. The Adds in each table follow the field enum order.
    ''' </summary>
    Shared Sub New()
        ' 20 is only a starting capacity; 15 descriptors are added.
        _PropertyDescriptors = New PropertyDescriptorDictionary(20)
        _PropertyDescriptors.Add("dbe_pk", New FieldDescriptor(DBEProfileBOFieldNames.dbe_pk, GetType(Integer)))
        _PropertyDescriptors.Add("dbe_title", New FieldDescriptor(DBEProfileBOFieldNames.dbe_title, GetType(String)))
        _PropertyDescriptors.Add("dbe_Category", New FieldDescriptor(DBEProfileBOFieldNames.dbe_Category, GetType(String)))
        _PropertyDescriptors.Add("dbe_desc", New FieldDescriptor(DBEProfileBOFieldNames.dbe_desc, GetType(String)))
        _PropertyDescriptors.Add("dbe_profileversion", New FieldDescriptor(DBEProfileBOFieldNames.dbe_profileversion, GetType(Integer)))
        _PropertyDescriptors.Add("dbe_databaseversion", New FieldDescriptor(DBEProfileBOFieldNames.dbe_databaseversion, GetType(Integer)))
        _PropertyDescriptors.Add("dbe_tableversion", New FieldDescriptor(DBEProfileBOFieldNames.dbe_tableversion, GetType(Integer)))
        _PropertyDescriptors.Add("dbe_packagelocation", New FieldDescriptor(DBEProfileBOFieldNames.dbe_packagelocation, GetType(String)))
        _PropertyDescriptors.Add("dbe_packagename", New FieldDescriptor(DBEProfileBOFieldNames.dbe_packagename, GetType(String)))
        _PropertyDescriptors.Add("dbe_packagepassword", New FieldDescriptor(DBEProfileBOFieldNames.dbe_packagepassword, GetType(String)))
        _PropertyDescriptors.Add("dbe_packagedata", New FieldDescriptor(DBEProfileBOFieldNames.dbe_packagedata, GetType(Integer)))
        ' The descriptor type is CompressionType to match the property, even though
        ' CreateTableSchema declares this column as Int32.
        _PropertyDescriptors.Add("dbe_PackageCompression", New FieldDescriptor(DBEProfileBOFieldNames.dbe_PackageCompression, GetType(CompressionType)))
        _PropertyDescriptors.Add("dbe_omitdeptypes", New FieldDescriptor(DBEProfileBOFieldNames.dbe_omitdeptypes, GetType(Boolean)))
        _PropertyDescriptors.Add("dbe_allownulldefault", New FieldDescriptor(DBEProfileBOFieldNames.dbe_allownulldefault, GetType(Boolean)))
        _PropertyDescriptors.Add("dbe_timestamp", New FieldDescriptor(DBEProfileBOFieldNames.dbe_timestamp, GetType(Date)))

        ' Plain column names without brackets, in the same order as AllFieldNames.
        _AllFieldsList = New List(Of String)(15)
        _AllFieldsList.Add("dbe_pk")
        _AllFieldsList.Add("dbe_title")
        _AllFieldsList.Add("dbe_Category")
        _AllFieldsList.Add("dbe_desc")
        _AllFieldsList.Add("dbe_profileversion")
        _AllFieldsList.Add("dbe_databaseversion")
        _AllFieldsList.Add("dbe_tableversion")
        _AllFieldsList.Add("dbe_packagelocation")
        _AllFieldsList.Add("dbe_packagename")
        _AllFieldsList.Add("dbe_packagepassword")
        _AllFieldsList.Add("dbe_packagedata")
        _AllFieldsList.Add("dbe_PackageCompression")
        _AllFieldsList.Add("dbe_omitdeptypes")
        _AllFieldsList.Add("dbe_allownulldefault")
        _AllFieldsList.Add("dbe_timestamp")

        _FieldDbTypes = New Dictionary(Of String, System.Data.DbType)(15)
        _FieldDbTypes.Add("dbe_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("dbe_title", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("dbe_Category", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("dbe_desc", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("dbe_profileversion", System.Data.DbType.Int32)
        _FieldDbTypes.Add("dbe_databaseversion", System.Data.DbType.Int32)
        _FieldDbTypes.Add("dbe_tableversion", System.Data.DbType.Int32)
        _FieldDbTypes.Add("dbe_packagelocation", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("dbe_packagename", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("dbe_packagepassword", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("dbe_packagedata", System.Data.DbType.Int32)
        _FieldDbTypes.Add("dbe_PackageCompression", System.Data.DbType.Int32)
        _FieldDbTypes.Add("dbe_omitdeptypes", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("dbe_allownulldefault", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("dbe_timestamp", System.Data.DbType.DateTime)

        _FieldEnums = New BusinessLayerFieldEnumDictionary(16)
        _FieldEnums.Add("dbe_pk", DBEProfileBOFieldNames.dbe_pk)
        _FieldEnums.Add("dbe_title", DBEProfileBOFieldNames.dbe_title)
        _FieldEnums.Add("dbe_Category", DBEProfileBOFieldNames.dbe_Category)
        _FieldEnums.Add("dbe_desc", DBEProfileBOFieldNames.dbe_desc)
        _FieldEnums.Add("dbe_profileversion", DBEProfileBOFieldNames.dbe_profileversion)
        _FieldEnums.Add("dbe_databaseversion", DBEProfileBOFieldNames.dbe_databaseversion)
        _FieldEnums.Add("dbe_tableversion", DBEProfileBOFieldNames.dbe_tableversion)
        _FieldEnums.Add("dbe_packagelocation", DBEProfileBOFieldNames.dbe_packagelocation)
        _FieldEnums.Add("dbe_packagename", DBEProfileBOFieldNames.dbe_packagename)
        _FieldEnums.Add("dbe_packagepassword", DBEProfileBOFieldNames.dbe_packagepassword)
        _FieldEnums.Add("dbe_packagedata", DBEProfileBOFieldNames.dbe_packagedata)
        _FieldEnums.Add("dbe_PackageCompression", DBEProfileBOFieldNames.dbe_PackageCompression)
        _FieldEnums.Add("dbe_omitdeptypes", DBEProfileBOFieldNames.dbe_omitdeptypes)
        _FieldEnums.Add("dbe_allownulldefault", DBEProfileBOFieldNames.dbe_allownulldefault)
        _FieldEnums.Add("dbe_timestamp", DBEProfileBOFieldNames.dbe_timestamp)
        _FieldEnums.Add("CUSTOM_FIELD", DBEProfileBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Dictionary(Of String, Integer)(15)
        _FieldLengths.Add("dbe_pk", 4)
        _FieldLengths.Add("dbe_title", 100)
        _FieldLengths.Add("dbe_Category", 512)
        _FieldLengths.Add("dbe_desc", -1)
        _FieldLengths.Add("dbe_profileversion", 4)
        _FieldLengths.Add("dbe_databaseversion", 4)
        _FieldLengths.Add("dbe_tableversion", 4)
        _FieldLengths.Add("dbe_packagelocation", -1)
        _FieldLengths.Add("dbe_packagename", 100)
        _FieldLengths.Add("dbe_packagepassword", 20)
        _FieldLengths.Add("dbe_packagedata", 4)
        _FieldLengths.Add("dbe_PackageCompression", 4)
        _FieldLengths.Add("dbe_omitdeptypes", 10)
        _FieldLengths.Add("dbe_allownulldefault", 1)
        _FieldLengths.Add("dbe_timestamp", 8)

        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(15)
        _FieldNativeDbTypes.Add("dbe_pk", 8)
        _FieldNativeDbTypes.Add("dbe_title", 22)
        _FieldNativeDbTypes.Add("dbe_Category", 22)
        _FieldNativeDbTypes.Add("dbe_desc", 22)
        _FieldNativeDbTypes.Add("dbe_profileversion", 8)
        _FieldNativeDbTypes.Add("dbe_databaseversion", 8)
        _FieldNativeDbTypes.Add("dbe_tableversion", 8)
        _FieldNativeDbTypes.Add("dbe_packagelocation", 22)
        _FieldNativeDbTypes.Add("dbe_packagename", 22)
        _FieldNativeDbTypes.Add("dbe_packagepassword", 22)
        _FieldNativeDbTypes.Add("dbe_packagedata", 8)
        _FieldNativeDbTypes.Add("dbe_PackageCompression", 8)
        _FieldNativeDbTypes.Add("dbe_omitdeptypes", 2)
        _FieldNativeDbTypes.Add("dbe_allownulldefault", 2)
        _FieldNativeDbTypes.Add("dbe_timestamp", 4)

        _FieldPermissionKeys = New Dictionary(Of String, String)(15)
    End Sub

    Protected Overrides ReadOnly Property PropertyDescriptors() As VelmeNex.StrataFrame.Business.PropertyDescriptorDictionary
        Get
            ' Returns the shared dictionary from the shared constructor, so every instance binds
            ' through the same descriptor objects.
            Return DBEProfileBO._PropertyDescriptors
        End Get
    End Property

#End Region 'Custom Descriptors

#Region " Custom Methods "

    ' * Retrieves all fields of all records from the database.
    Public Sub GetAll()
        ' Loads every row with the full column list. There is no WHERE clause, so the whole table
        ' is read.
        Me.FillDataTable("SELECT " & Me.AllFieldNames & " FROM " & Me.TableNameAndSchema)
    End Sub

    Public Sub FillAllByCategory()
        ' Sorts by category, then by title within each category. For example, rows (B, x), (A, z)
        ' and (A, y) come back as (A, y), (A, z), (B, x).
        Me.FillDataTable("SELECT " & Me.AllFieldNames & " FROM " & Me.TableNameAndSchema & " ORDER BY dbe_Category, dbe_title")
    End Sub

    Public Sub FillWithDistinctCategories()
        ' Returns only dbe_Category, one row per distinct value in ascending order. The table name
        ' is written directly rather than taken from TableNameAndSchema.
        Me.FillDataTable("SELECT DISTINCT dbe_Category FROM DBEProfile ORDER BY dbe_Category")
    End Sub

    ''' <summary>
    ''' Counts other rows that already use the current record's title. The current key is excluded
    ''' so a saved record is not counted against itself. With dbe_pk 7 and title "Sales", the query
    ''' returns how many rows other than 7 are titled "Sales".
    ''' </summary>
    Public Function GetTitleCount() As Integer
        Dim Cmd As New SqlCommand
        ' dbe_pk is an Integer, so the appended text is only digits with a possible minus sign.
        ' The title is free text and goes in as a parameter instead.
        Cmd.CommandText = "SELECT Count(*) FROM DBEProfile WHERE dbe_pk != " & Me.dbe_pk.ToString
        Cmd.CommandText += " AND dbe_title=@dbe_title"

        ' VarChar matches the AnsiString DbType listed for this column in the shared constructor.
        Cmd.Parameters.Add(New SqlParameter("@dbe_title", SqlDbType.VarChar))
        Cmd.Parameters("@dbe_title").Value = Me.dbe_title

        ' COUNT(*) always returns one row, so CInt receives a number even when nothing matches, in
        ' which case it is 0.
        Return CInt(Me.ExecuteScalar(Cmd))
    End Function

    ''' <summary>
    ''' Each check runs independently, so one pass can record up to three broken rules at once.
    ''' </summary>
    Private Sub DBEProfileBO_CheckRulesOnCurrentRow(ByVal e As VelmeNex.StrataFrame.Business.CheckRulesEventArgs) Handles MyBase.CheckRulesOnCurrentRow

        ' Queries the database on every validation of the current row. A count of 1 or more means
        ' another record already has this title.
        If Me.GetTitleCount > 0 Then
            Me.AddBrokenRule(DBEProfileBOFieldNames.dbe_title, "A profile with this name already exists.")
        End If

        ' A version of 0 or any negative value fails. Version 1, the default from
        ' SetDefaultValues, passes.
        If Me.dbe_profileversion < 1 Then
            Me.AddBrokenRule(DBEProfileBOFieldNames.dbe_profileversion, "The profile version must be greater than zero.")
        End If

        ' Directory.Exists returns False for an empty or Nothing path and for a path that names a
        ' file, so a blank location or a file path also fails this rule.
        If Not Directory.Exists(Me.dbe_packagelocation) Then
            Me.AddBrokenRule(DBEProfileBOFieldNames.dbe_packagelocation, "The specified package output folder is invalid.")
        End If
    End Sub

    ''' <summary>
    ''' Sets version 1, which passes the version rule above, and turns both flags on. Title,
    ''' description, category and package location are not set here, so they must be filled before
    ''' the rules and required fields are satisfied.
    ''' </summary>
    Private Sub DBEProfileBO_SetDefaultValues() Handles MyBase.SetDefaultValues
        Me.dbe_profileversion = 1
        Me.dbe_timestamp = Date.Now
        Me.dbe_omitdeptypes = True
        Me.dbe_allownulldefault = True
        ' Stores -1 converted to CompressionType. Because the column is declared Int32, the row
        ' keeps it as -1.
        Me.dbe_PackageCompression = CType(-1, CompressionType)
    End Sub

#End Region 'Custom Methods

End Class
