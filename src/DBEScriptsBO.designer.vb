Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.Security
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports System.Collections.Generic

<Serializable()> _
Partial Public Class DBEScriptsBO
    Inherits BusinessLayer

    Implements IProfile

#Region "Component Designer"
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.DeleteUsingStoredProcedure = True
        Me.InsertUsingStoredProcedure = True
        Me.RowVersionOrTimestampColumn = "sc_Version"
        Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.OptimisticRowVersion
        Me.UpdateUsingStoredProcedure = True
    End Sub
#End Region

#Region "Enums"
    Public Enum DBEScriptsBOFieldNames
        sc_pk
        sc_dbe_pk
        sc_db_ToExecuteOn
        sc_Type
        sc_Priority
        sc_Description
        sc_Sql
        sc_CreatedAt
        sc_Version
        CUSTOM_FIELD
    End Enum
#End Region

#Region "Properties"

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal Value As IBusinessParentRelationship)
            MyBase.ParentRelationship = Value
        End Set
    End Property

    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[sc_pk],[sc_dbe_pk],[sc_db_ToExecuteOn],[sc_Type],[sc_Priority],[sc_Description],[sc_Sql],[sc_CreatedAt],[sc_Version]"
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
    Private Shared _PrimaryKeyFields As String() = New String() {"sc_pk"}

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBEScripts"
        End Get
    End Property

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

#End Region

#Region "Constructors"

    Protected Overrides Function CreateTableSchema() As DataColumn()
        Return New DataColumn() { _
              New DataColumn("sc_pk", GetType(System.Int32)), _
              New DataColumn("sc_dbe_pk", GetType(System.Int32)), _
              New DataColumn("sc_db_ToExecuteOn", GetType(System.Int32)), _
              New DataColumn("sc_Type", GetType(System.Int32)), _
              New DataColumn("sc_Priority", GetType(System.Int32)), _
              New DataColumn("sc_Description", GetType(System.String)), _
              New DataColumn("sc_Sql", GetType(System.String)), _
              New DataColumn("sc_CreatedAt", GetType(System.DateTime)), _
              New DataColumn("sc_Version", GetType(System.Int32)) _
            }
    End Function

#End Region

#Region "Methods"

#Region "Add Broken Rule"

    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEScriptsBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEScriptsBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub
#End Region

#Region "Field Lists"

    Public Overrides ReadOnly Property AllFieldsList() As List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, System.Data.DbType)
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

#End Region

#Region "Get Field"

    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DBEScriptsBOFieldNames)
    End Function

#End Region

#Region "Field Security"

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DBEScriptsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    Public Delegate Sub CheckFieldSecurityEventHandler(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEScriptsBOFieldNames))

    Public Event CheckFieldSecurity As CheckFieldSecurityEventHandler

    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEScriptsBOFieldNames)))
    End Sub

#End Region

#End Region

