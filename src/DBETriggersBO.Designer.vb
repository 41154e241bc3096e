Imports System.Data.SqlClient
Imports VelmeNex.StrataFrame.UI.Windows.Forms

<Serializable()> Partial Public Class DBETriggersBO
    Inherits VelmeNex.StrataFrame.Business.BusinessLayer
    Implements IProfile

#Region "Generated Code"

    ''' <summary>
    ''' The same eight fields must appear in this enum, AllFieldNames, CreateTableSchema, both
    ''' descriptor switches and every shared table built in Shared Sub New. Adding or renaming a
    ''' column means editing all of them. Values run from tr_pk = 0 to tr_Version = 7, with
    ''' CUSTOM_FIELD = 8.
    ''' </summary>
    Public Enum DBETriggersBOFieldNames As Integer
        tr_pk
        tr_tbl_pk
        tr_Name
        tr_Description
        tr_PreCreate
        tr_ProcedureCode
        tr_CreatedAt
        tr_Version

        ''' <summary>
        ''' This field is a placeholder so users can set or get values
        ''' that are not part of this BusinessLayer. Setting values will
        ''' not effect the code integrity of this BusinessLayer, however
        ''' setting the values could cause run time errors in other places
        ''' that use the values.  This field type is generally used for
        ''' customizing a BusinessLayer and its interfaces.
        ''' </summary>
        ''' <remarks>You cannot modify this field's name or legal value.</remarks>
        CUSTOM_FIELD
    End Enum

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every constructor runs InitializeComponent and then AddHandlers. A constructor that skipped
    ''' AddHandlers would leave new rows without default code and would skip the trigger name check
    ''' on save.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.AddHandlers()

    End Sub

    ''' <summary>
    ''' Container must not be Nothing, or Container.Add throws NullReferenceException. Once added,
    ''' the object is disposed along with the container.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        'This call is required by the Component Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.AddHandlers()

    End Sub

    ''' <summary>
    ''' components is disposed only when disposing is True. The base class is disposed in both
    ''' cases.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Dim BusinessParentRelationship1 As VelmeNex.StrataFrame.Business.BusinessParentRelationship = New VelmeNex.StrataFrame.Business.BusinessParentRelationship()
        Dim RequiredField1 As VelmeNex.StrataFrame.Business.RequiredField = New VelmeNex.StrataFrame.Business.RequiredField()
        Dim RequiredField2 As VelmeNex.StrataFrame.Business.RequiredField = New VelmeNex.StrataFrame.Business.RequiredField()

        Me.DeleteUsingStoredProcedure = True
        Me.InsertUsingStoredProcedure = True

        BusinessParentRelationship1.ForeignKeyField = New String() {"tr_tbl_pk"}
        BusinessParentRelationship1.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBETablesBO"
        BusinessParentRelationship1.ParentPrimaryKeyField = New String() {"tbl_pk"}
        Me.ParentRelationship = BusinessParentRelationship1

        RequiredField1.FieldName = "tr_Name"
        RequiredField1.FieldType = System.Data.SqlDbType.Text
        RequiredField2.FieldName = "tr_ProcedureCode"
        RequiredField2.FieldType = System.Data.SqlDbType.Text
        Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {RequiredField1, RequiredField2})

        Me.RowVersionOrTimestampColumn = "tr_Version"
        Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.OptimisticRowVersion
        Me.UpdateUsingStoredProcedure = True

    End Sub

#Region " Common Properties "
    ''' <summary>
    ''' Hidden from designer serialization, so the designer does not write this collection out.
    ''' InitializeComponent fills it instead.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As VelmeNex.StrataFrame.Business.RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal value As VelmeNex.StrataFrame.Business.RequiredFieldsCollection)
            MyBase.RequiredFields = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designer serialization like RequiredFields. The parent link to DBETablesBO
    ''' through tr_tbl_pk is set in InitializeComponent.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As VelmeNex.StrataFrame.Business.IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal value As VelmeNex.StrataFrame.Business.IBusinessParentRelationship)
            MyBase.ParentRelationship = value
        End Set
    End Property

#End Region

#Region " AllFieldNames Properties "
    ''' <summary>
    ''' Bracketed column list in the same order as the enum and CreateTableSchema.
    ''' </summary>
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[tr_pk],[tr_tbl_pk],[tr_Name],[tr_Description],[tr_PreCreate],[tr_ProcedureCode],[tr_CreatedAt],[tr_Version]"
        End Get
    End Property
#End Region

