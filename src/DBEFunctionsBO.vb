' Maps rows of the dbo.DBEFunctions table, each holding a function's schema, name, description,
' pre-creation script, body, bind flag, creation time and priority under a parent database row.
' The shared constructor builds the per-column metadata once, and the base layer reads it through
' the overridden properties. Typed properties read and write columns of CurrentRow, and
' FieldDescriptor sends property-descriptor reads and writes through those same properties. Every
' constructor calls InitializeComponent, which links udf_db_pk to the parent's db_pk, and then
' AddHandlers, which wires the name checks and the defaults for new rows. The Fill methods and
' GetFunctionNameCount run parameterized SQL through the base layer.
Option Explicit On
Option Strict On

Imports System.Text.RegularExpressions

<Serializable()> _
Public Class DBEFunctionsBO
Inherits BusinessLayer
Implements IProfile

#Region "  Field Name enumeration"

''' <summary>
''' Member names match the column names exactly, because the metadata tables key on the same
''' strings. CUSTOM_FIELD is registered only in _FieldEnums. It has no descriptor, column or
''' property, and FieldDescriptor sends it to Case Else, which throws.
''' </summary>
Public Enum DBEFunctionsBOFieldNames
  udf_pk
  udf_db_pk
  udf_Priority
  udf_Schema
  udf_Name
  udf_Description
  udf_PreCreate
  udf_Procedure
  udf_BindToSchema
  udf_CreatedAt
  [CUSTOM_FIELD]
End Enum

#End Region

#Region " Component Designer generated code "

Private components As System.ComponentModel.IContainer

<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Protected Overrides Sub Dispose(ByVal disposing As Boolean)
  ' The container is released only on an explicit Dispose (disposing True) and only when one
  ' exists; the base class is always disposed afterwards.
  If disposing AndAlso components IsNot Nothing Then
    components.Dispose()
  End If
  MyBase.Dispose(disposing)
End Sub

<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Private Sub InitializeComponent()
  Dim relationship As BusinessParentRelationship = New BusinessParentRelationship

  relationship.ForeignKeyField = New String() {"udf_db_pk"}
  relationship.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEDatabasesBO"
  relationship.ParentPrimaryKeyField = New String() {"db_pk"}
  Me.ParentRelationship = relationship
  Me.UpdateConcurrencyType = Data.ConcurrencyTypeOptions.Disabled
End Sub

#End Region

#Region " Shared Class metadata "

''' <summary>
''' PrimaryKeyFields returns this shared array itself, so every instance and caller sees the same
''' single-element array.
''' </summary>
Private Shared _PrimaryKeyFields() As String = New String() {"udf_pk"}
Private Shared _AllFieldsList As List(Of String)
Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
Private Shared _FieldLengths As Dictionary(Of String, Integer)
Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
''' <summary>
''' This flag is shared by all instances and is only ever flipped to True, by the
''' AreCustomDescriptorsEvaluated getter.
''' </summary>
Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
''' <summary>
''' The capacity is 15, but the shared constructor adds ten descriptors, one per column.
''' </summary>
Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(15)