#Region "Data Fields"

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Primary key"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_pk() As System.Int32
        Get
            Return CInt(Me.CurrentRow.Item("sc_pk"))
        End Get
        Set(ByVal value As System.Int32)
            Me.CurrentRow.Item("sc_pk") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Foreign key to profile"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_dbe_pk() As System.Int32
        Get
            Return CInt(Me.CurrentRow.Item("sc_dbe_pk"))
        End Get
        Set(ByVal value As System.Int32)
            Me.CurrentRow.Item("sc_dbe_pk") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("The reference of the database on which to execute the script"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_db_ToExecuteOn() As System.Int32
        Get
            Return CInt(Me.CurrentRow.Item("sc_db_ToExecuteOn"))
        End Get
        Set(ByVal value As System.Int32)
            Me.CurrentRow.Item("sc_db_ToExecuteOn") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Determines whether this is a pre or post script"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_Type() As ScriptType
        Get
            Return CType(Me.CurrentRow.Item("sc_Type"), ScriptType)
        End Get
        Set(ByVal value As ScriptType)
            Me.CurrentRow.Item("sc_Type") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("The priority of this script within the list of scripts."), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_Priority() As System.Int32
        Get
            Return CInt(Me.CurrentRow.Item("sc_Priority"))
        End Get
        Set(ByVal value As System.Int32)
            Me.CurrentRow.Item("sc_Priority") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("The description of the script"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_Description() As System.String
        Get
            Return CStr(Me.CurrentRow.Item("sc_Description"))
        End Get
        Set(ByVal value As System.String)
            Me.CurrentRow.Item("sc_Description") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("The sql text for the script"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_Sql() As System.String
        Get
            Return CStr(Me.CurrentRow.Item("sc_Sql"))
        End Get
        Set(ByVal value As System.String)
            Me.CurrentRow.Item("sc_Sql") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Creation timestamp"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_CreatedAt() As System.DateTime
        Get
            Return CDate(Me.CurrentRow.Item("sc_CreatedAt"))
        End Get
        Set(ByVal value As System.DateTime)
            Me.CurrentRow.Item("sc_CreatedAt") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Row version column"), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property sc_Version() As System.Int32
        Get
            Return CInt(Me.CurrentRow.Item("sc_Version"))
        End Get
        Set(ByVal value As System.Int32)
            Me.CurrentRow.Item("sc_Version") = value
        End Set
    End Property

#End Region

#Region "Field Descriptors"

    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEScriptsBOFieldNames)

        Private Shared _ComponentType As System.Type = GetType(DBEScriptsBO)

        Public Sub New(ByVal field As DBEScriptsBOFieldNames, ByVal fieldType As System.Type)
            MyBase.New(field, fieldType)
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim loReturn As Object
            Select Case Me.Field
                Case DBEScriptsBOFieldNames.sc_pk
                    loReturn = CType(component, DBEScriptsBO).sc_pk
                Case DBEScriptsBOFieldNames.sc_dbe_pk
                    loReturn = CType(component, DBEScriptsBO).sc_dbe_pk
                Case DBEScriptsBOFieldNames.sc_db_ToExecuteOn
                    loReturn = CType(component, DBEScriptsBO).sc_db_ToExecuteOn
                Case DBEScriptsBOFieldNames.sc_Type
                    loReturn = CType(component, DBEScriptsBO).sc_Type
                Case DBEScriptsBOFieldNames.sc_Priority
                    loReturn = CType(component, DBEScriptsBO).sc_Priority
                Case DBEScriptsBOFieldNames.sc_Description
                    loReturn = CType(component, DBEScriptsBO).sc_Description
                Case DBEScriptsBOFieldNames.sc_Sql
                    loReturn = CType(component, DBEScriptsBO).sc_Sql
                Case DBEScriptsBOFieldNames.sc_CreatedAt
                    loReturn = CType(component, DBEScriptsBO).sc_CreatedAt
                Case DBEScriptsBOFieldNames.sc_Version
                    loReturn = CType(component, DBEScriptsBO).sc_Version
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
            Return loReturn
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case Me.Field
                Case DBEScriptsBOFieldNames.sc_pk
                    CType(component, DBEScriptsBO).sc_pk = CInt(value)
                Case DBEScriptsBOFieldNames.sc_dbe_pk
                    CType(component, DBEScriptsBO).sc_dbe_pk = CInt(value)
                Case DBEScriptsBOFieldNames.sc_db_ToExecuteOn
                    CType(component, DBEScriptsBO).sc_db_ToExecuteOn = CInt(value)
                Case DBEScriptsBOFieldNames.sc_Type
                    CType(component, DBEScriptsBO).sc_Type = CType(value, ScriptType)
                Case DBEScriptsBOFieldNames.sc_Priority
                    CType(component, DBEScriptsBO).sc_Priority = CInt(value)
                Case DBEScriptsBOFieldNames.sc_Description
                    CType(component, DBEScriptsBO).sc_Description = CStr(value)
                Case DBEScriptsBOFieldNames.sc_Sql
                    CType(component, DBEScriptsBO).sc_Sql = CStr(value)
                Case DBEScriptsBOFieldNames.sc_CreatedAt
                    CType(component, DBEScriptsBO).sc_CreatedAt = CDate(value)
                Case DBEScriptsBOFieldNames.sc_Version
                    CType(component, DBEScriptsBO).sc_Version = CInt(value)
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

    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim llReturn As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return llReturn
        End Get
    End Property

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

#End Region

#Region "Shared Declarations"

    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False

    Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(14)

    Private Shared _AllFieldsList As New List(Of String)(9)

    Private Shared _FieldDbTypes As New Dictionary(Of String, System.Data.DbType)(9)

    Private Shared _FieldEnums As New BusinessLayerFieldEnumDictionary(10)

    Private Shared _FieldLengths As New Dictionary(Of String, Integer)(9)

    Private Shared _FieldNativeDbTypes As New Dictionary(Of String, Integer)(9)

    Private Shared _FieldPermissionKeys As New Dictionary(Of String, String)(9)
#End Region

    Shared Sub New()
        _PropertyDescriptors.Add("sc_pk", New FieldDescriptor(DBEScriptsBOFieldNames.sc_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("sc_dbe_pk", New FieldDescriptor(DBEScriptsBOFieldNames.sc_dbe_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("sc_db_ToExecuteOn", New FieldDescriptor(DBEScriptsBOFieldNames.sc_db_ToExecuteOn, GetType(System.Int32)))
        _PropertyDescriptors.Add("sc_Type", New FieldDescriptor(DBEScriptsBOFieldNames.sc_Type, GetType(ScriptType)))
        _PropertyDescriptors.Add("sc_Priority", New FieldDescriptor(DBEScriptsBOFieldNames.sc_Priority, GetType(System.Int32)))
        _PropertyDescriptors.Add("sc_Description", New FieldDescriptor(DBEScriptsBOFieldNames.sc_Description, GetType(System.String)))
        _PropertyDescriptors.Add("sc_Sql", New FieldDescriptor(DBEScriptsBOFieldNames.sc_Sql, GetType(System.String)))
        _PropertyDescriptors.Add("sc_CreatedAt", New FieldDescriptor(DBEScriptsBOFieldNames.sc_CreatedAt, GetType(System.DateTime)))
        _PropertyDescriptors.Add("sc_Version", New FieldDescriptor(DBEScriptsBOFieldNames.sc_Version, GetType(System.Int32)))

        _AllFieldsList.Add("sc_pk")
        _AllFieldsList.Add("sc_dbe_pk")
        _AllFieldsList.Add("sc_db_ToExecuteOn")
        _AllFieldsList.Add("sc_Type")
        _AllFieldsList.Add("sc_Priority")
        _AllFieldsList.Add("sc_Description")
        _AllFieldsList.Add("sc_Sql")
        _AllFieldsList.Add("sc_CreatedAt")
        _AllFieldsList.Add("sc_Version")

        _FieldDbTypes.Add("sc_pk", DbType.Int32)
        _FieldDbTypes.Add("sc_dbe_pk", DbType.Int32)
        _FieldDbTypes.Add("sc_db_ToExecuteOn", DbType.Int32)
        _FieldDbTypes.Add("sc_Type", DbType.Int32)
        _FieldDbTypes.Add("sc_Priority", DbType.Int32)
        _FieldDbTypes.Add("sc_Description", DbType.AnsiString)
        _FieldDbTypes.Add("sc_Sql", DbType.String)
        _FieldDbTypes.Add("sc_CreatedAt", DbType.DateTime)
        _FieldDbTypes.Add("sc_Version", DbType.Int32)

        _FieldEnums.Add("sc_pk", DBEScriptsBOFieldNames.sc_pk)
        _FieldEnums.Add("sc_dbe_pk", DBEScriptsBOFieldNames.sc_dbe_pk)
        _FieldEnums.Add("sc_db_ToExecuteOn", DBEScriptsBOFieldNames.sc_db_ToExecuteOn)
        _FieldEnums.Add("sc_Type", DBEScriptsBOFieldNames.sc_Type)
        _FieldEnums.Add("sc_Priority", DBEScriptsBOFieldNames.sc_Priority)
        _FieldEnums.Add("sc_Description", DBEScriptsBOFieldNames.sc_Description)
        _FieldEnums.Add("sc_Sql", DBEScriptsBOFieldNames.sc_Sql)
        _FieldEnums.Add("sc_CreatedAt", DBEScriptsBOFieldNames.sc_CreatedAt)
        _FieldEnums.Add("sc_Version", DBEScriptsBOFieldNames.sc_Version)
        _FieldEnums.Add("CUSTOM_FIELD", DBEScriptsBOFieldNames.CUSTOM_FIELD)

        _FieldLengths.Add("sc_pk", 4)
        _FieldLengths.Add("sc_dbe_pk", 4)
        _FieldLengths.Add("sc_db_ToExecuteOn", 4)
        _FieldLengths.Add("sc_Type", 4)
        _FieldLengths.Add("sc_Priority", 4)
        _FieldLengths.Add("sc_Description", 500)
        _FieldLengths.Add("sc_Sql", -1)
        _FieldLengths.Add("sc_CreatedAt", 8)
        _FieldLengths.Add("sc_Version", 4)

        _FieldNativeDbTypes.Add("sc_pk", 8)
        _FieldNativeDbTypes.Add("sc_dbe_pk", 8)
        _FieldNativeDbTypes.Add("sc_db_ToExecuteOn", 8)
        _FieldNativeDbTypes.Add("sc_Type", 8)
        _FieldNativeDbTypes.Add("sc_Priority", 8)
        _FieldNativeDbTypes.Add("sc_Description", 22)
        _FieldNativeDbTypes.Add("sc_Sql", 12)
        _FieldNativeDbTypes.Add("sc_CreatedAt", 4)
        _FieldNativeDbTypes.Add("sc_Version", 8)
    End Sub
End Class