#Region " Database Property "
    ''' <summary>
    ''' Returns the name of the database for this BusinessLayer object.
    ''' </summary>
    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property
#End Region

#Region " PrimaryKeyField() Properties "
    ''' <summary>
    ''' The name of the table's primary key.  In the case
    ''' of a composite key, the order in which the keys
    ''' appear in the return array is the same order in which
    ''' they should appear in the Fill method.
    ''' </summary>
    Private Shared _PrimaryKeyFields As String() = {"tr_pk"}
    ''' <summary>
    ''' Returns the shared array itself, not a copy. Changing its elements changes the key fields
    ''' for every instance.
    ''' </summary>
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property
#End Region

#Region " TableName Property "
    ''' <summary>
    ''' The name used in the database to represent the business object.  The name returned
    ''' represents the logical table in the database.  This case the table name
    ''' or the Fill select alias.  TableName is typically the same name used in the FROM clause
    ''' in the Fill method.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBETriggers"
        End Get
    End Property
#End Region

#Region " TableSchema Property "
    ''' <summary>
    ''' The table's schema. 
    ''' </summary>
    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property
#End Region

#Region " CreateTableSchema method "
    ''' <summary>
    ''' Column types here must match the casts in the field properties: Int32 for tr_pk, tr_tbl_pk
    ''' and tr_Version, DateTime for tr_CreatedAt, and String for the rest.
    ''' </summary>
    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        Return New System.Data.DataColumn() _
        {New System.Data.DataColumn("tr_pk", GetType(System.Int32)), _
                    New System.Data.DataColumn("tr_tbl_pk", GetType(System.Int32)), _
                    New System.Data.DataColumn("tr_Name", GetType(System.String)), _
                    New System.Data.DataColumn("tr_Description", GetType(System.String)), _
                    New System.Data.DataColumn("tr_PreCreate", GetType(System.String)), _
                    New System.Data.DataColumn("tr_ProcedureCode", GetType(System.String)), _
                    New System.Data.DataColumn("tr_CreatedAt", GetType(System.DateTime)), _
                    New System.Data.DataColumn("tr_Version", GetType(System.Int32))}

    End Function
#End Region

#Region " AddBrokenRule and AddBrokenRuleByKey methods "
    ''' <summary>
    ''' The enum overloads tie broken rules to this object's own fields. The String overloads accept
    ''' any name, including names not in the enum.
    ''' </summary>
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBETriggersBO.DBETriggersBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    Protected Sub AddBrokenRuleByKey(ByVal Field As DBETriggersBO.DBETriggersBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    Protected Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub
#End Region

#Region " AllFieldsList Property "
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property
#End Region

#Region " FieldDbTypes Property "
    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property
#End Region

#Region " FieldEnums Property "
    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property
#End Region

#Region " FieldLengths Property "
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property
#End Region

#Region " FieldNativeDbTypes Property "
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property
#End Region

#Region " FieldPermissionKeys Property "
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property
#End Region

#Region " Field Properties "
    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Primary Key"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_pk() As Integer
        Get
            ' Each field property reads and writes CurrentRow directly. The getter's CType throws
            ' InvalidCastException when the stored value cannot convert to the declared type.
            Return CType(CurrentRow("tr_pk"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("tr_pk") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Table foreign key"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_tbl_pk() As Integer
        Get
            Return CType(CurrentRow("tr_tbl_pk"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("tr_tbl_pk") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Trigger Name"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_Name() As String
        Get
            Return CType(CurrentRow("tr_Name"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("tr_Name") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Description"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_Description() As String
        Get
            Return CType(CurrentRow("tr_Description"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("tr_Description") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Pre creation code"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_PreCreate() As String
        Get
            Return CType(CurrentRow("tr_PreCreate"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("tr_PreCreate") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Procedure Code"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_ProcedureCode() As String
        Get
            Return CType(CurrentRow("tr_ProcedureCode"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("tr_ProcedureCode") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Time Stamp"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_CreatedAt() As Date
        Get
            Return CType(CurrentRow("tr_CreatedAt"), Date)
        End Get
        Set(ByVal Value As Date)
            CurrentRow("tr_CreatedAt") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
        BusinessFieldDisplayInEditor(), _
        System.ComponentModel.Description("Row Version"), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property tr_Version() As Integer
        Get
            Return CType(CurrentRow("tr_Version"), Integer)
        End Get
        Set(ByVal Value As Integer)
            CurrentRow("tr_Version") = Value
        End Set
    End Property

    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DBETriggersBOFieldNames)
    End Function

    ''' <summary>
    ''' Building the generic args here keeps the cast in OnCheckFieldSecurity valid. Arguments of
    ''' any other type reaching that method would throw InvalidCastException.
    ''' </summary>
    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DBETriggersBO.DBETriggersBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    ''' <summary>
    ''' Handlers receive args typed to this object's field enum, so they can switch on
    ''' DBETriggersBOFieldNames without a cast.
    ''' </summary>
    Public Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBETriggersBO.DBETriggersBOFieldNames))

    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBETriggersBO.DBETriggersBOFieldNames)))
    End Sub
#End Region

#Region " FieldDefinitions private static variables "
    Private Shared _AllFieldsList As System.Collections.Generic.List(Of String)
    Private Shared _FieldDbTypes As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Private Shared _FieldLengths As System.Collections.Generic.Dictionary(Of String, Integer)
    Private Shared _FieldNativeDbTypes As System.Collections.Generic.Dictionary(Of String, Integer)
    Private Shared _FieldPermissionKeys As System.Collections.Generic.Dictionary(Of String, String)

    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary
#End Region

#Region " Type Descriptor Code "
    'Class for custom descriptors
    Private Class FieldDescriptor

        Inherits FieldPropertyDescriptor(Of DBETriggersBO.DBETriggersBOFieldNames)

        Private Shared _ComponentType As Type = GetType(DBETriggersBO)


        Public Sub New(ByVal fieldEnum As DBETriggersBO.DBETriggersBOFieldNames, ByVal fieldType As Type)
            MyBase.New(fieldEnum, fieldType)
        End Sub

        ''' <summary>
        ''' component must be a DBETriggersBO, or the cast throws InvalidCastException. CUSTOM_FIELD
        ''' and any value outside the enum fall to Case Else and throw BusinessLayerException.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object

            Select Case Field
                Case DBETriggersBOFieldNames.tr_pk
                    Return CType(component, DBETriggersBO).tr_pk
                Case DBETriggersBOFieldNames.tr_tbl_pk
                    Return CType(component, DBETriggersBO).tr_tbl_pk
                Case DBETriggersBOFieldNames.tr_Name
                    Return CType(component, DBETriggersBO).tr_Name
                Case DBETriggersBOFieldNames.tr_Description
                    Return CType(component, DBETriggersBO).tr_Description
                Case DBETriggersBOFieldNames.tr_PreCreate
                    Return CType(component, DBETriggersBO).tr_PreCreate
                Case DBETriggersBOFieldNames.tr_ProcedureCode
                    Return CType(component, DBETriggersBO).tr_ProcedureCode
                Case DBETriggersBOFieldNames.tr_CreatedAt
                    Return CType(component, DBETriggersBO).tr_CreatedAt
                Case DBETriggersBOFieldNames.tr_Version
                    Return CType(component, DBETriggersBO).tr_Version
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        ''' <summary>
        ''' Values go through VB conversion, so Nothing sets 0 on the integer fields. A value that
        ''' cannot convert throws InvalidCastException before the row is touched.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case Field
                Case DBETriggersBOFieldNames.tr_pk
                    CType(component, DBETriggersBO).tr_pk = CType(value, System.Int32)
                Case DBETriggersBOFieldNames.tr_tbl_pk
                    CType(component, DBETriggersBO).tr_tbl_pk = CType(value, System.Int32)
                Case DBETriggersBOFieldNames.tr_Name
                    CType(component, DBETriggersBO).tr_Name = CType(value, System.String)
                Case DBETriggersBOFieldNames.tr_Description
                    CType(component, DBETriggersBO).tr_Description = CType(value, System.String)
                Case DBETriggersBOFieldNames.tr_PreCreate
                    CType(component, DBETriggersBO).tr_PreCreate = CType(value, System.String)
                Case DBETriggersBOFieldNames.tr_ProcedureCode
                    CType(component, DBETriggersBO).tr_ProcedureCode = CType(value, System.String)
                Case DBETriggersBOFieldNames.tr_CreatedAt
                    CType(component, DBETriggersBO).tr_CreatedAt = CType(value, System.DateTime)
                Case DBETriggersBOFieldNames.tr_Version
                    CType(component, DBETriggersBO).tr_Version = CType(value, System.Int32)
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

#Region " PropertyDescriptors Property "
    ''' <summary>
    ''' This getter changes state. The first read in the process returns False and sets the shared
    ''' flag, so every later read from any instance returns True. A read from a debugger or a log
    ''' uses up that first answer.
    ''' </summary>
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim _oldVal As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return _oldVal
        End Get
    End Property

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

    ''' <summary>
    ''' Runs once per type, before the first instance or shared member is used. The lookup tables
    ''' below are therefore built once and shared by every instance. _FieldEnums holds nine entries
    ''' because it also maps CUSTOM_FIELD, while the other tables hold only the eight real columns.
    ''' </summary>
    Shared Sub New()
        Dim d As FieldPropertyDescriptor
        _PropertyDescriptors = New PropertyDescriptorDictionary(13)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_pk, GetType(System.Int32))
        _PropertyDescriptors.Add("tr_pk", d)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_tbl_pk, GetType(System.Int32))
        _PropertyDescriptors.Add("tr_tbl_pk", d)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_Name, GetType(System.String))
        _PropertyDescriptors.Add("tr_Name", d)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_Description, GetType(System.String))
        _PropertyDescriptors.Add("tr_Description", d)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_PreCreate, GetType(System.String))
        _PropertyDescriptors.Add("tr_PreCreate", d)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_ProcedureCode, GetType(System.String))
        _PropertyDescriptors.Add("tr_ProcedureCode", d)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_CreatedAt, GetType(System.DateTime))
        _PropertyDescriptors.Add("tr_CreatedAt", d)

        d = New FieldDescriptor(DBETriggersBOFieldNames.tr_Version, GetType(System.Int32))
        _PropertyDescriptors.Add("tr_Version", d)

        ' Same order as the enum, so list position and enum value agree for the real columns.
        _AllFieldsList = New System.Collections.Generic.List(Of String)(8)
        _AllFieldsList.Add("tr_pk")
        _AllFieldsList.Add("tr_tbl_pk")
        _AllFieldsList.Add("tr_Name")
        _AllFieldsList.Add("tr_Description")
        _AllFieldsList.Add("tr_PreCreate")
        _AllFieldsList.Add("tr_ProcedureCode")
        _AllFieldsList.Add("tr_CreatedAt")
        _AllFieldsList.Add("tr_Version")

        _FieldDbTypes = New System.Collections.Generic.Dictionary(Of String, System.Data.DbType)(8)
        _FieldDbTypes.Add("tr_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("tr_tbl_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("tr_Name", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("tr_Description", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("tr_PreCreate", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("tr_ProcedureCode", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("tr_CreatedAt", System.Data.DbType.DateTime)
        _FieldDbTypes.Add("tr_Version", System.Data.DbType.Int32)

        _FieldEnums = New BusinessLayerFieldEnumDictionary(9)
        _FieldEnums.Add("tr_pk", DBETriggersBOFieldNames.tr_pk)
        _FieldEnums.Add("tr_tbl_pk", DBETriggersBOFieldNames.tr_tbl_pk)
        _FieldEnums.Add("tr_Name", DBETriggersBOFieldNames.tr_Name)
        _FieldEnums.Add("tr_Description", DBETriggersBOFieldNames.tr_Description)
        _FieldEnums.Add("tr_PreCreate", DBETriggersBOFieldNames.tr_PreCreate)
        _FieldEnums.Add("tr_ProcedureCode", DBETriggersBOFieldNames.tr_ProcedureCode)
        _FieldEnums.Add("tr_CreatedAt", DBETriggersBOFieldNames.tr_CreatedAt)
        _FieldEnums.Add("tr_Version", DBETriggersBOFieldNames.tr_Version)
        _FieldEnums.Add("CUSTOM_FIELD", DBETriggersBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New System.Collections.Generic.Dictionary(Of String, Integer)(8)
        _FieldLengths.Add("tr_pk", 4)
        _FieldLengths.Add("tr_tbl_pk", 4)
        _FieldLengths.Add("tr_Name", 255)
        _FieldLengths.Add("tr_Description", -1)
        _FieldLengths.Add("tr_PreCreate", -1)
        _FieldLengths.Add("tr_ProcedureCode", -1)
        _FieldLengths.Add("tr_CreatedAt", 8)
        _FieldLengths.Add("tr_Version", 4)

        _FieldNativeDbTypes = New System.Collections.Generic.Dictionary(Of String, Integer)(8)
        _FieldNativeDbTypes.Add("tr_pk", 8)
        _FieldNativeDbTypes.Add("tr_tbl_pk", 8)
        _FieldNativeDbTypes.Add("tr_Name", 22)
        _FieldNativeDbTypes.Add("tr_Description", 22)
        _FieldNativeDbTypes.Add("tr_PreCreate", 22)
        _FieldNativeDbTypes.Add("tr_ProcedureCode", 22)
        _FieldNativeDbTypes.Add("tr_CreatedAt", 4)
        _FieldNativeDbTypes.Add("tr_Version", 8)

        ' Left empty, so no field has a permission key here.
        _FieldPermissionKeys = New System.Collections.Generic.Dictionary(Of String, String)(8)

    End Sub
#End Region

#End Region

#Region " Custom Code "

#End Region

End Class