''' <summary>
''' Runs once for the type, before first use, so every instance shares these tables. Each table is
''' keyed by the same ten column names. Adding a column means editing every table here, plus the
''' enum, AllFieldNames, CreateTableSchema, a typed property and both FieldDescriptor Select blocks.
''' </summary>
Shared Sub New()
  _PropertyDescriptors.Add("udf_pk", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_pk, GetType(Integer)))
  _PropertyDescriptors.Add("udf_db_pk", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_db_pk, GetType(Integer)))
  _PropertyDescriptors.Add("udf_Priority", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_Priority, GetType(Integer)))
  _PropertyDescriptors.Add("udf_Schema", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_Schema, GetType(String)))
  _PropertyDescriptors.Add("udf_Name", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_Name, GetType(String)))
  _PropertyDescriptors.Add("udf_Description", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_Description, GetType(String)))
  _PropertyDescriptors.Add("udf_PreCreate", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_PreCreate, GetType(String)))
  _PropertyDescriptors.Add("udf_Procedure", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_Procedure, GetType(String)))
  _PropertyDescriptors.Add("udf_BindToSchema", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_BindToSchema, GetType(Boolean)))
  _PropertyDescriptors.Add("udf_CreatedAt", New FieldDescriptor(DBEFunctionsBOFieldNames.udf_CreatedAt, GetType(DateTime)))

  ' The list order matches AllFieldNames and CreateTableSchema, from the key through the
  ' timestamp.
  _AllFieldsList = New List(Of String)(10)
  _AllFieldsList.Add("udf_pk")
  _AllFieldsList.Add("udf_db_pk")
  _AllFieldsList.Add("udf_Priority")
  _AllFieldsList.Add("udf_Schema")
  _AllFieldsList.Add("udf_Name")
  _AllFieldsList.Add("udf_Description")
  _AllFieldsList.Add("udf_PreCreate")
  _AllFieldsList.Add("udf_Procedure")
  _AllFieldsList.Add("udf_BindToSchema")
  _AllFieldsList.Add("udf_CreatedAt")

  ' The DbType for each column agrees with the CLR type given to its FieldDescriptor and
  ' DataColumn, for example Int32 with Integer and DateTime with DateTime.
  _FieldDbTypes = New Dictionary(Of String, DbType)(10)
  _FieldDbTypes.Add("udf_pk", DbType.Int32)
  _FieldDbTypes.Add("udf_db_pk", DbType.Int32)
  _FieldDbTypes.Add("udf_Priority", DbType.Int32)
  _FieldDbTypes.Add("udf_Schema", DbType.String)
  _FieldDbTypes.Add("udf_Name", DbType.String)
  _FieldDbTypes.Add("udf_Description", DbType.String)
  _FieldDbTypes.Add("udf_PreCreate", DbType.String)
  _FieldDbTypes.Add("udf_Procedure", DbType.String)
  _FieldDbTypes.Add("udf_BindToSchema", DbType.Boolean)
  _FieldDbTypes.Add("udf_CreatedAt", DbType.DateTime)

  ' This table holds eleven entries, one more than the others, because CUSTOM_FIELD is added after
  ' the ten columns.
  _FieldEnums = New BusinessLayerFieldEnumDictionary(11)
  _FieldEnums.Add("udf_pk", DBEFunctionsBOFieldNames.udf_pk)
  _FieldEnums.Add("udf_db_pk", DBEFunctionsBOFieldNames.udf_db_pk)
  _FieldEnums.Add("udf_Priority", DBEFunctionsBOFieldNames.udf_Priority)
  _FieldEnums.Add("udf_Schema", DBEFunctionsBOFieldNames.udf_Schema)
  _FieldEnums.Add("udf_Name", DBEFunctionsBOFieldNames.udf_Name)
  _FieldEnums.Add("udf_Description", DBEFunctionsBOFieldNames.udf_Description)
  _FieldEnums.Add("udf_PreCreate", DBEFunctionsBOFieldNames.udf_PreCreate)
  _FieldEnums.Add("udf_Procedure", DBEFunctionsBOFieldNames.udf_Procedure)
  _FieldEnums.Add("udf_BindToSchema", DBEFunctionsBOFieldNames.udf_BindToSchema)
  _FieldEnums.Add("udf_CreatedAt", DBEFunctionsBOFieldNames.udf_CreatedAt)
  _FieldEnums.Add("CUSTOM_FIELD", DBEFunctionsBOFieldNames.CUSTOM_FIELD)

  ' The integer columns carry 4, the same as the byte size of Int32. Schema and name carry 256,
  ' and the three long text columns share the same value as each other.
  _FieldLengths = New Dictionary(Of String, Integer)(10)
  _FieldLengths.Add("udf_pk", 4)
  _FieldLengths.Add("udf_db_pk", 4)
  _FieldLengths.Add("udf_Priority", 4)
  _FieldLengths.Add("udf_Schema", 256)
  _FieldLengths.Add("udf_Name", 256)
  _FieldLengths.Add("udf_Description", -1)
  _FieldLengths.Add("udf_PreCreate", -1)
  _FieldLengths.Add("udf_Procedure", -1)
  _FieldLengths.Add("udf_BindToSchema", 1)
  _FieldLengths.Add("udf_CreatedAt", 8)

  ' Codes are per column. Columns that share a DbType above also share a code here, for example
  ' all five string columns get the same value.
  _FieldNativeDbTypes = New Dictionary(Of String, Integer)(10)
  _FieldNativeDbTypes.Add("udf_pk", 8)
  _FieldNativeDbTypes.Add("udf_db_pk", 8)
  _FieldNativeDbTypes.Add("udf_Priority", 8)
  _FieldNativeDbTypes.Add("udf_Schema", 12)
  _FieldNativeDbTypes.Add("udf_Name", 12)
  _FieldNativeDbTypes.Add("udf_Description", 12)
  _FieldNativeDbTypes.Add("udf_PreCreate", 12)
  _FieldNativeDbTypes.Add("udf_Procedure", 12)
  _FieldNativeDbTypes.Add("udf_BindToSchema", 2)
  _FieldNativeDbTypes.Add("udf_CreatedAt", 4)

  ' Created empty, so no column has a permission key entry.
  _FieldPermissionKeys = New Dictionary(Of String, String)(10)
End Sub

#End Region

#Region " Shared event delegates "

#Region " CheckFieldSecurity event "

Public Delegate Sub CheckFieldSecurityEventHandler(sender As Object, e As CheckFieldSecurityEventArgs(Of DBEFunctionsBOFieldNames))

''' <summary>
''' Shadows hides the base event so handlers receive arguments typed to this class's enum;
''' OnCheckFieldSecurity is the only place it is raised.
''' </summary>
Public Shadows Event CheckFieldSecurity As CheckFieldSecurityEventHandler

#End Region

#End Region

#Region " BusinessLayer overrides "

''' <summary>
''' The override only passes through to the base property; the attributes keep it out of the
''' property grid and out of designer-generated code.
''' </summary>
<System.ComponentModel.Browsable(False)> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Overrides Property RequiredFields() As RequiredFieldsCollection
  Get
    Return MyBase.RequiredFields
  End Get
  Set(ByVal value As RequiredFieldsCollection)
    MyBase.RequiredFields = value
  End Set
End Property

''' <summary>
''' Passes through to the base property. InitializeComponent assigns the relationship to udf_db_pk
''' through this setter.
''' </summary>
<System.ComponentModel.Browsable(False)> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Overrides Property ParentRelationship() As IBusinessParentRelationship
  Get
    Return MyBase.ParentRelationship
  End Get
  Set(ByVal value As IBusinessParentRelationship)
    MyBase.ParentRelationship = value
  End Set
End Property

''' <summary>
''' Bracketed and comma separated, in the same order as _AllFieldsList; a column added elsewhere
''' must be added here too.
''' </summary>
Protected Overrides ReadOnly Property AllFieldNames() As String
  Get
    Return "[udf_pk],[udf_db_pk],[udf_Priority],[udf_Schema],[udf_Name],[udf_Description],[udf_PreCreate],[udf_Procedure],[udf_BindToSchema],[udf_CreatedAt]"
  End Get
End Property

Public Overrides ReadOnly Property Database() As String
  Get
    Return "StrataFrame"
  End Get
End Property

Public Overrides ReadOnly Property PrimaryKeyFields() As String()
  Get
    Return _PrimaryKeyFields
  End Get
End Property

Public Overrides ReadOnly Property TableName() As String
  Get
    Return "DBEFunctions"
  End Get
End Property

Public Overrides ReadOnly Property TableSchema() As String
  Get
    Return "dbo"
  End Get
End Property

Protected Overrides Function CreateTableSchema() As DataColumn()
  ' Column CLR types must match the typed properties' conversions: CInt for the three Integer
  ' columns, CStr for the strings, CBool and CDate for the last two.
  Return New DataColumn() {New DataColumn("udf_pk", GetType(Integer)), New DataColumn("udf_db_pk", GetType(Integer)), New DataColumn("udf_Priority", GetType(Integer)), New DataColumn("udf_Schema", GetType(String)), New DataColumn("udf_Name", GetType(String)), New DataColumn("udf_Description", GetType(String)), New DataColumn("udf_PreCreate", GetType(String)), New DataColumn("udf_Procedure", GetType(String)), New DataColumn("udf_BindToSchema", GetType(Boolean)), New DataColumn("udf_CreatedAt", GetType(DateTime))}
End Function

''' <summary>
''' Lets rules be raised with the enum value and not a string; it only forwards to the base method.
''' </summary>
Protected Overloads Sub AddBrokenRule(ByVal Field As DBEFunctionsBOFieldNames, ByVal ErrorMessage As String)
  MyBase.AddBrokenRule(Field, ErrorMessage)
