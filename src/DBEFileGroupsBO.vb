' Maps the dbo.DBEFileGroups table onto a business object, with typed properties that read and
' write columns of the current row. A shared constructor builds the field metadata maps and
' property descriptors once for the type, and overridden properties hand them to the base class.
' Fill methods load rows by database or profile key, and scalar helpers answer single questions
' such as the default group or a dependent-table count. When rules are checked on the current row,
' the handler calls GetFileGroupsCount, which reads that row's fg_pk. Both rules can report a
' broken rule on fg_name.
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.UI.Windows.Forms

Public Class DBEFileGroupsBO
    Inherits BusinessLayer
    Implements IProfile

    ''' <summary>
    ''' Only key column; PrimaryKeyFields hands out this one array to every instance.
    ''' </summary>
    Private Shared _PrimaryKeyFields() As String = {"fg_pk"}

#Region "Enum for field names"

    ''' <summary>
    ''' Members follow the column order used in CreateTableSchema, AllFieldNames and _AllFieldsList;
    ''' the typed broken-rule overloads, FieldDescriptor and the security event args key on these
    ''' values.
    ''' </summary>
    Public Enum DBEFileGroupsBOFieldNames
        fg_pk
        fg_db_pk
        fg_name
        fg_readonly
        fg_IsFileStream
        fg_default
        fg_created
        ''' <summary>
        ''' CUSTOM_FIELD has no column, property or descriptor; it appears only in the _FieldEnums
        ''' map, and FieldDescriptor would reach its Case Else for it.
        ''' </summary>
        CUSTOM_FIELD
    End Enum

#End Region  'Enum for field names

#Region "Private field variables for public property values"

#End Region 'Private field variables for public property values

#Region "Constructors and Dispose"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New()
        ' Registering with the container lets the container's disposal dispose this object as
        ' well; a Nothing container throws here before InitializeComponent runs.
        Container.Add(Me)
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose (disposing True); the base
        ' disposal runs in both cases.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

#End Region 'Constructors and Dispose

#Region "Override InitializeComponent for Designer"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()

        Dim newParentRelationship As New BusinessParentRelationship
        Dim requiredField As New RequiredField

        newParentRelationship.ForeignKeyField = New String() {"fg_db_pk"}
        newParentRelationship.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEDatabasesBO"
        newParentRelationship.ParentPrimaryKeyField = New String() {"db_pk"}
        Me.ParentRelationship = newParentRelationship

        requiredField.FieldName = "fg_name"
        requiredField.FieldType = SqlDbType.Text
        Me.RequiredFields.AddRange(New RequiredField() {requiredField})

        Me.UpdateConcurrencyType = Data.ConcurrencyTypeOptions.BypassConcurrencyChecks

    End Sub

    ''' <summary>
    ''' Browsable(False) with Hidden serialization keeps this out of the property grid and out of
    ''' designer-written code, so the required-field list is set only by InitializeComponent.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As RequiredFieldsCollection
        Get
            Return MyBase.RequiredFields
        End Get
        Set(ByVal value As RequiredFieldsCollection)
            MyBase.RequiredFields = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden the same way, so the parent link to the databases object (fg_db_pk to db_pk) comes
    ''' only from InitializeComponent.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As IBusinessParentRelationship
        Get
            Return MyBase.ParentRelationship
        End Get
        Set(ByVal value As IBusinessParentRelationship)
            MyBase.ParentRelationship = value
        End Set
    End Property

#End Region 'Override InitializeComponent for Designer

