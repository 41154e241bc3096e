Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Security
Imports VelmeNex.StrataFrame.UI.Windows.Forms


<Serializable()> _
Public Class DatabaseProfileSearchBO
    Inherits VelmeNex.StrataFrame.Business.BusinessLayer
#Region " Dispose "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Components Is Nothing Then
                Components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Component Designer generated code "

    Private components As IContainer

    <System.Diagnostics.DebuggerNonUserCode()> Private Sub InitializeComponent()
    End Sub

#End Region

#Region " Custom Properties "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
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
            Return "[search_PrimaryKey],[search_Type],[search_Schema],[search_Database]," _
                + "[search_Name]"
        End Get
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame_Psuedo"
        End Get
    End Property

    Private Shared _PrimaryKeyFields As String() = {"search_PrimaryKey"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DatabaseProfileSearch"
        End Get
    End Property

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

    Protected Overrides Function CreateTableSchema() As DataColumn()
        Return New DataColumn() {New DataColumn("search_PrimaryKey", GetType(System.Int32)), _
            New DataColumn("search_Type", GetType(System.Int32)), _
            New DataColumn("search_Schema", GetType(System.String)), _
            New DataColumn("search_Database", GetType(System.String)), _
            New DataColumn("search_Name", GetType(System.String))}
    End Function

#End Region

#Region " AddBrokenRule "

    Protected Sub AddBrokenRule(ByVal Field As DatabaseProfileSearchBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub
    Protected Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub
    Protected Sub AddBrokenRuleByKey(ByVal Field As DatabaseProfileSearchBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub
    Protected Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

#End Region

#Region " Field Metadata "
    Private Shared _AllFieldsList As System.Collections.Generic.List(Of String)
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    Private Shared _FieldDbTypes As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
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

    Private Shared _FieldLengths As System.Collections.Generic.Dictionary(Of String, System.Int32)
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, System.Int32)
        Get
            Return _FieldLengths
        End Get
    End Property

    Private Shared _FieldNativeDbTypes As System.Collections.Generic.Dictionary(Of String, System.Int32)
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Int32)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    Private Shared _FieldPermissionKeys As System.Collections.Generic.Dictionary(Of String, System.String)
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, System.String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

#End Region

#Region " Fields "
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Description("Primary Key")> _
    <BusinessFieldDisplayInEditor()> _
    Public Property search_PrimaryKey() As Integer
        Get
            Return CurrentRow.Item("search_PrimaryKey")
        End Get
        Set(ByVal Value As Integer)
            CurrentRow.Item("search_PrimaryKey") = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Description("Search Type")> _
    <BusinessFieldDisplayInEditor()> _
    Public Property search_Type() As ProfileSearchType
        Get
            Return CurrentRow.Item("search_Type")
        End Get
        Set(ByVal Value As ProfileSearchType)
            CurrentRow.Item("search_Type") = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Description("")> _
    <BusinessFieldDisplayInEditor()> _
    Public Property search_Schema() As String
        Get
            Return CurrentRow.Item("search_Schema")
        End Get
        Set(ByVal Value As String)
            CurrentRow.Item("search_Schema") = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Description("")> _
    <BusinessFieldDisplayInEditor()> _
    Public Property search_Database() As String
        Get
            Return CurrentRow.Item("search_Database")
        End Get
        Set(ByVal Value As String)
            CurrentRow.Item("search_Database") = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Description("")> _
    <BusinessFieldDisplayInEditor()> _
    Public Property search_Name() As String
        Get
            Return CurrentRow.Item("search_Name")
        End Get
        Set(ByVal Value As String)
            CurrentRow.Item("search_Name") = Value
        End Set
    End Property

#End Region

#Region " Get Field Enum "

    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DatabaseProfileSearchBOFieldNames)
    End Function

#End Region

#Region " CheckFieldSecurity "

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As PermissionInfo) As CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DatabaseProfileSearchBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    Public Delegate Sub CheckFieldSecurityEventHandler(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DatabaseProfileSearchBOFieldNames))

    Public Event CheckFieldSecurity As CheckFieldSecurityEventHandler
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DatabaseProfileSearchBOFieldNames)))
    End Sub

#End Region