End Sub

Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
  MyBase.AddBrokenRule(FieldName, ErrorMessage)
End Sub

''' <summary>
''' Same as AddBrokenRule, except that the base method receives a message key, not the message text.
''' </summary>
Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEFunctionsBOFieldNames, ByVal ErrorMessageKey As String)
  MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
End Sub

Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
  MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
End Sub

Public Overrides ReadOnly Property AllFieldsList() As List(Of String)
  Get
    Return _AllFieldsList
  End Get
End Property

Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
  Get
    Return _FieldDbTypes
  End Get
End Property

Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
  Get
    Return _FieldEnums
  End Get
End Property

Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
  Get
    Return _FieldLengths
  End Get
End Property

Public Overrides ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
  Get
    Return _FieldNativeDbTypes
  End Get
End Property

Public Overrides ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
  Get
    Return _FieldPermissionKeys
  End Get
End Property

Public Overrides Function GetFieldEnumType() As System.Type
  Return GetType(DBEFunctionsBOFieldNames)
End Function

''' <summary>
'''   Creates a new instance of the <see cref = "FieldSecurityRules(Of FIELD_ENUM)" /> class.
''' </summary>
''' <param name = "Field"> The specific field to check. </param>
''' <param name = "CustomField"> The custom field key. </param>
''' <param name = "PermissionKey"> The field's permission key. </param>
''' <param name = "Perm"> The permissions object that controls the user's access to the field. </param>
''' <returns>An instance of the field security rules object.</returns>
Protected Overrides Function CreateNewFieldSecurityEventArgs(Field As System.Enum, CustomField As String, PermissionKey As String, Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
  ' The arguments are built with this class's enum as the generic type, which is what lets
  ' OnCheckFieldSecurity's DirectCast succeed.
  Return New CheckFieldSecurityEventArgs(Of DBEFunctionsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
End Function

''' <summary>
'''   Allows external classes to authorize access to fields or prevent access to fields.  Overriding the
'''   base class allows for strongly typed event arguments.
''' </summary>
''' <param name = "e">The <see cref = "CheckFieldSecurityEventArgs(Of FIELD_ENUM)" /> instance containing the event data.</param>
Protected Overrides Sub OnCheckFieldSecurity(e As CheckFieldSecurityEventArgsBase)
  ' DirectCast throws InvalidCastException if e is not CheckFieldSecurityEventArgs of this enum;
  ' arguments made by CreateNewFieldSecurityEventArgs always pass. If no handler is attached,
  ' RaiseEvent does nothing.
  RaiseEvent CheckFieldSecurity(Me, DirectCast(e, CheckFieldSecurityEventArgs(Of DBEFunctionsBOFieldNames)))
