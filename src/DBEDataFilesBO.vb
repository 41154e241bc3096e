Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports System.Text.RegularExpressions

Public Class DBEDataFilesBO
    Inherits VelmeNex.StrataFrame.Business.BusinessLayer
    Implements IProfile

    '------------------------------------------------------------
    'Rule generator modification start
    'Property Access Modifier Identifier:PublicAccessModifier
    'Property Access Modifier Identifier:PublicAccessModifier
    'Property Access Modifier Identifier:PublicAccessModifier
    '------------------------------------------------------------

#Region " DBEDataFilesBO Constructors "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        'Required to support the Windows.Forms Class designer
        Container.Add(Me)
        InitializeComponent()
    End Sub
#End Region

#Region " DBEDataFilesBO Exposed Properties and Defaults"


    '''<summary>Fields within this object must be set.  This has to exist to provide default sort.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As VelmeNex.StrataFrame.Business.RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal Value As VelmeNex.StrataFrame.Business.RequiredFieldsCollection)
            MyBase.RequiredFields = Value
        End Set
    End Property
    ''' <summary>
    ''' File Group parent primary key.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal Value As IBusinessParentRelationship)
            MyBase.ParentRelationship = Value
        End Set
    End Property
#End Region

#Region " DBEDataFilesBO Form/Page Public / Friend Subs & functions"


#End Region

#Region " DBEDataFilesBO Base Overrides "
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+Remove this region if the data related to the BO will not reside in a database.+
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            Return "[fil_pk],[fil_fg_pk],[fil_name],[fil_growthtype],[fil_growthamt],[fil_maxfilesize],[fil_initialfilesize],[fil_created]"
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
            Return "DBEDataFiles"
        End Get
    End Property
    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property
    '-----------------------------------------
    'Rule generator modification start
    'Database Support
    '-----------------------------------------
    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        Dim _columns(7) As DataColumn
        _columns(0) = New DataColumn("fil_pk", GetType(System.Int32))
        _columns(1) = New DataColumn("fil_fg_pk", GetType(System.Int32))
        _columns(2) = New DataColumn("fil_name", GetType(String))
        _columns(3) = New DataColumn("fil_growthtype", GetType(System.Int32))
        _columns(4) = New DataColumn("fil_growthamt", GetType(System.Decimal))
        _columns(5) = New DataColumn("fil_maxfilesize", GetType(System.Decimal))
        _columns(6) = New DataColumn("fil_initialfilesize", GetType(System.Decimal))
        _columns(7) = New DataColumn("fil_created", GetType(System.DateTime))
        Return _columns
    End Function
#End Region

#Region " DBEDataFilesBO Exposed Broken Rules "
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Broken Rules Code.  Do not edit these subrountines.          +
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    ''' <summary>
    ''' Adds Broken Rule
    ''' </summary>
    ''' <param name="Field"> Its upto the user or programmer to pass relevant fieldname for which Rule is broken.</param>
    ''' <param name="ErrorMessage">Custom error description which explains cause and resolution to resolve
    ''' broken rule.</param>
    ''' <remarks>Current Row is validated.</remarks>
    Protected Sub AddBrokenRule _
       (ByVal Field As DBEDataFilesBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub
    ''' <summary>
    ''' Adds Broken Rule
    ''' </summary>
    ''' <param name="FieldName"> Its upto the user or programmer to pass relevant fieldname for which Rule is broken.</param>
    ''' <param name="ErrorMessage">Custom error description which explains cause and resolution to resolve
    ''' broken rule.</param>
    ''' <remarks>Current Row is validated.</remarks>
    Protected Sub AddBrokenRule _
       (ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Adds Broken Rule
    ''' </summary>
    ''' <param name="Field"> Its upto the user or programmer to pass relevant fieldname for which Rule is broken.</param>
    ''' <param name="ErrorMessageKey">Custom key to error message description which explains cause and resolution to resolve
    ''' broken rule.</param>
    ''' <remarks>Current Row is validated.</remarks>
    Protected Sub AddBrokenRuleByKey _
       (ByVal Field As DBEDataFilesBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' Adds Broken Rule
    ''' </summary>
    ''' <param name="FieldName"> Its upto the user or programmer to pass relevant fieldname for which Rule is broken.</param>
    ''' <param name="ErrorMessageKey">Custom key to error message description which explains cause and resolution to resolve
    ''' broken rule.</param>
    ''' <remarks>Current Row is validated.</remarks>
    Protected Sub AddBrokenRuleByKey _
       (ByVal FieldName As String, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
    End Sub

#End Region

#Region " DBEDataFilesBO Exposed Rule Changed Event "


#End Region

#Region " DBEDataFilesBO Exposed Properties and Defaults "
    Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
        Get
            Return _AllFieldsList
        End Get
    End Property
    Public Overrides ReadOnly Property FieldDbTypes() As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
        Get
            Return _FieldDbTypes
        End Get
    End Property
    Public Overrides ReadOnly Property FieldEnums() As VelmeNex.StrataFrame.Business.BusinessLayerFieldEnumDictionary
        Get
            Return _FieldEnums
        End Get
    End Property
    Public Overrides ReadOnly Property FieldLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldLengths
        End Get
    End Property
    Public Overrides ReadOnly Property FieldNativeDbTypes() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return _FieldNativeDbTypes
        End Get
    End Property
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property


    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Primary Key"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_pk() As System.Int32
        Get
            Return CInt(MyBase.CurrentRow("fil_pk"))
        End Get
        Set(ByVal Value As System.Int32)
            MyBase.CurrentRow("fil_pk") = Value
        End Set
    End Property
    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Foreign Key"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_fg_pk() As System.Int32
        Get
            Return CInt(MyBase.CurrentRow("fil_fg_pk"))
        End Get
        Set(ByVal Value As System.Int32)
            MyBase.CurrentRow("fil_fg_pk") = Value
        End Set
    End Property
    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Data File Name"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_name() As System.String
        Get
            Return CStr(MyBase.CurrentRow("fil_name"))
        End Get
        Set(ByVal Value As System.String)
            MyBase.CurrentRow("fil_name") = Value
        End Set
    End Property
    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Growth Type"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_growthtype() As System.Int32
        Get
            Return CInt(MyBase.CurrentRow("fil_growthtype"))
        End Get
        Set(ByVal Value As System.Int32)
            MyBase.CurrentRow("fil_growthtype") = Value
        End Set
    End Property
    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Growth Amount"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_growthamt() As System.Decimal
        Get
            Return CDec(MyBase.CurrentRow("fil_growthamt"))
        End Get
        Set(ByVal Value As System.Decimal)
            MyBase.CurrentRow("fil_growthamt") = Value
        End Set
    End Property
    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Max File Size"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_maxfilesize() As System.Decimal
        Get
            Return CDec(MyBase.CurrentRow("fil_maxfilesize"))
        End Get
        Set(ByVal Value As System.Decimal)
            MyBase.CurrentRow("fil_maxfilesize") = Value
        End Set
    End Property
    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Initial File Size"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_initialfilesize() As System.Decimal
        Get
            Return CDec(MyBase.CurrentRow("fil_initialfilesize"))
        End Get
        Set(ByVal Value As System.Decimal)
            MyBase.CurrentRow("fil_initialfilesize") = Value
        End Set
    End Property
    <Browsable(False), BusinessFieldDisplayInEditor(), _
       Description("Time Stamp"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property fil_created() As System.DateTime
        Get
            Return CDate(MyBase.CurrentRow("fil_created"))
        End Get
        Set(ByVal Value As System.DateTime)
            MyBase.CurrentRow("fil_created") = Value
        End Set
    End Property

    Public Overrides Function GetFieldEnumType() As Type
        Return GetType(DBEDataFilesBO.DBEDataFilesBOFieldNames)
    End Function

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal [Field] As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
        Return New CheckFieldSecurityEventArgs(Of DBEDataFilesBOFieldNames)([Field], CustomField, PermissionKey, Perm)
    End Function


    Public Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEDataFilesBO.DBEDataFilesBOFieldNames))
    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        RaiseEvent CheckFieldSecurity(Me, DirectCast(e, CheckFieldSecurityEventArgs(Of DBEDataFilesBO.DBEDataFilesBOFieldNames)))
    End Sub

#End Region

#Region " DBEDataFilesBO Public Enums "
    Public Enum DBEDataFilesBOFieldNames
        fil_pk = 0
        fil_fg_pk = 1
        fil_name = 2
        fil_growthtype = 3
        fil_growthamt = 4
        fil_maxfilesize = 5
        fil_initialfilesize = 6
        fil_created = 7
        CUSTOM_FIELD = 8
    End Enum


#End Region

#Region " DBEDataFilesBO Shared Constructor and Property Info Access "
    Private Shared _PrimaryKeyFields() As String = {"fil_pk"}

    Private Shared _AllFieldsList As System.Collections.Generic.List(Of String)
    Private Shared _FieldDbTypes As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Private Shared _FieldLengths As System.Collections.Generic.Dictionary(Of String, Integer)
    Private Shared _FieldNativeDbTypes As System.Collections.Generic.Dictionary(Of String, Integer)
    Private Shared _FieldPermissionKeys As System.Collections.Generic.Dictionary(Of String, String)

    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
#Region " DBEDataFilesBO Shared Property Descriptors "

    ''' <summary>
    ''' Field Descriptor class for attaching attributes to Field Properties
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEDataFilesBOFieldNames)
        Private Shared _ComponentType As System.Type = GetType(DBEDataFilesBO)

        Public Sub New(ByVal [Field] As DBEDataFilesBOFieldNames, ByVal fieldType As System.Type)
            MyBase.New([Field], fieldType)
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Select Case Me.Field

                Case DBEDataFilesBOFieldNames.fil_pk
                    Return DirectCast(component, DBEDataFilesBO).fil_pk
                Case DBEDataFilesBOFieldNames.fil_fg_pk
                    Return DirectCast(component, DBEDataFilesBO).fil_fg_pk
                Case DBEDataFilesBOFieldNames.fil_name
                    Return DirectCast(component, DBEDataFilesBO).fil_name
                Case DBEDataFilesBOFieldNames.fil_growthtype
                    Return DirectCast(component, DBEDataFilesBO).fil_growthtype
                Case DBEDataFilesBOFieldNames.fil_growthamt
                    Return DirectCast(component, DBEDataFilesBO).fil_growthamt
                Case DBEDataFilesBOFieldNames.fil_maxfilesize
                    Return DirectCast(component, DBEDataFilesBO).fil_maxfilesize
                Case DBEDataFilesBOFieldNames.fil_initialfilesize
                    Return DirectCast(component, DBEDataFilesBO).fil_initialfilesize
                Case DBEDataFilesBOFieldNames.fil_created
                    Return DirectCast(component, DBEDataFilesBO).fil_created
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Select Case Me.Field

                Case DBEDataFilesBOFieldNames.fil_pk
                    DirectCast(component, DBEDataFilesBO).fil_pk = CInt(value)
                Case DBEDataFilesBOFieldNames.fil_fg_pk
                    DirectCast(component, DBEDataFilesBO).fil_fg_pk = CInt(value)
                Case DBEDataFilesBOFieldNames.fil_name
                    DirectCast(component, DBEDataFilesBO).fil_name = CStr(value)
                Case DBEDataFilesBOFieldNames.fil_growthtype
                    DirectCast(component, DBEDataFilesBO).fil_growthtype = CInt(value)
                Case DBEDataFilesBOFieldNames.fil_growthamt
                    DirectCast(component, DBEDataFilesBO).fil_growthamt = CDec(value)
                Case DBEDataFilesBOFieldNames.fil_maxfilesize
                    DirectCast(component, DBEDataFilesBO).fil_maxfilesize = CDec(value)
                Case DBEDataFilesBOFieldNames.fil_initialfilesize
                    DirectCast(component, DBEDataFilesBO).fil_initialfilesize = CDec(value)
                Case DBEDataFilesBOFieldNames.fil_created
                    DirectCast(component, DBEDataFilesBO).fil_created = CDate(value)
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

    Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(13)
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim Evaluated As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return Evaluated
        End Get
    End Property

#Region " DBEDataFilesBO Property Name Dictionary "

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property


    Shared Sub New()

        'Setup Descriptors
        _PropertyDescriptors.Add("fil_pk", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("fil_fg_pk", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_fg_pk, GetType(System.Int32)))
        _PropertyDescriptors.Add("fil_name", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_name, GetType(System.String)))
        _PropertyDescriptors.Add("fil_growthtype", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_growthtype, GetType(System.Int32)))
        _PropertyDescriptors.Add("fil_growthamt", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_growthamt, GetType(System.Decimal)))
        _PropertyDescriptors.Add("fil_maxfilesize", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_maxfilesize, GetType(System.Decimal)))
        _PropertyDescriptors.Add("fil_initialfilesize", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_initialfilesize, GetType(System.Decimal)))
        _PropertyDescriptors.Add("fil_created", New FieldDescriptor(DBEDataFilesBOFieldNames.fil_created, GetType(System.DateTime)))

        'Setup Informational static properties
        _AllFieldsList = New List(Of String)(8)
        _AllFieldsList.Add("fil_pk")
        _AllFieldsList.Add("fil_fg_pk")
        _AllFieldsList.Add("fil_name")
        _AllFieldsList.Add("fil_growthtype")
        _AllFieldsList.Add("fil_growthamt")
        _AllFieldsList.Add("fil_maxfilesize")
        _AllFieldsList.Add("fil_initialfilesize")
        _AllFieldsList.Add("fil_created")
        _FieldDbTypes = New Dictionary(Of String, System.Data.DbType)(8)
        _FieldDbTypes.Add("fil_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("fil_fg_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("fil_name", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("fil_growthtype", System.Data.DbType.Int32)
        _FieldDbTypes.Add("fil_growthamt", System.Data.DbType.Decimal)
        _FieldDbTypes.Add("fil_maxfilesize", System.Data.DbType.Decimal)
        _FieldDbTypes.Add("fil_initialfilesize", System.Data.DbType.Decimal)
        _FieldDbTypes.Add("fil_created", System.Data.DbType.DateTime)
        _FieldEnums = New BusinessLayerFieldEnumDictionary(9)
        _FieldEnums.Add("fil_pk", DBEDataFilesBOFieldNames.fil_pk)
        _FieldEnums.Add("fil_fg_pk", DBEDataFilesBOFieldNames.fil_fg_pk)
        _FieldEnums.Add("fil_name", DBEDataFilesBOFieldNames.fil_name)
        _FieldEnums.Add("fil_growthtype", DBEDataFilesBOFieldNames.fil_growthtype)
        _FieldEnums.Add("fil_growthamt", DBEDataFilesBOFieldNames.fil_growthamt)
        _FieldEnums.Add("fil_maxfilesize", DBEDataFilesBOFieldNames.fil_maxfilesize)
        _FieldEnums.Add("fil_initialfilesize", DBEDataFilesBOFieldNames.fil_initialfilesize)
        _FieldEnums.Add("fil_created", DBEDataFilesBOFieldNames.fil_created)
        _FieldEnums.Add("CUSTOM_FIELD", DBEDataFilesBOFieldNames.CUSTOM_FIELD)
        _FieldLengths = New Dictionary(Of String, System.Int32)(8)
        _FieldLengths.Add("fil_pk", 4)
        _FieldLengths.Add("fil_fg_pk", 4)
        _FieldLengths.Add("fil_name", 120)
        _FieldLengths.Add("fil_growthtype", 4)
        _FieldLengths.Add("fil_growthamt", 9)
        _FieldLengths.Add("fil_maxfilesize", 9)
        _FieldLengths.Add("fil_initialfilesize", 9)
        _FieldLengths.Add("fil_created", 8)
        _FieldNativeDbTypes = New Dictionary(Of String, System.Int32)(8)
        _FieldNativeDbTypes.Add("fil_pk", 8)
        _FieldNativeDbTypes.Add("fil_fg_pk", 8)
        _FieldNativeDbTypes.Add("fil_name", 22)
        _FieldNativeDbTypes.Add("fil_growthtype", 8)
        _FieldNativeDbTypes.Add("fil_growthamt", 5)
        _FieldNativeDbTypes.Add("fil_maxfilesize", 5)
        _FieldNativeDbTypes.Add("fil_initialfilesize", 5)
        _FieldNativeDbTypes.Add("fil_created", 4)

        'Setup Security Keys
        _FieldPermissionKeys = New Dictionary(Of String, String)(8)

    End Sub

#End Region

#End Region

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+             Required by the Windows.Forms Class Designer     +
    '+             Do not modify the following code.                +
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
#Region " Windows Form Designer generated code "

    'Required by the Windows.Forms Class Designer
    Private components As System.ComponentModel.IContainer

    'DO NOT MODIFY
    'Contained within the InitializeComponent Procedure
    'Use the Class Designer to modify this procedure.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Private Sub InitializeComponent()
        Dim parentBusinessObjectRelationship1 As VelmeNex.StrataFrame.Business.BusinessParentRelationship = New VelmeNex.StrataFrame.Business.BusinessParentRelationship
        Dim requiredField1 As VelmeNex.StrataFrame.Business.RequiredField = New VelmeNex.StrataFrame.Business.RequiredField
        parentBusinessObjectRelationship1.ForeignKeyField = New String() {"fil_fg_pk"}
        parentBusinessObjectRelationship1.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEFileGroupsBO"
        parentBusinessObjectRelationship1.ParentPrimaryKeyField = New String() {"fg_pk"}
        Me.ParentRelationship = parentBusinessObjectRelationship1
        requiredField1.FieldName = "fil_name"
        requiredField1.FieldType = System.Data.SqlDbType.[Text]
        Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {requiredField1})
        Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None

    End Sub

#End Region

#Region "Delegated Properties"

    ''' <summary>
    ''' When True, all of the rules checking is ignored.  This is used when importing a database
    ''' to prevent errors that may have been established outside of the meta-data engine.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("StrataFrame: Framework"), System.ComponentModel.Description("When True, all of the rules checking is ignored.  This is used when importing a database to prevent errors that may have been established outside of the meta-data engine."), System.ComponentModel.DefaultValue(False)> _
    Public Property SkipRulesCheck() As Boolean
        Get
            Return _SkipRulesCheck
        End Get
        Set(ByVal value As Boolean)
            _SkipRulesCheck = value
        End Set
    End Property
    Private _SkipRulesCheck As Boolean = False

#End Region

    'Add your own custom code here.
#Region "Public Method"

    Public Sub GetAll(ByVal FileGroupPK As Integer)
        Me.FillDataTable("Select * from DBEDataFiles WHERE fil_fg_pk=" & FileGroupPK.ToString() & " ORDER BY fil_pk")
    End Sub

    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        Me.FillDataTable("SELECT DBEDataFiles.* FROM dbedatafiles,dbefilegroups,dbedatabases, dbeprofile WHERE fil_fg_pk = fg_pk AND fg_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = " & ProfilePK.ToString())
    End Sub

    ''' <summary>
    ''' Finds db PK of file group.
    ''' </summary>
    Public Function GetDatabasePrimaryKey(ByVal FileGroupPK As Integer) As Integer
        Return Me.ExecuteScalar("SELECT db_pk FROM DBEFileGroups, DBEDatabases WHERE DBEFileGroups.fg_db_pk = DBEDatabases.db_pk AND  DBEFileGroups.fg_pk=" & FileGroupPK.ToString())
    End Function

    ''' <summary>
    ''' Finds Profile PK given file group PK.  Needed to check for unique data files.
    ''' </summary>
    Public Function GetProfilePrimaryKey(ByVal FileGroupPK As Integer) As Integer
        Return Me.ExecuteScalar("SELECT dbe_pk FROM DBEFileGroups, DBEDatabases, DBEProfile WHERE DBEFileGroups.fg_db_pk = DBEDatabases.db_pk AND DBEDatabases.db_dbe_pk = DBEProfile.dbe_pk AND DBEFileGroups.fg_pk=" & FileGroupPK.ToString())
    End Function

    ''' <summary>
    ''' Looks for an existing data file to prevent duplicate file names for files
    ''' within the same profile.
    ''' </summary>
    Public Function GetDataFilesCount(ByVal DataFileName As String) As Integer
        Dim cmd As New System.Data.SqlClient.SqlCommand
        Dim currentPk As Integer
        If (Me.Count = 0) Then
            currentPk = -1
        Else
            currentPk = Me.fil_pk
        End If
        cmd.CommandText = "Select Count(*) From DBEDataFiles,DBEFileGroups,DBEDatabases,DBEProfile WHERE DBEDataFiles.fil_fg_pk = DBEFileGroups.fg_pk AND DBEFileGroups.fg_db_pk = DBEDatabases.db_pk AND DBEDatabases.db_dbe_pk = DBEProfile.dbe_pk AND DBEProfile.dbe_pk=@dbe_pk AND fil_pk != @fil_pk AND fil_name=@fil_name"
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dbe_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fil_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fil_name", SqlDbType.VarChar))
        cmd.Parameters("@dbe_pk").Value = Me.GetProfilePrimaryKey(Me.fil_fg_pk)
        cmd.Parameters("@fil_pk").Value = currentPk
        cmd.Parameters("@fil_name").Value = DataFileName
        Return Me.ExecuteScalar(cmd)
    End Function

    ''' <summary>
    ''' Checks a file to prevent duplicate wildcard data file names, thus
    ''' resulting in duplicate files.
    ''' </summary>
    Public Function GetDataFilesCountInSameDB(ByVal DataFileName As String) As Integer
        Dim cmd As New System.Data.SqlClient.SqlCommand
        Dim currentPk As Integer
        If (Me.Count = 0) Then
            currentPk = -1
        Else
            currentPk = Me.fil_pk
        End If
        cmd.CommandText = "Select Count(*) From DBEDataFiles,DBEFileGroups,DBEDatabases,DBEProfile WHERE DBEDataFiles.fil_fg_pk = DBEFileGroups.fg_pk AND DBEFileGroups.fg_db_pk = DBEDatabases.db_pk AND DBEDatabases.db_dbe_pk = DBEProfile.dbe_pk AND DBEProfile.dbe_pk=@dbe_pk AND fil_pk != @fil_pk AND fil_name=@fil_name AND DBEDatabases.db_pk = @db_pk"
        cmd.Parameters.Add(New SqlClient.SqlParameter("@dbe_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fil_pk", SqlDbType.Int))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@fil_name", SqlDbType.VarChar))
        cmd.Parameters.Add(New SqlClient.SqlParameter("@db_pk", SqlDbType.Int))
        cmd.Parameters("@dbe_pk").Value = Me.GetProfilePrimaryKey(Me.fil_fg_pk)
        cmd.Parameters("@fil_pk").Value = currentPk
        cmd.Parameters("@fil_name").Value = DataFileName
        cmd.Parameters("@db_pk").Value = GetDatabasePrimaryKey(Me.fil_fg_pk)
        Return Me.ExecuteScalar(cmd)
    End Function

#End Region

#Region "Private Routine"

    Private Sub DBEDataFilesBO_BusinessRulesChecked(ByVal e As BusinessRulesCheckedEventArgs) Handles MyBase.BusinessRulesChecked
        e.IgnoreRulesAndForceSave = _SkipRulesCheck
    End Sub

    Private Sub DBEDataFilesBO_CheckRulesOnCurrentRow(ByVal e As VelmeNex.StrataFrame.Business.CheckRulesEventArgs) Handles MyBase.CheckRulesOnCurrentRow
        If _SkipRulesCheck Then Exit Sub
        If (GetDataFilesCount(fil_name) > 0) Then
            If (fil_name.Contains("$DbName$")) Then
                If (GetDataFilesCountInSameDB(fil_name) > 0) Then
                    Me.AddBrokenRule("fil_name", "A data file with the same wildcard structure already exists for this database.")
                End If
            Else
                Me.AddBrokenRule("fil_name", "A data file with this name already exists in the profile.")
            End If
        End If
        If Not Regex.IsMatch(fil_name, "^[A-Za-z_][A-Za-z0-9_]*(?:\$DbName\$)?[A-Za-z0-9_]*$|^(?:\$DbName\$)[A-Za-z0-9_]*$") Then
            Me.AddBrokenRule("fil_name", "The data file name cannot contain spaces or begin with a numeric value.")
        End If
    End Sub

    ''' <summary>
    ''' Make sure all default values are set here.
    ''' </summary>
    Private Sub DBEDataFilesBO_SetDefaultValues() Handles MyBase.SetDefaultValues
        fil_growthtype = 1
        fil_growthamt = 10
        fil_maxfilesize = -1
        fil_initialfilesize = 5
        fil_created = DateTime.Now
        fil_name = "$DbName$"
    End Sub

#End Region

End Class
