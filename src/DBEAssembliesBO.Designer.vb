Partial Public Class DBEAssembliesBO
    Inherits BusinessLayer


    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    'Do not modify it using the code editor.


    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Dim as_db_pkRelationship As New StrataFrame.Business.BusinessParentRelationship
        Dim as_assemblypathRequiredField As New StrataFrame.Business.RequiredField
        as_db_pkRelationship.ForeignKeyField = New String() {"as_db_pk"}
        as_db_pkRelationship.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEDatabasesBO"
        as_db_pkRelationship.ParentPrimaryKeyField = New String() {"db_pk"}
        Me.ParentRelationship = as_db_pkRelationship
        as_assemblypathRequiredField.FieldName = "as_assemblypath"
        as_assemblypathRequiredField.FieldType = System.Data.SqlDbType.Text
        Me.RequiredFields.AddRange(New StrataFrame.Business.RequiredField() {as_assemblypathRequiredField})
        Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.Overwrite
    End Sub

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As StrataFrame.Business.RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal value As StrataFrame.Business.RequiredFieldsCollection)
            MyBase.RequiredFields = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As StrataFrame.Business.IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal value As StrataFrame.Business.IBusinessParentRelationship)
            MyBase.ParentRelationship = value
        End Set
    End Property

#Region "Column Definitions"

    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[as_pk],[as_db_pk],[as_Rank],[as_securitylevel],[as_assemblypath],[as_PostDeployScript],[as_createsps],[as_spnametype],[as_created],[as_autosprocschema]"
        End Get
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    Private Shared _PrimaryKeyFields() As String = {"as_pk"}
    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            Return _PrimaryKeyFields
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBEAssemblies"
        End Get
    End Property

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        Return New System.Data.DataColumn() {New System.Data.DataColumn("as_pk", GetType(Int32)), _
         New System.Data.DataColumn("as_db_pk", GetType(Int32)), _
         New System.Data.DataColumn("as_Rank", GetType(Int32)), _
         New System.Data.DataColumn("as_securitylevel", GetType(Int32)), _
         New System.Data.DataColumn("as_assemblypath", GetType(String)), _
         New System.Data.DataColumn("as_PostDeployScript", GetType(String)), _
         New System.Data.DataColumn("as_createsps", GetType(Boolean)), _
         New System.Data.DataColumn("as_spnametype", GetType(Int32)), _
         New System.Data.DataColumn("as_created", GetType(System.DateTime)), _
         New System.Data.DataColumn("as_autosprocschema", GetType(String))}
    End Function

#End Region

    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEAssembliesBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEAssembliesBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

    Private Shared _AllFieldsList As List(Of String)
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property

    Private Shared _FieldDbTypes As Dictionary(Of String, System.Data.DbType)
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

    Private Shared _FieldLengths As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property

    Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property

    Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Primary Key"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_pk() As Integer
        Get
            Return CType(CurrentRow("as_pk"), Integer)
        End Get
        Set(ByVal value As Integer)
            CurrentRow("as_pk") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Foreign Key"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_db_pk() As Integer
        Get
            Return CType(CurrentRow("as_db_pk"), Integer)
        End Get
        Set(ByVal value As Integer)
            CurrentRow("as_db_pk") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("The order in which this stored procedure should be deployed"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_Rank() As Integer
        Get
            Return CType(CurrentRow("as_Rank"), Integer)
        End Get
        Set(ByVal value As Integer)
            CurrentRow("as_Rank") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Security Level"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_securitylevel() As Microsoft.SqlServer.Management.Smo.AssemblySecurityLevel
        Get
            Return CType(CurrentRow("as_securitylevel"), Microsoft.SqlServer.Management.Smo.AssemblySecurityLevel)
        End Get
        Set(ByVal value As Microsoft.SqlServer.Management.Smo.AssemblySecurityLevel)
            CurrentRow("as_securitylevel") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Path to Assembly"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_assemblypath() As String
        Get
            Return CType(CurrentRow("as_assemblypath"), String)
        End Get
        Set(ByVal value As String)
            CurrentRow("as_assemblypath") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Script that is executed after the assembly is deployed and before the auto sprocs are deployed"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_PostDeployScript() As String
        Get
            Return CType(CurrentRow("as_PostDeployScript"), String)
        End Get
        Set(ByVal value As String)
            CurrentRow("as_PostDeployScript") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Create Stored Procedures"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_createsps() As Boolean
        Get
            Return CType(CurrentRow("as_createsps"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            CurrentRow("as_createsps") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Stored Procedure Name"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_spnametype() As VelmeNex.StrataFrame.DBEngine.SQL.AssemblyProcedureNameType
        Get
            Return CType(CurrentRow("as_spnametype"), VelmeNex.StrataFrame.DBEngine.SQL.AssemblyProcedureNameType)
        End Get
        Set(ByVal value As VelmeNex.StrataFrame.DBEngine.SQL.AssemblyProcedureNameType)
            CurrentRow("as_spnametype") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("This field was imported."), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_created() As Date
        Get
            Return CType(CurrentRow("as_created"), Date)
        End Get
        Set(ByVal value As Date)
            CurrentRow("as_created") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("The schema of the auto-generated sprocs"), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property as_autosprocschema() As String
        Get
            Return CType(CurrentRow("as_autosprocschema"), String)
        End Get
        Set(ByVal value As String)
            CurrentRow("as_autosprocschema") = value
        End Set
    End Property

#Region "Field enum names"

    Public Enum DBEAssembliesBOFieldNames
        as_pk
        as_db_pk
        as_Rank
        as_securitylevel
        as_assemblypath
        as_PostDeployScript
        as_createsps
        as_spnametype
        as_created
        as_autosprocschema
        CUSTOM_FIELD
    End Enum

#End Region

    Public Overrides Function GetFieldEnumType() As System.Type
        Return GetType(DBEAssembliesBOFieldNames)
    End Function

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DBEAssembliesBOFieldNames)(Field, CustomField, PermissionKey, Perm)
    End Function

    Public Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEAssembliesBOFieldNames))

    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEAssembliesBOFieldNames)))
    End Sub