End Sub

#End Region

#Region " Data Fields "

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Primary Key")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_pk() As Integer
  Get
    ' Reads from whichever row CurrentRow points at. CInt on a DBNull value throws
    ' InvalidCastException, so a null key in the data fails here.
    Return CInt(Me.CurrentRow.Item("udf_pk"))
  End Get
  Set(ByVal value As Integer)
    ' Writes straight into the current row with no check; validation happens only in the
    ' CheckRulesOnCurrentRow handler.
    Me.CurrentRow.Item("udf_pk") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Datbase foreign key")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_db_pk() As Integer
  Get
    ' This key ties the row to its parent database row through the relationship set in
    ' InitializeComponent.
    Return CInt(Me.CurrentRow.Item("udf_db_pk"))
  End Get
  Set(ByVal value As Integer)
    Me.CurrentRow.Item("udf_db_pk") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Deployment priority")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_Priority() As Integer
  Get
    ' Lower values sort first in GetAllByProfilePK and FillAll; new rows default to 10.
    Return CInt(Me.CurrentRow.Item("udf_Priority"))
  End Get
  Set(ByVal value As Integer)
    Me.CurrentRow.Item("udf_Priority") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Schema name")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_Schema() As String
  Get
    ' CStr on the stored object; string columns are read the same way throughout.
    Return CStr(Me.CurrentRow.Item("udf_Schema"))
  End Get
  Set(ByVal value As String)
    Me.CurrentRow.Item("udf_Schema") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Function Name")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_Name() As String
  Get
    ' The value checked by both rules in DBEFunctionsBO_CheckRulesOnCurrentRow.
    Return CStr(Me.CurrentRow.Item("udf_Name"))
  End Get
  Set(ByVal value As String)
    Me.CurrentRow.Item("udf_Name") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Function description")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_Description() As String
  Get
    Return CStr(Me.CurrentRow.Item("udf_Description"))
  End Get
  Set(ByVal value As String)
    Me.CurrentRow.Item("udf_Description") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Precreation code")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_PreCreate() As String
  Get
    ' New rows start with the three-line script built in DBEFunctionsBO_SetDefaultValues.
    Return CStr(Me.CurrentRow.Item("udf_PreCreate"))
  End Get
  Set(ByVal value As String)
    Me.CurrentRow.Item("udf_PreCreate") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Procedure code")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_Procedure() As String
  Get
    Return CStr(Me.CurrentRow.Item("udf_Procedure"))
  End Get
  Set(ByVal value As String)
    Me.CurrentRow.Item("udf_Procedure") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Bind to schema")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_BindToSchema() As Boolean
  Get
    ' CBool converts the stored object; new rows default to False.
    Return CBool(Me.CurrentRow.Item("udf_BindToSchema"))
  End Get
  Set(ByVal value As Boolean)
    Me.CurrentRow.Item("udf_BindToSchema") = value
  End Set