#Region "Public overrides and properties"

    ' List of fields and their corresponding DBType
    ' Used for stored procedure parameter value checking
    Protected Overrides ReadOnly Property AllFieldNames() As String
        Get
            ' Same seven columns in the same order as CreateTableSchema and _AllFieldsList; a new
            ' column must be added to each of these lists and to the GROUP BY in
            ' GetAllWithFileCount.
            Return "[fg_pk],[fg_db_pk],[fg_name],[fg_readonly],[fg_IsFileStream],[fg_default],[fg_created]"
        End Get
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return "StrataFrame"
        End Get
    End Property

    Public Overrides ReadOnly Property PrimaryKeyFields() As String()
        Get
            ' Returns the shared array itself, so changing an element changes the key list for
            ' every instance.
            Return DBEFileGroupsBO._PrimaryKeyFields
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DBEFileGroups"
        End Get
    End Property

    Public Overrides ReadOnly Property TableSchema() As String
        Get
            Return "dbo"
        End Get
    End Property

    ' Local schema for the business object's data table
    Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
        ' Column types must match the casts in the typed properties. None of these columns has a
        ' default value, and a DBNull cell makes the matching getter throw InvalidCastException.
        Return New System.Data.DataColumn() {New DataColumn("fg_pk", GetType(Int32)), _
         New DataColumn("fg_db_pk", GetType(Int32)), _
         New DataColumn("fg_name", GetType(String)), _
         New DataColumn("fg_readonly", GetType(Boolean)), _
         New DataColumn("fg_IsFileStream", GetType(Boolean)), _
         New DataColumn("fg_default", GetType(Boolean)), _
         New DataColumn("fg_created", GetType(DateTime))}
    End Function
#End Region 'Public overrides and properties

#Region "Public functions and subs"

    ''' <summary>
    ''' The enum overload gives callers compile-time field names; both overloads only pass through
    ''' to the base.
    ''' </summary>
    Protected Overloads Sub AddBrokenRule(ByVal Field As DBEFileGroupsBOFieldNames, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(Field, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
        MyBase.AddBrokenRule(FieldName, ErrorMessage)
    End Sub

    Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEFileGroupsBOFieldNames, ByVal ErrorMessageKey As String)
        MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
    End Sub

    ''' <summary>
    ''' This overload passes a message key rather than literal text, leaving the text lookup to the
    ''' base class.
    ''' </summary>
    Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)

        MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)

    End Sub

#Region "Dynamic Field Properties"

    ''' <summary>
    ''' Each of these dictionary properties returns a shared instance built in Shared Sub New, so
    ''' all objects of this type see, and would all be affected by changes to, the same collections.
    ''' </summary>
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

    Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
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

    ''' <summary>
    ''' The dictionary is created with capacity 7, but no entries are ever added to it, so it
    ''' returns no key for any field.
    ''' </summary>
    Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
        Get
            Return _FieldPermissionKeys
        End Get
    End Property

#End Region 'Dynamic Field Properties