#Region "Property Descriptors"

#Region "Property Descriptor Class"

    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEAssembliesBOFieldNames)

        Private Shared _ComponentType As Type = GetType(DBEAssembliesBO)

        Public Sub New(ByVal field As DBEAssembliesBOFieldNames, ByVal fieldType As System.Type)
            MyBase.New(field, fieldType)
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim bo As DBEAssembliesBO = DirectCast(component, DBEAssembliesBO)
            Select Case Field
                Case DBEAssembliesBOFieldNames.as_pk
                    Return bo.as_pk
                Case DBEAssembliesBOFieldNames.as_db_pk
                    Return bo.as_db_pk
                Case DBEAssembliesBOFieldNames.as_Rank
                    Return bo.as_Rank
                Case DBEAssembliesBOFieldNames.as_securitylevel
                    Return bo.as_securitylevel
                Case DBEAssembliesBOFieldNames.as_assemblypath
                    Return bo.as_assemblypath
                Case DBEAssembliesBOFieldNames.as_PostDeployScript
                    Return bo.as_PostDeployScript
                Case DBEAssembliesBOFieldNames.as_createsps
                    Return bo.as_createsps
                Case DBEAssembliesBOFieldNames.as_spnametype
                    Return bo.as_spnametype
                Case DBEAssembliesBOFieldNames.as_created
                    Return bo.as_created
                Case DBEAssembliesBOFieldNames.as_autosprocschema
                    Return bo.as_autosprocschema
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Dim bo As DBEAssembliesBO = DirectCast(component, DBEAssembliesBO)
            Select Case Field
                Case DBEAssembliesBOFieldNames.as_pk
                    bo.as_pk = CType(value, Integer)
                Case DBEAssembliesBOFieldNames.as_db_pk
                    bo.as_db_pk = CType(value, Integer)
                Case DBEAssembliesBOFieldNames.as_Rank
                    bo.as_Rank = CType(value, Integer)
                Case DBEAssembliesBOFieldNames.as_securitylevel
                    bo.as_securitylevel = CType(value, Microsoft.SqlServer.Management.Smo.AssemblySecurityLevel)
                Case DBEAssembliesBOFieldNames.as_assemblypath
                    bo.as_assemblypath = CType(value, String)
                Case DBEAssembliesBOFieldNames.as_PostDeployScript
                    bo.as_PostDeployScript = CType(value, String)
                Case DBEAssembliesBOFieldNames.as_createsps
                    bo.as_createsps = CType(value, Boolean)
                Case DBEAssembliesBOFieldNames.as_spnametype
                    bo.as_spnametype = CType(value, VelmeNex.StrataFrame.DBEngine.SQL.AssemblyProcedureNameType)
                Case DBEAssembliesBOFieldNames.as_created
                    bo.as_created = CType(value, Date)
                Case DBEAssembliesBOFieldNames.as_autosprocschema
                    bo.as_autosprocschema = CType(value, String)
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
            Dim Evaluated As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return Evaluated
        End Get
    End Property

    Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(15)
    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

    Shared Sub New()
        _PropertyDescriptors.Add("as_pk", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_pk, GetType(Int32)))
        _PropertyDescriptors.Add("as_db_pk", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_db_pk, GetType(Int32)))
        _PropertyDescriptors.Add("as_Rank", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_Rank, GetType(Int32)))
        _PropertyDescriptors.Add("as_securitylevel", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_securitylevel, GetType(Microsoft.SqlServer.Management.Smo.AssemblySecurityLevel)))
        _PropertyDescriptors.Add("as_assemblypath", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_assemblypath, GetType(String)))
        _PropertyDescriptors.Add("as_PostDeployScript", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_PostDeployScript, GetType(String)))
        _PropertyDescriptors.Add("as_createsps", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_createsps, GetType(Boolean)))
        _PropertyDescriptors.Add("as_spnametype", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_spnametype, GetType(VelmeNex.StrataFrame.DBEngine.SQL.AssemblyProcedureNameType)))
        _PropertyDescriptors.Add("as_created", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_created, GetType(Date)))
        _PropertyDescriptors.Add("as_autosprocschema", New DBEAssembliesBO.FieldDescriptor(DBEAssembliesBOFieldNames.as_autosprocschema, GetType(String)))

        _AllFieldsList = New List(Of String)(10)
        _AllFieldsList.Add("as_pk")
        _AllFieldsList.Add("as_db_pk")
        _AllFieldsList.Add("as_Rank")
        _AllFieldsList.Add("as_securitylevel")
        _AllFieldsList.Add("as_assemblypath")
        _AllFieldsList.Add("as_PostDeployScript")
        _AllFieldsList.Add("as_createsps")
        _AllFieldsList.Add("as_spnametype")
        _AllFieldsList.Add("as_created")
        _AllFieldsList.Add("as_autosprocschema")

        _FieldDbTypes = New Dictionary(Of String, System.Data.DbType)(10)
        _FieldDbTypes.Add("as_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("as_db_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("as_Rank", System.Data.DbType.Int32)
        _FieldDbTypes.Add("as_securitylevel", System.Data.DbType.Int32)
        _FieldDbTypes.Add("as_assemblypath", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("as_PostDeployScript", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("as_createsps", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("as_spnametype", System.Data.DbType.Int32)
        _FieldDbTypes.Add("as_created", System.Data.DbType.DateTime)
        _FieldDbTypes.Add("as_autosprocschema", System.Data.DbType.String)

        _FieldEnums = New BusinessLayerFieldEnumDictionary(11)
        _FieldEnums.Add("as_pk", DBEAssembliesBOFieldNames.as_pk)
        _FieldEnums.Add("as_db_pk", DBEAssembliesBOFieldNames.as_db_pk)
        _FieldEnums.Add("as_Rank", DBEAssembliesBOFieldNames.as_Rank)
        _FieldEnums.Add("as_securitylevel", DBEAssembliesBOFieldNames.as_securitylevel)
        _FieldEnums.Add("as_assemblypath", DBEAssembliesBOFieldNames.as_assemblypath)
        _FieldEnums.Add("as_PostDeployScript", DBEAssembliesBOFieldNames.as_PostDeployScript)
        _FieldEnums.Add("as_createsps", DBEAssembliesBOFieldNames.as_createsps)
        _FieldEnums.Add("as_spnametype", DBEAssembliesBOFieldNames.as_spnametype)
        _FieldEnums.Add("as_created", DBEAssembliesBOFieldNames.as_created)
        _FieldEnums.Add("as_autosprocschema", DBEAssembliesBOFieldNames.as_autosprocschema)
        _FieldEnums.Add("CUSTOM_FIELD", DBEAssembliesBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New Dictionary(Of String, Integer)(10)
        _FieldLengths.Add("as_pk", 4)
        _FieldLengths.Add("as_db_pk", 4)
        _FieldLengths.Add("as_Rank", 4)
        _FieldLengths.Add("as_securitylevel", 4)
        _FieldLengths.Add("as_assemblypath", -1)
        _FieldLengths.Add("as_PostDeployScript", -1)
        _FieldLengths.Add("as_createsps", 1)
        _FieldLengths.Add("as_spnametype", 4)
        _FieldLengths.Add("as_created", 8)
        _FieldLengths.Add("as_autosprocschema", 100)

        _FieldNativeDbTypes = New Dictionary(Of String, Integer)(10)
        _FieldNativeDbTypes.Add("as_pk", 8)
        _FieldNativeDbTypes.Add("as_db_pk", 8)
        _FieldNativeDbTypes.Add("as_Rank", 8)
        _FieldNativeDbTypes.Add("as_securitylevel", 8)
        _FieldNativeDbTypes.Add("as_assemblypath", 22)
        _FieldNativeDbTypes.Add("as_PostDeployScript", 22)
        _FieldNativeDbTypes.Add("as_createsps", 2)
        _FieldNativeDbTypes.Add("as_spnametype", 8)
        _FieldNativeDbTypes.Add("as_created", 4)
        _FieldNativeDbTypes.Add("as_autosprocschema", 12)

        _FieldPermissionKeys = New Dictionary(Of String, String)(10)
    End Sub

#End Region

    Private _SkipRulesCheck As Boolean = False
    <System.ComponentModel.Category("StrataFrame: Framework"), _
     System.ComponentModel.Description("When True, all of the rules checking is ignored.  This is used when importing a database to prevent errors that may have been established outside of the meta-data engine."), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property SkipRulesCheck() As Boolean
        Get
            Return _SkipRulesCheck
        End Get
        Set(ByVal value As Boolean)
            _SkipRulesCheck = value
        End Set
    End Property

End Class