End Property

<System.ComponentModel.Browsable(False)> _
<VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor()> _
<System.ComponentModel.Description("Time Stamp")> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public Property udf_CreatedAt() As DateTime
  Get
    ' New rows default to DateTime.Now, the local clock at the time defaults are set.
    Return CDate(Me.CurrentRow.Item("udf_CreatedAt"))
  End Get
  Set(ByVal value As DateTime)
    Me.CurrentRow.Item("udf_CreatedAt") = value
  End Set
End Property

#End Region

#Region " PropertyDescriptors "

''' <summary>
'''   Specialized property descriptor for the fields being exposed by this class.
''' </summary>
Private Class FieldDescriptor
  Inherits FieldPropertyDescriptor(Of DBEFunctionsBOFieldNames)

  ''' <summary>
  ''' Held once for all descriptors, so ComponentType returns the same Type object for every field.
  ''' </summary>
  Private Shared _ComponentType As System.Type = GetType(DBEFunctionsBO)

#Region " Constructors "

  Public Sub New(ByVal Field As DBEFunctionsBOFieldNames, fieldType As Type)
    MyBase.New(Field, fieldType)
  End Sub

#End Region

#Region " Property Descriptor overridable method implementations "

  Public Overrides ReadOnly Property ComponentType() As System.Type
    Get
      Return _ComponentType
    End Get
  End Property

  ''' <summary>
  ''' Casts the component with CType, so passing any object other than DBEFunctionsBO throws. The
  ''' value is then read through the typed property, not the row directly, so property conversions
  ''' apply. CUSTOM_FIELD and any unlisted enum value reach Case Else.
  ''' </summary>
  Public Overrides Function GetValue(component As Object) As Object
    Select Case Field
      Case DBEFunctionsBOFieldNames.udf_pk
        Return (CType(component, DBEFunctionsBO)).udf_pk

      Case DBEFunctionsBOFieldNames.udf_db_pk
        Return (CType(component, DBEFunctionsBO)).udf_db_pk

      Case DBEFunctionsBOFieldNames.udf_Priority
        Return (CType(component, DBEFunctionsBO)).udf_Priority

      Case DBEFunctionsBOFieldNames.udf_Schema
        Return (CType(component, DBEFunctionsBO)).udf_Schema

      Case DBEFunctionsBOFieldNames.udf_Name
        Return (CType(component, DBEFunctionsBO)).udf_Name

      Case DBEFunctionsBOFieldNames.udf_Description
        Return (CType(component, DBEFunctionsBO)).udf_Description

      Case DBEFunctionsBOFieldNames.udf_PreCreate
        Return (CType(component, DBEFunctionsBO)).udf_PreCreate

      Case DBEFunctionsBOFieldNames.udf_Procedure
        Return (CType(component, DBEFunctionsBO)).udf_Procedure

      Case DBEFunctionsBOFieldNames.udf_BindToSchema
        Return (CType(component, DBEFunctionsBO)).udf_BindToSchema

      Case DBEFunctionsBOFieldNames.udf_CreatedAt
        Return (CType(component, DBEFunctionsBO)).udf_CreatedAt

      Case Else
        ' Reached for CUSTOM_FIELD, which has an enum value but no backing column.
        Throw New BusinessLayerException("Field not supported.")
    End Select
  End Function

  ''' <summary>
  ''' Converts the incoming object with CInt, CStr, CBool or CDate before assigning, so a value that
  ''' cannot convert throws before the row changes. For example, the string "12" assigned to
  ''' udf_Priority becomes 12.
  ''' </summary>
  Public Overrides Sub SetValue(component As Object, value As Object)
    Select Case Field
      Case DBEFunctionsBOFieldNames.udf_pk
        CType(component, DBEFunctionsBO).udf_pk = CInt(value)

      Case DBEFunctionsBOFieldNames.udf_db_pk
        CType(component, DBEFunctionsBO).udf_db_pk = CInt(value)

      Case DBEFunctionsBOFieldNames.udf_Priority
        CType(component, DBEFunctionsBO).udf_Priority = CInt(value)

      Case DBEFunctionsBOFieldNames.udf_Schema
        CType(component, DBEFunctionsBO).udf_Schema = CStr(value)

      Case DBEFunctionsBOFieldNames.udf_Name
        CType(component, DBEFunctionsBO).udf_Name = CStr(value)

      Case DBEFunctionsBOFieldNames.udf_Description
        CType(component, DBEFunctionsBO).udf_Description = CStr(value)

      Case DBEFunctionsBOFieldNames.udf_PreCreate
        CType(component, DBEFunctionsBO).udf_PreCreate = CStr(value)

      Case DBEFunctionsBOFieldNames.udf_Procedure
        CType(component, DBEFunctionsBO).udf_Procedure = CStr(value)

      Case DBEFunctionsBOFieldNames.udf_BindToSchema
        CType(component, DBEFunctionsBO).udf_BindToSchema = CBool(value)

      Case DBEFunctionsBOFieldNames.udf_CreatedAt
        CType(component, DBEFunctionsBO).udf_CreatedAt = CDate(value)

      Case Else
        Throw New BusinessLayerException("Field not supported.")
    End Select
  End Sub