#Region " PropertyDescriptorDictionary "

    ' This private class implements concrete versions of GetValue and SetValue.
    Private Class FieldDescriptor
        Inherits VelmeNex.StrataFrame.Business.FieldPropertyDescriptor(Of DatabaseProfileSearchBOFieldNames)
        
        Public Sub New(ByVal [field] As DatabaseProfileSearchBOFieldNames, ByVal fieldType As Type)
            MyBase.New([field], fieldType)
        End Sub


        Private Shared _ComponentType As Type = GetType(DatabaseProfileSearchBO)
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return _ComponentType
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object  
            Select Case Me.Field
                Case DatabaseProfileSearchBOFieldNames.search_PrimaryKey
                    Return CType(component, DatabaseProfileSearchBO).search_PrimaryKey
                Case DatabaseProfileSearchBOFieldNames.search_Type
                    Return CType(component, DatabaseProfileSearchBO).search_Type
                Case DatabaseProfileSearchBOFieldNames.search_Schema
                    Return CType(component, DatabaseProfileSearchBO).search_Schema
                Case DatabaseProfileSearchBOFieldNames.search_Database
                    Return CType(component, DatabaseProfileSearchBO).search_Database
                Case DatabaseProfileSearchBOFieldNames.search_Name
                    Return CType(component, DatabaseProfileSearchBO).search_Name
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case Me.Field
                Case DatabaseProfileSearchBOFieldNames.search_PrimaryKey
                    CType(component, DatabaseProfileSearchBO).search_PrimaryKey = CType(value, Integer)
                Case DatabaseProfileSearchBOFieldNames.search_Type
                    CType(component, DatabaseProfileSearchBO).search_Type = CType(value, ProfileSearchType)
                Case DatabaseProfileSearchBOFieldNames.search_Schema
                    CType(component, DatabaseProfileSearchBO).search_Schema = CType(value, String)
                Case DatabaseProfileSearchBOFieldNames.search_Database
                    CType(component, DatabaseProfileSearchBO).search_Database = CType(value, String)
                Case DatabaseProfileSearchBOFieldNames.search_Name
                    CType(component, DatabaseProfileSearchBO).search_Name = CType(value, String)
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Sub

    End Class

    ' Static fields for the dictionary.
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(10)

    Shared Sub New()
        'Create the property descriptors
        _PropertyDescriptors.Add("search_PrimaryKey", New FieldDescriptor(DatabaseProfileSearchBOFieldNames.search_PrimaryKey, GetType(System.Int32)))
        _PropertyDescriptors.Add("search_Type", New FieldDescriptor(DatabaseProfileSearchBOFieldNames.search_Type, GetType(ProfileSearchType)))
        _PropertyDescriptors.Add("search_Schema", New FieldDescriptor(DatabaseProfileSearchBOFieldNames.search_Schema, GetType(System.String)))
        _PropertyDescriptors.Add("search_Database", New FieldDescriptor(DatabaseProfileSearchBOFieldNames.search_Database, GetType(System.String)))
        _PropertyDescriptors.Add("search_Name", New FieldDescriptor(DatabaseProfileSearchBOFieldNames.search_Name, GetType(System.String)))

        'Build the field metadata
        _AllFieldsList = New System.Collections.Generic.List(Of String)(5)
        _AllFieldsList.Add("search_PrimaryKey")
        _AllFieldsList.Add("search_Type")
        _AllFieldsList.Add("search_Schema")
        _AllFieldsList.Add("search_Database")
        _AllFieldsList.Add("search_Name")

        _FieldDbTypes = New System.Collections.Generic.Dictionary(Of String, System.Data.DbType)(5)
        _FieldDbTypes.Add("search_PrimaryKey", System.Data.DbType.Int32)
        _FieldDbTypes.Add("search_Type", System.Data.DbType.Int32)
        _FieldDbTypes.Add("search_Schema", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("search_Database", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("search_Name", System.Data.DbType.AnsiString)

        _FieldEnums = New BusinessLayerFieldEnumDictionary(6)
        _FieldEnums.Add("search_PrimaryKey", DatabaseProfileSearchBOFieldNames.search_PrimaryKey)
        _FieldEnums.Add("search_Type", DatabaseProfileSearchBOFieldNames.search_Type)
        _FieldEnums.Add("search_Schema", DatabaseProfileSearchBOFieldNames.search_Schema)
        _FieldEnums.Add("search_Database", DatabaseProfileSearchBOFieldNames.search_Database)
        _FieldEnums.Add("search_Name", DatabaseProfileSearchBOFieldNames.search_Name)
        _FieldEnums.Add("CUSTOM_FIELD", DatabaseProfileSearchBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New System.Collections.Generic.Dictionary(Of String, System.Int32)(5)
        _FieldLengths.Add("search_PrimaryKey", 4)
        _FieldLengths.Add("search_Type", 4)
        _FieldLengths.Add("search_Schema", 10)
        _FieldLengths.Add("search_Database", 10)
        _FieldLengths.Add("search_Name", 10)

        _FieldNativeDbTypes = New System.Collections.Generic.Dictionary(Of String, System.Int32)(5)
        _FieldNativeDbTypes.Add("search_PrimaryKey", 8)
        _FieldNativeDbTypes.Add("search_Type", 8)
        _FieldNativeDbTypes.Add("search_Schema", 22)
        _FieldNativeDbTypes.Add("search_Database", 22)
        _FieldNativeDbTypes.Add("search_Name", 22)

        _FieldPermissionKeys = New System.Collections.Generic.Dictionary(Of String, System.String)(5)
    End Sub

    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim Prev As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return Prev
        End Get
    End Property

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property


#End Region

#Region " New "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Win Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        AddHandlers()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As IContainer)
        MyBase.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        AddHandlers()
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        'Add any initialization after the MyBase.New(info, context) call.
        InitializeComponent()
        AddHandlers()
    End Sub

#End Region

#Region " AddHandlers "

    Private Sub AddHandlers()
        AddHandler Me.CheckRulesOnCurrentRow, AddressOf DatabaseProfileSearchBO_CheckRulesOnCurrentRow
        AddHandler Me.SetDefaultValues, AddressOf DatabaseProfileSearchBO_SetDefaultValues
    End Sub

#End Region

#Region " Event Handlers "

    Private Sub DatabaseProfileSearchBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs)
        'Add any special rules here...
    End Sub

    Private Sub DatabaseProfileSearchBO_SetDefaultValues()
        'update any changes to the default values here...
    End Sub

#End Region

#Region "Special Methods"
    'Fills this BO with the results of a search
    Public Sub FillWithSearchResults(ByVal profilePk As Integer, ByVal queryText As String, _
         ByVal includeNamesAndDescriptions As Boolean, ByVal includeCodeBody As Boolean, ByVal includeProcedures As Boolean, _
         ByVal includeFunctions As Boolean, ByVal includeViews As Boolean, ByVal includeScripts As Boolean)

        'call search_query sproc and pass in params
        Dim sqlCommand As New System.Data.SqlClient.SqlCommand("dbo.Search_Query")
        sqlCommand.CommandType = CommandType.StoredProcedure

        queryText = "%" & queryText & "%"

        'set first parameter
        sqlCommand.Parameters.Add("@profilePk", SqlDbType.Int).Value = profilePk
        sqlCommand.Parameters.Add("@queryText", SqlDbType.NVarChar).Value = queryText
        sqlCommand.Parameters.Add("@includeNamesAndDescriptions", SqlDbType.Bit).Value = includeNamesAndDescriptions
        sqlCommand.Parameters.Add("@includeCodeBody", SqlDbType.Bit).Value = includeCodeBody
        sqlCommand.Parameters.Add("@includeProcedures", SqlDbType.Bit).Value = includeProcedures
        sqlCommand.Parameters.Add("@includeFunctions", SqlDbType.Bit).Value = includeFunctions
        sqlCommand.Parameters.Add("@includeViews", SqlDbType.Bit).Value = includeViews
        sqlCommand.Parameters.Add("@includeDeployScripts", SqlDbType.Bit).Value = includeScripts

        FillDataTable(sqlCommand)

    End Sub
#End Region

#Region " Field Names "

    Public Enum DatabaseProfileSearchBOFieldNames As Integer
        search_PrimaryKey = 0
        search_Type = 1
        search_Schema = 2
        search_Database = 3
        search_Name = 4
        CUSTOM_FIELD = 5
    End Enum

#End Region

End Class