#Region "Business Field Properties"

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Primary Key")> _
   Public Property fg_pk() As Int32
        Get
            ' Reads the current row; a DBNull value throws rather than returning 0, so a new row
            ' needs this field assigned before it is read.
            Return CType(CurrentRow("fg_pk"), Int32)
        End Get
        Set(ByVal Value As Int32)
            CurrentRow("fg_pk") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Foreign Key")> _
   Public Property fg_db_pk() As Int32
        Get
            ' Holds the parent database key, linked to db_pk by the ParentRelationship set in
            ' InitializeComponent.
            Return CType(CurrentRow("fg_db_pk"), Int32)
        End Get
        Set(ByVal Value As Int32)
            CurrentRow("fg_db_pk") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("File Group Name")> _
   Public Property fg_name() As String
        Get
            ' The rules handler reads this getter, so a DBNull name throws InvalidCastException
            ' before either rule runs.
            Return CType(CurrentRow("fg_name"), String)
        End Get
        Set(ByVal Value As String)
            CurrentRow("fg_name") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Read Only")> _
   Public Property fg_readonly() As Boolean
        Get
            ' SetDefaultValues sets this to False for new rows.
            Return CType(CurrentRow("fg_readonly"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("fg_readonly") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("File Stream Indicator")> _
   Public Property fg_IsFileStream() As Boolean
        Get
            ' SetDefaultValues does not assign this flag, so it stays DBNull on a new row until it
            ' is set.
            Return CType(CurrentRow("fg_IsFileStream"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("fg_IsFileStream") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Default Group")> _
   Public Property fg_default() As Boolean
        Get
            ' SetDefaultDefaultGroup clears this flag on every other group of the same database
            ' before setting it on one; SetDefaultValues starts it as False.
            Return CType(CurrentRow("fg_default"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            CurrentRow("fg_default") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    BusinessFieldDisplayInEditor(), _
    System.ComponentModel.Description("Time Stamp")> _
   Public Property fg_created() As System.DateTime
        Get
            ' SetDefaultValues fills this with local time (Date.Now).
            Return CType(CurrentRow("fg_created"), System.DateTime)
        End Get
        Set(ByVal Value As System.DateTime)
            CurrentRow("fg_created") = Value
        End Set
    End Property

#End Region 'Business Field Properties

    Public Overrides Function GetFieldEnumType() As System.Type

        ' Lets the base class find which enum names this object's fields.
        Return GetType(DBEFileGroupsBOFieldNames)

    End Function

#End Region 'Public functions and subs

#Region "Property name string value constants"

#End Region 'Property name string value constants

#Region "CheckFieldSecurity event and supporting code"

    Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As VelmeNex.StrataFrame.Business.CheckFieldSecurityEventArgsBase

        ' Builds the generic args so CheckFieldSecurity handlers receive enum values instead of
        ' bare System.Enum.
        Return New CheckFieldSecurityEventArgs(Of DBEFileGroupsBOFieldNames)(Field, CustomField, PermissionKey, Perm)

    End Function

    ''' <summary>
    ''' Shadows hides the base event. OnCheckFieldSecurity below raises only this event and does not
    ''' call the base method, so handlers attached through a base-typed reference are not called
    ''' from here.
    ''' </summary>
    Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEFileGroupsBOFieldNames))

    Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)

        ' The cast holds for args built by CreateNewFieldSecurityEventArgs; any other
        ' CheckFieldSecurityEventArgsBase subtype makes it throw InvalidCastException.
        RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEFileGroupsBOFieldNames)))

    End Sub

#End Region 'CheckFieldSecurity event and supporting code

#Region "Protected field descriptor structure and function"

#Region "FieldDescriptor structure"

    ''' <summary>
    ''' A property descriptor per field that routes data-binding reads and writes through the typed
    ''' properties, so bound controls use the same CurrentRow access and casts as code does.
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEFileGroupsBOFieldNames)

        Private Shared _ComponentType As Type = GetType(DBEFileGroupsBO)

        Public Sub New(ByVal [Field] As DBEFileGroupsBOFieldNames, ByVal fieldType As Type)

            MyBase.New([Field], fieldType)

        End Sub

        ''' <summary>
        ''' The component must be a DBEFileGroupsBO or CType throws; a field with no case here, such
        ''' as CUSTOM_FIELD, throws BusinessLayerException.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object

            Dim businessObject As DBEFileGroupsBO = CType(component, DBEFileGroupsBO)
            Select Case Me.Field
                Case DBEFileGroupsBOFieldNames.fg_pk
                    Return businessObject.fg_pk
                Case DBEFileGroupsBOFieldNames.fg_db_pk
                    Return businessObject.fg_db_pk
                Case DBEFileGroupsBOFieldNames.fg_name
                    Return businessObject.fg_name
                Case DBEFileGroupsBOFieldNames.fg_readonly
                    Return businessObject.fg_readonly
                Case DBEFileGroupsBOFieldNames.fg_IsFileStream
                    Return businessObject.fg_IsFileStream
                Case DBEFileGroupsBOFieldNames.fg_default
                    Return businessObject.fg_default
                Case DBEFileGroupsBOFieldNames.fg_created
                    Return businessObject.fg_created
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select

        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' The CType conversions follow VB rules: value "5" becomes Int32 5, "abc" throws
            ' InvalidCastException, and Nothing becomes 0 for Int32 or False for Boolean.
            Dim businessObject As DBEFileGroupsBO = CType(component, DBEFileGroupsBO)
            Select Case Me.Field
                Case DBEFileGroupsBOFieldNames.fg_pk
                    businessObject.fg_pk = CType(value, Int32)
                Case DBEFileGroupsBOFieldNames.fg_db_pk
                    businessObject.fg_db_pk = CType(value, Int32)
                Case DBEFileGroupsBOFieldNames.fg_name
                    businessObject.fg_name = CType(value, String)
                Case DBEFileGroupsBOFieldNames.fg_readonly
                    businessObject.fg_readonly = CType(value, Boolean)
                Case DBEFileGroupsBOFieldNames.fg_IsFileStream
                    businessObject.fg_IsFileStream = CType(value, Boolean)
                Case DBEFileGroupsBOFieldNames.fg_default
                    businessObject.fg_default = CType(value, Boolean)
                Case DBEFileGroupsBOFieldNames.fg_created
                    businessObject.fg_created = CType(value, DateTime)
                Case Else
                    Throw New BusinessLayerException("Field not supported.")
            End Select

        End Sub

        ''' <summary>
        ''' Reports the business object type as the owner of every descriptor in
        ''' _PropertyDescriptors.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return _ComponentType
            End Get
        End Property

    End Class

#End Region 'FieldDescriptor structure

#Region "Shared Variables and Properties"

    ''' <summary>
    ''' Filled once in Shared Sub New and shared by all instances; keys are exact column names and
    ''' are case-sensitive under the default Dictionary comparer.
    ''' </summary>
    Private Shared _AllFieldsList As System.Collections.Generic.List(Of String)
    Private Shared _FieldDbTypes As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
    Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
    Private Shared _FieldLengths As System.Collections.Generic.Dictionary(Of String, Integer)
    Private Shared _FieldNativeDbTypes As System.Collections.Generic.Dictionary(Of String, Integer)
    Private Shared _FieldPermissionKeys As System.Collections.Generic.Dictionary(Of String, String)

    ''' <summary>
    ''' Starts False and is switched by the first read of AreCustomDescriptorsEvaluated.
    ''' </summary>
    Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
    Private Shared _PropertyDescriptors As PropertyDescriptorDictionary

    ''' <summary>
    ''' Runs once per application domain before the first instance or shared member is used.
    ''' Dictionary.Add throws on a repeated key, so each name may appear only once per map.
    ''' </summary>
    Shared Sub New()

        ' Capacity 12 leaves room beyond the seven descriptors added here.
        _PropertyDescriptors = New PropertyDescriptorDictionary(12)
        _PropertyDescriptors.Add("fg_pk", New FieldDescriptor(DBEFileGroupsBOFieldNames.fg_pk, _
                                        GetType(Int32)))
        _PropertyDescriptors.Add("fg_db_pk", New FieldDescriptor(DBEFileGroupsBOFieldNames.fg_db_pk, _
                                        GetType(Int32)))
        _PropertyDescriptors.Add("fg_name", New FieldDescriptor(DBEFileGroupsBOFieldNames.fg_name, _
                                        GetType(String)))
        _PropertyDescriptors.Add("fg_readonly", New FieldDescriptor(DBEFileGroupsBOFieldNames.fg_readonly, _
                                        GetType(Boolean)))
        _PropertyDescriptors.Add("fg_IsFileStream", New FieldDescriptor(DBEFileGroupsBOFieldNames.fg_IsFileStream, _
                                        GetType(Boolean)))
        _PropertyDescriptors.Add("fg_default", New FieldDescriptor(DBEFileGroupsBOFieldNames.fg_default, _
                                        GetType(Boolean)))
        _PropertyDescriptors.Add("fg_created", New FieldDescriptor(DBEFileGroupsBOFieldNames.fg_created, _
                                        GetType(System.DateTime)))
        ' Each per-field map below uses the same seven column names.
        _AllFieldsList = New System.Collections.Generic.List(Of String)(7)
        _AllFieldsList.Add("fg_pk")
        _AllFieldsList.Add("fg_db_pk")
        _AllFieldsList.Add("fg_name")
        _AllFieldsList.Add("fg_readonly")
        _AllFieldsList.Add("fg_IsFileStream")
        _AllFieldsList.Add("fg_default")
        _AllFieldsList.Add("fg_created")
        _FieldDbTypes = New System.Collections.Generic.Dictionary(Of String, System.Data.DbType)(7)
        _FieldDbTypes.Add("fg_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("fg_db_pk", System.Data.DbType.Int32)
        ' AnsiString agrees with the VarChar parameter used for fg_name in GetFileGroupsCount.
        _FieldDbTypes.Add("fg_name", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("fg_readonly", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("fg_IsFileStream", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("fg_default", System.Data.DbType.Boolean)
        _FieldDbTypes.Add("fg_created", System.Data.DbType.DateTime)
        ' Capacity 8 fits the seven columns plus CUSTOM_FIELD.
        _FieldEnums = New BusinessLayerFieldEnumDictionary(8)
        _FieldEnums.Add("fg_pk", DBEFileGroupsBOFieldNames.fg_pk)
        _FieldEnums.Add("fg_db_pk", DBEFileGroupsBOFieldNames.fg_db_pk)
        _FieldEnums.Add("fg_name", DBEFileGroupsBOFieldNames.fg_name)
        _FieldEnums.Add("fg_readonly", DBEFileGroupsBOFieldNames.fg_readonly)
        _FieldEnums.Add("fg_IsFileStream", DBEFileGroupsBOFieldNames.fg_IsFileStream)
        _FieldEnums.Add("fg_default", DBEFileGroupsBOFieldNames.fg_default)
        _FieldEnums.Add("fg_created", DBEFileGroupsBOFieldNames.fg_created)
        _FieldEnums.Add("CUSTOM_FIELD", DBEFileGroupsBOFieldNames.CUSTOM_FIELD)
        _FieldLengths = New System.Collections.Generic.Dictionary(Of String, Integer)(7)
        _FieldLengths.Add("fg_pk", 4)
        _FieldLengths.Add("fg_db_pk", 4)
        ' fg_name's entry is 120.
        _FieldLengths.Add("fg_name", 120)
        _FieldLengths.Add("fg_readonly", 1)
        _FieldLengths.Add("fg_IsFileStream", 1)
        _FieldLengths.Add("fg_default", 1)
        _FieldLengths.Add("fg_created", 8)
        _FieldNativeDbTypes = New System.Collections.Generic.Dictionary(Of String, Integer)(7)
        _FieldNativeDbTypes.Add("fg_pk", 8)
        _FieldNativeDbTypes.Add("fg_db_pk", 8)
        _FieldNativeDbTypes.Add("fg_name", 22)
        _FieldNativeDbTypes.Add("fg_readonly", 2)
        _FieldNativeDbTypes.Add("fg_IsFileStream", 2)
        _FieldNativeDbTypes.Add("fg_default", 2)
        _FieldNativeDbTypes.Add("fg_created", 4)
        ' Created empty; nothing is added, so FieldPermissionKeys holds no entries.
        _FieldPermissionKeys = New System.Collections.Generic.Dictionary(Of String, String)(7)

    End Sub

    ''' <summary>
    ''' Has a side effect on a shared flag: the first read anywhere returns False and flips it, and
    ''' every later read by any instance returns True.
    ''' </summary>
    Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
        Get
            Dim currentValue As Boolean = _AreCustomDescriptorsEvaluated
            _AreCustomDescriptorsEvaluated = True
            Return currentValue
        End Get
    End Property

    Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
        Get
            Return _PropertyDescriptors
        End Get
    End Property

#End Region 'Shared Variables and Properties"

#End Region 'Protected field descriptor structure and function

#Region "Schema constants"

#End Region 'Schema constants

#Region "Fill Methods"

    Public Sub GetAll(ByVal DatabasePK As Integer)
        ' DatabasePK is written into the SQL as its decimal text, so 42 gives "WHERE fg_db_pk=42";
        ' rows come back in key order.
        FillDataTable("Select * from DBEFileGroups WHERE fg_db_pk=" & DatabasePK.ToString & " ORDER BY fg_pk")
    End Sub

    Public Sub GetAllWithFileCount(ByVal DatabasePK As Integer)
        ' The LEFT JOIN keeps groups that have no files. COUNT(fil_pk) ignores the NULL from an
        ' unmatched join, so an empty group gets fg_filecount 0, not 1. With fg_default DESC, the
        ' default group (1) sorts before the others (0), and the rest follow in key order.
        FillDataTable("SELECT DBEFileGroups.*, COUNT(fil_pk) AS fg_filecount " & _
                      "FROM DBEFileGroups LEFT JOIN DBEDataFiles ON DBEFileGroups.fg_pk = DBEDataFiles.fil_fg_pk " & _
                      "WHERE fg_db_pk = " & DatabasePK.ToString & " " & _
                      "GROUP BY fg_pk, fg_db_pk, fg_name, fg_readonly, fg_IsFileStream, fg_default, fg_created " & _
                      "ORDER BY fg_default DESC, fg_pk")
    End Sub

    ''' <summary>
    ''' Uses its own DBETablesBO, disposed by Using, so this object's rows and current position are
    ''' untouched.
    ''' </summary>
    Public Function GetAttachedTableNames(ByVal FileGroupPK As Integer) As String()
        Dim tableNames As New List(Of String)
        Using boTbl As New DBETablesBO
            boTbl.FillDataTable("SELECT tbl_name FROM DBETables WHERE tbl_filegroup = " & FileGroupPK.ToString)
            ' MoveFirst is False when no table uses the group, so an empty array is returned. The
            ' Do…Loop While form reads the first row before MoveNext is tried.
            If boTbl.MoveFirst = True Then
                Do
                    tableNames.Add(boTbl.tbl_name)
                Loop While boTbl.MoveNext = True
            End If
        End Using
        Return tableNames.ToArray
    End Function

    ''' <summary>
    ''' Returns every file group of every database whose db_dbe_pk equals ProfilePK; the join to
    ''' dbeprofile also requires that the profile row exists.
    ''' </summary>
    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        Dim sql As String = "SELECT DBEFileGroups.* " & _
                            "FROM dbefilegroups,dbedatabases, dbeprofile " & _
                            "WHERE fg_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND " & _
                                "DBEDatabases.db_dbe_pk = " & ProfilePK.ToString
        FillDataTable(sql)
    End Sub

    Public Sub FillDefaultFileGroup(ByVal DatabasePK As Integer)
        ' Loads the rows flagged as default for one database.
        FillDataTable("Select * FROM DBEFileGroups WHERE fg_default=1 AND fg_db_pk = " & DatabasePK.ToString.Trim)
    End Sub

#End Region  'Fill Methods

#Region "Misc Functions"

    ''' <summary>
    ''' Clears the flag across the whole database first, then sets it on one group by key alone. The
    ''' result is True only when the second update changes a row. If FileGroupPK matches nothing,
    ''' every group of the database is left non-default and False is returned.
    ''' </summary>
    Public Function SetDefaultFileGroup(ByVal DatabasePK As Integer, ByVal FileGroupPK As Integer) As Boolean
        ExecuteNonQuery("UPDATE DBEFileGroups SET fg_default = 0 WHERE fg_db_pk = " & DatabasePK.ToString)
        If ExecuteNonQuery("UPDATE DBEFileGroups SET fg_default = 1 WHERE fg_pk = " & FileGroupPK.ToString) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetProfilePrimaryKey(ByVal DatabasePK As Integer) As Integer

        Dim sql As String = "SELECT dbe_pk FROM DBEDatabases, DBEProfile WHERE DBEDatabases.db_dbe_pk = DBEProfile.dbe_pk AND DBEDatabases.db_pk = " & DatabasePK.ToString
        ' If the scalar comes back as Nothing, CType yields 0; a DBNull result would throw.
        Return CType(ExecuteScalar(sql), Integer)

    End Function

    Public Function GetDefaultFileGroup(ByVal DatabasePK As Integer) As Integer
        ' Reads the key of a row flagged as default for the database; the same Nothing-to-0 and
        ' DBNull rules as above apply.
        Return CType(ExecuteScalar("Select fg_pk FROM DBEFileGroups WHERE fg_default=1 AND fg_db_pk = " & DatabasePK.ToString.Trim), Integer)
    End Function

    Public Function GetCountOfDependentTables(ByVal FileGroupPK As Integer) As Integer
        ' COUNT(*) always returns one row, so a group with no tables gives 0.
        Return CInt(ExecuteScalar("SELECT Count(*) FROM DBETables WHERE tbl_filegroup = " & FileGroupPK.ToString))
    End Function

    Public Function IsDefaultFileGroup(ByVal FileGroupPK As Integer) As Boolean
        ' CBool turns the stored flag into True or False; a missing row converts through Nothing
        ' to False.
        Return CBool(ExecuteScalar("SELECT fg_default FROM DBEFileGroups WHERE fg_pk = " & CStr(FileGroupPK)))
    End Function

    Public Function GetFileGroupName(ByVal FileGroupPK As Integer) As String
        ' CStr returns Nothing when the scalar is Nothing.
        Return CStr(ExecuteScalar("SELECT fg_name FROM DBEFileGroups WHERE fg_pk = " & FileGroupPK.ToString))
    End Function

    ''' <summary>
    ''' Counts other groups in the same database that have this name. It excludes the current row by
    ''' key, so re-saving an edited group does not count itself. A group named "DATA" in another
    ''' database is not counted.
    ''' </summary>
    Public Function GetFileGroupsCount(ByVal FileGroupName As String, ByVal DatabasePK As Integer) As Integer

        Dim command As New System.Data.SqlClient.SqlCommand
        Dim filegroupPK As Integer
        ' With no rows loaded, -1 is bound as @fg_pk, so only rows whose fg_pk is -1 would be
        ' excluded.
        If MyBase.Count = 0 Then
            filegroupPK = -1
        Else
            filegroupPK = Me.fg_pk
        End If

        ' Check base table
        command.CommandText = "Select Count(*) From dbefilegroups WHERE fg_pk != @fg_pk AND fg_db_pk = @fg_db_pk"
        command.CommandText &= " AND fg_name=@fg_name"
        command.Parameters.Add(New SqlClient.SqlParameter("@fg_pk", SqlDbType.Int))
        command.Parameters.Add(New SqlClient.SqlParameter("@fg_db_pk", SqlDbType.Int))
        ' VarChar agrees with the AnsiString DbType recorded for fg_name.
        command.Parameters.Add(New SqlClient.SqlParameter("@fg_name", SqlDbType.VarChar))
        command.Parameters.Item("@fg_pk").Value = filegroupPK
        command.Parameters.Item("@fg_db_pk").Value = DatabasePK
        command.Parameters.Item("@fg_name").Value = FileGroupName
        Return CInt(ExecuteScalar(command))

    End Function

#End Region 'Misc Functions

#Region "Business Rules"

    ''' <summary>
    ''' Runs for the current row only. Both checks can add a broken rule to fg_name, so a duplicate,
    ''' badly formed name reports two messages.
    ''' </summary>
    Private Sub DBEFileGroupsBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow

        ' A non-zero count means another group in the same database already uses this name.
        If GetFileGroupsCount(fg_name, fg_db_pk) <> 0 Then
            AddBrokenRule("fg_name", "A file group with the same name already exists in the current database.")
        End If

        ' The first character must be a letter or underscore, then letters, digits or underscores,
        ' in either case. "PRIMARY_2" passes, while "2DATA", "My Group", "A-B" and the empty
        ' string fail.
        If System.Text.RegularExpressions.Regex.IsMatch(fg_name, "^[A-Z_][A-Z0-9_]*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) = False Then
            AddBrokenRule("fg_name", "The file group name cannot contain spaces or begin with a numeric value.")
        End If

    End Sub

    ''' <summary>
    ''' Seeds new rows. fg_pk, fg_db_pk, fg_name and fg_IsFileStream are not set here, so their
    ''' typed getters throw until values are assigned.
    ''' </summary>
    Private Sub DBEFileGroupsBO_SetDefaultValues() Handles MyBase.SetDefaultValues
        fg_readonly = False
        fg_default = False
        ' Date.Now stamps local time, not UTC.
        fg_created = Date.Now
    End Sub

#End Region 'Business Rules

End Class