#End Region

End Class

#End Region

#Region " IPropertySupport Implementation "

Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
  Get
    ' Returns the old shared value and then sets it True, making a one-shot. The first read in the
    ' process yields False and every later read, from any instance, yields True.
    Dim result As Boolean = _AreCustomDescriptorsEvaluated

    _AreCustomDescriptorsEvaluated = True

    Return result
  End Get
End Property


'The definition of the static property descriptor dictionary.
Protected Overrides ReadOnly Property PropertyDescriptors() As VelmeNex.StrataFrame.Business.PropertyDescriptorDictionary
  Get
    ' The same shared dictionary filled in the shared constructor, returned to every instance.
    Return _PropertyDescriptors
  End Get
End Property

#End Region

#Region " Constructors/Finalizers "

<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Public Sub New()
  ' Order matters: InitializeComponent sets the parent relationship before AddHandlers wires the
  ' validation and default handlers. Each constructor runs this pair once, so handlers are
  ' attached once per instance.
  MyBase.New()

  'This call is required by the Windows.Forms Form Designer.
  Me.InitializeComponent()

  'Add any initialization after the InitializeComponent() call
  AddHandlers()
End Sub

<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Public Sub New(ByVal Container As System.ComponentModel.IContainer)
  ' Same sequence as the default constructor, after adding this instance to the given container; a
  ' Nothing container throws at the Add call.
  MyBase.New()

  'Required for Windows.Forms Class Composition Designer support
  Container.Add(Me)

  Me.InitializeComponent()

  AddHandlers()
End Sub

Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
  ' Used when deserializing. The base restores state first, then the relationship and handlers are
  ' rebuilt, because event handlers are set up here and not restored by the base.
  MyBase.New(info, context)

  'This call is required by the Windows.Forms Form Designer.
  Me.InitializeComponent()

  'Add any initialization after the InitializeComponent() call
  AddHandlers()
End Sub


''' <summary>
''' Called once per constructor. Calling it again would attach each handler a second time, and every
''' rule check and default would then run twice.
''' </summary>
Private Sub AddHandlers()
  AddHandler CheckRulesOnCurrentRow, AddressOf Me.DBEFunctionsBO_CheckRulesOnCurrentRow
  AddHandler SetDefaultValues, AddressOf Me.DBEFunctionsBO_SetDefaultValues
End Sub

#End Region

#Region " Private Sub Methods "

''' <summary>
''' Both rules run independently, so a name can collect two broken rules at once. The duplicate
''' count filters on database and name only, so matches are counted across every schema of that
''' database.
''' </summary>
Private Sub DBEFunctionsBO_CheckRulesOnCurrentRow(e As CheckRulesEventArgs)
  ' Runs a database query on every rule check, using the current row's own parent key and name.
  ' Any count above zero breaks the rule.
  If GetFunctionNameCount(udf_db_pk, udf_Name) > 0 Then
    AddBrokenRule(DBEFunctionsBO.DBEFunctionsBOFieldNames.udf_Name, "A function with this name already exists within the database.")
  End If
  ' Needs a letter or underscore first, then only letters, digits or underscores,
  ' case-insensitively. For example, "calc_Total2" passes, while "2calc", "calc total" and the
  ' empty string fail.
  If Regex.IsMatch(udf_Name, "^[A-Z_][A-Z0-9_]*$", RegexOptions.IgnoreCase) = False Then
    AddBrokenRule(DBEFunctionsBO.DBEFunctionsBOFieldNames.udf_Name, "The function name cannot contain spaces or begin with a numeric value.")
  End If
End Sub

Private Sub DBEFunctionsBO_SetDefaultValues()
  ' AppendLine ends every line with a newline, including the last "GO", so the stored script is
  ' three full lines.
  Dim precreateText As New Text.StringBuilder(1024)
  precreateText.AppendLine("set ANSI_NULLS ON")
  precreateText.AppendLine("set QUOTED_IDENTIFIER ON")
  precreateText.AppendLine("GO")
  udf_PreCreate = precreateText.ToString
  udf_BindToSchema = False
  udf_Schema = "dbo"
  udf_CreatedAt = DateTime.Now
  ' Default priority 10; rows given a lower priority sort ahead of new rows in the
  ' priority-ordered fills.
  udf_Priority = 10
End Sub


''' <summary>
''' Retrieves a user-defined function that matches the Database PK, and function name.
''' </summary>
''' <param name="databasePk">The primary key of the database that should contain the function.</param>
''' <param name="schemaName">The name of the schema that contains the function.</param>
''' <param name="functionName">The name of the function being searched.</param>
Public Sub FillByFunctionName(databasePk As Integer, schemaName As String, functionName As String)
  ' The Using block disposes the command after FillDataTable returns. Schema and name must both
  ' match exactly, together with the database key.
  Using cmd As New System.Data.SqlClient.SqlCommand("SELECT * FROM dbo.DBEFunctions WHERE udf_db_pk = @dbPk AND udf_schema = @schema AND udf_name = @name")
    cmd.Parameters.Add("@dbPk", SqlDbType.Int).Value = databasePk
    cmd.Parameters.Add("@schema", SqlDbType.VarChar).Value = schemaName
    cmd.Parameters.Add("@name", SqlDbType.VarChar).Value = functionName
    FillDataTable(cmd)
  End Using
End Sub

Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
  ' Comma joins link functions to databases and databases to profiles; the profile filter itself
  ' is on DBEDatabases.db_dbe_pk. Rows are ordered by priority only, so ties have no set order.
  Dim cmd As New SqlClient.SqlCommand("SELECT DBEFunctions.* FROM DBEFunctions,dbedatabases, dbeprofile WHERE udf_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = @profilePk ORDER BY udf_priority")
  cmd.Parameters.Add("@profilePk", SqlDbType.Int).Value = ProfilePK
  FillDataTable(cmd)
End Sub

''' <summary>
''' Retrieves a list of all user-defined functions for the given database.
''' </summary>
''' <param name="DatabasePK">The ID of the parent database.</param>
Public Sub FillAll(DatabasePK As Integer)
  ' Priority first, then name: rows with priority 5 "zeta", 10 "alpha" and 10 "beta" come back in
  ' that order.
  Dim cmd As New SqlClient.SqlCommand("SELECT * FROM DBEFunctions WHERE udf_db_pk = @databasePk ORDER BY udf_Priority, udf_Name")
  ' AddWithValue infers a type from the Integer value, and the assignment then sets it to Int
  ' explicitly.
  cmd.Parameters.AddWithValue("@databasePk", DatabasePK).SqlDbType = SqlDbType.Int
  FillDataTable(cmd)
End Sub

''' <summary>
''' Gets the count of the number of functions that exist with the specified
''' name, excluding the current row.
''' </summary>
''' <param name="DatabasePK">The primary key of the database.</param>
''' <param name="functionName">The name of the function.</param>
''' <returns>The number of records with the name other than this one.</returns>
''' <remarks>This method can be used for business rule checking of 
''' unique name constraints</remarks>
Public Function GetFunctionNameCount(DatabasePK As Integer, functionName As String) As Integer
  'Get the count of the number of records in the database

  Dim cmd As New SqlClient.SqlCommand()

  ' Holds the key to exclude from the count, so a row being edited does not count against its own
  ' name.
  Dim CurrentPK As Integer
  ' With no rows loaded there is no current row to read, so -1 is used instead; only a row whose
  ' key is -1 would then be excluded.
  If Me.Count = 0 Then
    'New Blank Record
    CurrentPK = -1
  Else
    ' Allow it to be the same name as the current name
    CurrentPK = udf_pk
  End If
  ' For example, if row 7 is being edited with name "f" and row 9 in the same database is also
  ' "f", the count is 1. If no other row has the name, the count is 0.
  cmd.CommandText = "SELECT Count(*) FROM DBEFunctions WHERE udf_pk != @udf_pk"
  cmd.CommandText &= " AND udf_Name = @udf_Name AND udf_db_pk = @udf_db_pk"
  cmd.Parameters.Add(New SqlClient.SqlParameter("@udf_pk", SqlDbType.Int))
  cmd.Parameters.Add(New SqlClient.SqlParameter("@udf_db_pk", SqlDbType.Int))
  cmd.Parameters.Add(New SqlClient.SqlParameter("@udf_Name", SqlDbType.VarChar))

  cmd.Parameters("@udf_pk").Value = CurrentPK
  cmd.Parameters("@udf_db_pk").Value = DatabasePK
  cmd.Parameters("@udf_Name").Value = functionName

  ' ExecuteScalar returns the single COUNT(*) value, which CType turns into an Integer for the
  ' caller.
  Return CType(ExecuteScalar(cmd), Integer)
End Function

#End Region

End Class
