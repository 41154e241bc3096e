' Loads, validates and saves rows of the DBEDatabases table, where each row defines one database
' inside a profile identified by db_dbe_pk, and exposes each column as a typed property over the
' current row. The shared constructor builds per-type tables once: property descriptors, field
' lists, database types and lengths. The base business layer reads these, and FieldDescriptor
' routes enum-named fields to the typed properties for binding and field security. On save,
' CheckRulesOnCurrentRow rejects duplicate or malformed names unless SkipRulesCheck is set.
' AfterSave then walks every loaded row so each database gets a default file group with a data
' file, unless SkipFileGroupVerification is set.
Imports System.IO
Imports System.Data.Common
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Text.RegularExpressions
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.UI.Windows.Forms



''' <summary>
'''  The BusinessObject for the DBEDatabases table.
''' </summary>
''' <remarks></remarks>
Public Class DBEDatabasesBO
    Inherits VelmeNex.StrataFrame.Business.BusinessLayer
    Implements IProfile

#Region " fieldnames enum "
  ''' <summary>
  ''' Members follow the column order of the table. The shared tables below key their entries by
  ''' these names, so adding a column means extending this enum, the descriptors, every field
  ''' dictionary, AllFieldNames and CreateTableSchema together.
  ''' </summary>
  Public Enum DBEDatabasesBOFieldNames
    ''' <summary>
    ''' Primary Key
    ''' </summary>
    db_pk
    ''' <summary>
    ''' Foreign Key
    ''' </summary>
    db_dbe_pk
    ''' <summary>
    ''' Database Name
    ''' </summary>
    db_name
    ''' <summary>
    ''' Description
    ''' </summary>
    db_desc
    ''' <summary>
    ''' Determines whether the broker service should be enabled
    ''' </summary>
    db_enablebroker
    ''' <summary>
    ''' Time Stamp
    ''' </summary>
    db_timestamp
    ''' <summary>
    '''The desired collation of the database
    ''' </summary>
    db_collation
    ''' <summary>
    ''' CUSTOM_FIELD maps to no column. It appears in _FieldEnums but has no property descriptor,
    ''' and FieldDescriptor throws for it.
    ''' </summary>
    CUSTOM_FIELD
  End Enum
#End Region

#Region " private member variables "
  ''' <summary>
  ''' The table has a single-column key. This array is shared by every instance and returned as is
  ''' by PrimaryKeyFields.
  ''' </summary>
  Private Shared _PrimaryKeyFields As String() = {"db_pk"}
#End Region

#Region " CheckSecurity classes and events "
  ''' <summary>
  ''' Binds one enum field to its typed property so the base layer can read and write fields by
  ''' descriptor instead of by name. One instance per column is created in the shared constructor.
  ''' </summary>
  Private Class FieldDescriptor
    Inherits FieldPropertyDescriptor(Of DBEDatabasesBOFieldNames)

    ''' <summary>
    ''' Cached once for all descriptors so ComponentType needs no GetType call on each request.
    ''' </summary>
    Private Shared _ComponentType As System.Type = GetType(DBEDatabasesBO)

    Public Sub New(ByVal field As DBEDatabasesBOFieldNames, ByVal fieldType As System.Type)
      MyBase.New(field, fieldType)
    End Sub

    ''' <summary>
    ''' The component is cast to DBEDatabasesBO, so passing any other object throws
    ''' InvalidCastException. Reading goes through the typed property, so the value comes from
    ''' whichever row is current on that object.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
      Select Case Me.Field
        Case DBEDatabasesBOFieldNames.db_pk
          Return CType(component, DBEDatabasesBO).db_pk
        Case DBEDatabasesBOFieldNames.db_dbe_pk
          Return CType(component, DBEDatabasesBO).db_dbe_pk
        Case DBEDatabasesBOFieldNames.db_name
          Return CType(component, DBEDatabasesBO).db_name
        Case DBEDatabasesBOFieldNames.db_desc
          Return CType(component, DBEDatabasesBO).db_desc
        Case DBEDatabasesBOFieldNames.db_enablebroker
          Return CType(component, DBEDatabasesBO).db_enablebroker
        Case DBEDatabasesBOFieldNames.db_timestamp
          Return CType(component, DBEDatabasesBO).db_timestamp
        Case DBEDatabasesBOFieldNames.db_collation
          Return CType(component, DBEDatabasesBO).db_collation
        ' Reached only for CUSTOM_FIELD or a value outside the enum.
        Case Else
          Throw New BusinessLayerException("Field not supported.")
      End Select
    End Function

    ''' <summary>
    ''' The Object value is converted implicitly to the property's type. For example, the string "5"
    ''' set on db_pk becomes 5, while a value that cannot convert throws before anything is written
    ''' to the row.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
      Select Case Me.Field
        Case DBEDatabasesBOFieldNames.db_pk
          CType(component, DBEDatabasesBO).db_pk = value
        Case DBEDatabasesBOFieldNames.db_dbe_pk
          CType(component, DBEDatabasesBO).db_dbe_pk = value
        Case DBEDatabasesBOFieldNames.db_name
          CType(component, DBEDatabasesBO).db_name = value
        Case DBEDatabasesBOFieldNames.db_desc
          CType(component, DBEDatabasesBO).db_desc = value
        Case DBEDatabasesBOFieldNames.db_enablebroker
          CType(component, DBEDatabasesBO).db_enablebroker = value
        Case DBEDatabasesBOFieldNames.db_timestamp
          CType(component, DBEDatabasesBO).db_timestamp = value
        Case DBEDatabasesBOFieldNames.db_collation
          CType(component, DBEDatabasesBO).db_collation = value
        Case Else
          Throw New BusinessLayerException("Field not supported.")
      End Select
    End Sub

#If SILVERLIGHT = False Then
    Public Overrides ReadOnly Property ComponentType() As Type
      Get
        Return _ComponentType
      End Get
    End Property
#End If
  End Class

  ''' <summary>
  ''' Raised with the strongly typed argument created by CreateNewFieldSecurityEventArgs, so
  ''' handlers see DBEDatabasesBOFieldNames rather than a plain Enum.
  ''' </summary>
  Public Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEDatabasesBOFieldNames))

  ''' <summary>
  ''' Factory the base layer calls when it checks security on a field. It wraps the field, custom
  ''' field name, permission key and permission in the typed argument class.
  ''' </summary>
  Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
    Return New CheckFieldSecurityEventArgs(Of DBEDatabasesBOFieldNames)(Field, CustomField, PermissionKey, Perm)
  End Function

  ''' <summary>
  ''' Bridges the base layer's untyped hook to the public typed event.
  ''' </summary>
  Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
    RaiseEvent CheckFieldSecurity(Me, e)
  End Sub
#End Region

#Region " PropertyDescriptor "
  ''' <summary>
  ''' Shared across all instances, so descriptor setup happens once per application domain, not once
  ''' per object.
  ''' </summary>
  Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
  ''' <summary>
  ''' Capacity 12 is only an initial size; the shared constructor adds seven entries.
  ''' </summary>
  Private Shared _PropertyDescriptors As New PropertyDescriptorDictionary(12)

  ''' <summary>
  ''' Indicates whether the custom descriptors have been initialized.
  ''' When False, the initialization is performed, when True, nothing
  ''' takes place and the collections is reused.
  ''' </summary>
  Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
    Get
      ' Reading this property changes it. The first read returns False and every later read
      ' returns True, so the base layer performs custom descriptor initialization exactly once.
      ' Any extra read elsewhere would consume that first False and skip the initialization.
      Dim Evaluated As Boolean = _AreCustomDescriptorsEvaluated
      _AreCustomDescriptorsEvaluated = True
      Return Evaluated
    End Get
  End Property

  ''' <summary>
  ''' Provides the property descriptors for this BO.
  ''' </summary>
  Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
    Get
      Return _PropertyDescriptors
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Per-instance switch read by both rule handlers below. Setting it both suppresses the name
  ''' checks and forces the save past any broken rules.
  ''' </summary>
  Private _SkipRulesCheck As Boolean = False

  <Category("StrataFrame: Framework")> _
  <Description("When True, all of the rules checking is ignored.  This is used when importing a database to prevent errors that may have been established outside of the meta-data engine.")> _
  <DefaultValue(False)>
  Public Property SkipRulesCheck() As Boolean
    Get
      Return _SkipRulesCheck
    End Get
    Set(ByVal value As Boolean)
      _SkipRulesCheck = value
    End Set
  End Property

  ''' <summary>
  ''' Per-instance switch read by AfterSave. When True, no file group or data file rows are created
  ''' for saved databases.
  ''' </summary>
  Private _SkipFileGroupVerification As Boolean = False
  <Category("StrataFrame: Framework")> _
  <Description("When True, the verification of a primary file group is ignored and assumed it will be handled by the user.")> _
  <DefaultValue(False)>
  Public Property SkipFileGroupVerification() As Boolean
    Get
      Return _SkipFileGroupVerification
    End Get
    Set(ByVal value As Boolean)
      _SkipFileGroupVerification = value
    End Set
  End Property

  ''' <summary>
  ''' Returns all records for a profile
  ''' </summary>
  ''' <param name="ProfilePK">Profile Primary Key</param>
  Public Sub GetAll(ByVal ProfilePK As Integer)
    ' ProfilePK is an Integer, so the concatenated text is only ever a number. Rows come back
    ' sorted by name, and the fill replaces the object's current data.
    FillDataTable("Select * from DBEDatabases WHERE db_dbe_pk=" & ProfilePK.ToString & " ORDER BY db_name")
  End Sub

  ''' <summary>
  ''' Returns all records for the specified profile.
  ''' </summary>
  ''' <param name="ProfilePK">Profile Primary Key.</param>
  ''' <remarks>This method calls the GetAll implementation.</remarks>
  Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
    ' Satisfies IProfile by delegating, so both entry points load the same rows in the same order.
    GetAll(ProfilePK)
  End Sub

  ''' <summary>
  ''' The key is concatenated as a number. The scalar result is converted to String with CType.
  ''' </summary>
  Public Function GetDatabaseName(ByVal PrimaryKey As Integer) As String
    Return CType(Me.ExecuteScalar("SELECT db_name FROM DBEDatabases WHERE db_pk = " + PrimaryKey.ToString), String)
  End Function

  ''' <summary>
  ''' Checks the database name currently on the current row to see if it's already in use.
  ''' </summary>
  ''' <returns>-1 (True) if the database name is already in use, otherwise 0.</returns>
  Public Function IsDatabaseNameInUse(ByVal ProfilePK As Integer, ByVal DatabaseName As String) As Integer
    ' The name is passed as a parameter, so quotes or other SQL characters in it are matched
    ' literally rather than executed.
    Dim Cmd As New SqlCommand()
    Cmd.CommandText = "SELECT Count(*) FROM DBEDatabases WHERE "
    Cmd.CommandText &= "db_name=@db_name AND db_dbe_pk=@db_dbe_pk"
    Cmd.Parameters.Add("@db_dbe_pk", SqlDbType.Int)
    Cmd.Parameters.Add("@db_name", SqlDbType.VarChar)
    Cmd.Parameters("@db_dbe_pk").Value = ProfilePK
    Cmd.Parameters("@db_name").Value = DatabaseName

    Dim FoundCount As Integer = CInt(Me.ExecuteScalar(Cmd))
    ' In VB, CInt(True) is -1 and CInt(False) is 0. A count of 3 returns -1 and a count of 0
    ' returns 0, which is why callers get -1 rather than 1 for "in use".
    Return CInt(FoundCount > 0)
  End Function

  ''' <summary>
  ''' Unlike IsDatabaseNameInUse, this excludes the current row. An edited record therefore does not
  ''' count as a duplicate of itself.
  ''' </summary>
  Public Function GetDatabaseNameCount(ByVal ProfilePK As Integer, ByVal DatabaseName As String) As Integer
    Dim Cmd As New SqlCommand()
    Dim currentSearchPK As Integer
    ' With no rows loaded there is no current row to read. Using -1 as the excluded key means
    ' every stored row with that name and profile is counted.
    If MyBase.Count = 0 Then
      currentSearchPK = -1
    Else
      currentSearchPK = Me.db_pk
    End If
    ' Example: the current row has key 5 and name Sales in profile 3, and another row with key 8
    ' has name Sales in profile 3. The count is 1, so the rule handler reports a duplicate. If
    ' only row 5 had that name, the count would be 0.
    Cmd.CommandText = "SELECT Count(*) FROM DBEDatabases WHERE db_pk != @db_pk"
    Cmd.CommandText &= " AND db_name=@db_name AND db_dbe_pk=@db_dbe_pk"
    Cmd.Parameters.Add("@db_pk", SqlDbType.Int)
    Cmd.Parameters.Add("@db_dbe_pk", SqlDbType.Int)
    Cmd.Parameters.Add("@db_name", SqlDbType.VarChar)
    Cmd.Parameters("@db_pk").Value = currentSearchPK
    Cmd.Parameters("@db_dbe_pk").Value = ProfilePK
    Cmd.Parameters("@db_name").Value = DatabaseName
    Return CInt(Me.ExecuteScalar(Cmd))
  End Function


  ''' <summary>
  ''' Runs after each save of this object. It checks every loaded row, not just the changed ones, so
  ''' rows brought in by import also receive their primary file group.
  ''' </summary>
  Private Sub DBEDatabasesBO_AfterSave(ByVal e As AfterSaveUndoEventArgs) Handles Me.AfterSave
    If Not _SkipFileGroupVerification Then
      ' The position is saved because the loop below moves the cursor through every row.
      Dim index As Integer = Me.CurrentRowIndex
      If MyBase.MoveFirst() Then
        'Must check them all so that imported data may be used.
        Do
          VerifyPrimaryFileGroup(Me.db_pk, Me.db_name)
        Loop While MyBase.MoveNext()
      End If
      ' Returns the cursor to the row that was current before the save, so bound controls do not
      ' jump to the last row.
      Me.MoveAbsolute(index)
    End If
  End Sub

  Private Sub DBEDatabasesBO_BusinessRulesChecked(ByVal e As BusinessRulesCheckedEventArgs) Handles Me.BusinessRulesChecked
    ' When SkipRulesCheck is True, the save proceeds even if broken rules were recorded.
    e.IgnoreRulesAndForceSave = _SkipRulesCheck
  End Sub

  Private Sub DBEDatabasesBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow

    ' Both checks are skipped during imports, so names created outside this editor can be saved
    ' unchanged.
    If Not _SkipRulesCheck Then
      ' The duplicate check goes to the database for each row checked and compares within the
      ' row's own profile only. The same name in another profile is allowed.
      If GetDatabaseNameCount(Me.db_dbe_pk, Me.db_name) > 0 Then
        AddBrokenRule("db_name", "A database with this name already exists within the current profile.")
      End If

      ' The pattern allows letters, digits and underscores and requires a letter or underscore
      ' first. For example, "Sales_1" passes, while "1Sales", "My DB" and "My-DB" fail. The
      ' message mentions only spaces and leading digits, but any other character also breaks the
      ' rule.
      If Not Regex.IsMatch(Me.db_name, "^[A-Z_][A-Z0-9_]*$", RegexOptions.IgnoreCase) Then
        AddBrokenRule("db_name", "The database name cannot contain spaces or begin with a numeric value.")
      End If
    End If
  End Sub

  Private Sub DBEDatabasesBO_SetDefaultValues() Handles Me.SetDefaultValues
    ' New rows start with the local clock time. Later saves leave this value unless code sets it.
    db_timestamp = Date.Now
  End Sub

  ''' <summary>
  ''' Ensures a database has a default file group, creating one named PRIMARY with one data file
  ''' when FillDefaultFileGroup returns no rows. Each call uses its own business objects and
  ''' disposes them, so the caller's current row is never moved.
  ''' </summary>
  Private Sub VerifyPrimaryFileGroup(ByVal DatabasePK As Integer, ByVal DatabaseName As String)
    Dim FG As New DBEFileGroupsBO
    Dim FGCountZero As Boolean = True

    FG.FillDefaultFileGroup(DatabasePK)
    If FG.Count > 0 Then
      FGCountZero = False
    End If

    If FGCountZero Then
      ' Not read-only and marked as default, so the new group becomes the database's default
      ' group.
      FG.NewRow()
      FG.fg_db_pk = DatabasePK
      FG.fg_name = "PRIMARY"
      FG.fg_readonly = False
      FG.fg_default = True
      ' The group is saved before the data file is created, so the fg_pk read next comes from the
      ' saved group row.
      FG.Save()
      Dim DataFiles As New DBEDataFilesBO
      DataFiles.NewRow()
      With DataFiles
        ' Only the link to the new group is set explicitly. Every other data file value is
        ' whatever NewRow provides.
        .fil_fg_pk = FG.fg_pk
        ' If the new data file fails its rules it is not saved. The PRIMARY group already saved
        ' stays without a data file.
        If DataFiles.CheckRulesOnRow() Then .Save()
      End With
      DataFiles.Dispose()
    End If
    FG.Dispose()
  End Sub

  'NOTE: The following procedure is required by the Component Designer
  'It can be modified using the Component Designer.  Do not modify it
  'using the code editor.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Sub New()
    ' Designer-style constructor. InitializeComponent registers db_name as required and turns off
    ' update concurrency checks.
    MyBase.New()

    'This call is required by the Component Designer.
    InitializeComponent()

  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Sub New(ByVal Container As System.ComponentModel.IContainer)
    MyBase.New()

    ' Adding itself to the container lets the container dispose this object. Passing Nothing
    ' throws a NullReferenceException here.
    Container.Add(Me)

    'This call is required by the Component Designer.
    InitializeComponent()

  End Sub

  'Component overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Managed components are released only on an explicit Dispose, not during finalization.
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Component Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Component Designer
  'It can be modified using the Component Designer.  Do not modify it
  'using the code editor.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Private Sub InitializeComponent()
    ' 
    ' DBEDatabasesBO
    ' 
    Dim RequiredField1 As New VelmeNex.StrataFrame.Business.RequiredField
    RequiredField1.FieldName = "db_name"
    RequiredField1.FieldType = System.Data.SqlDbType.Text
    Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {RequiredField1})
    Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None
  End Sub


  ''' <summary>
  ''' Hidden from the designer's property grid and serialization so that the required fields set in
  ''' InitializeComponent are not written again as designer code.
  ''' </summary>
  <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property RequiredFields() As VelmeNex.StrataFrame.Business.RequiredFieldsCollection
    Get
      Return MyBase.RequiredFields
    End Get
    Set(ByVal Value As VelmeNex.StrataFrame.Business.RequiredFieldsCollection)
      MyBase.RequiredFields = Value
    End Set
  End Property

  <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property ParentRelationship() As VelmeNex.StrataFrame.Business.IBusinessParentRelationship
    Get
      Return MyBase.ParentRelationship
    End Get
    Set(ByVal Value As VelmeNex.StrataFrame.Business.IBusinessParentRelationship)
      MyBase.ParentRelationship = Value
    End Set
  End Property

  ''' <summary>
  ''' Bracketed column list in table order, presumably used by the base layer to build select
  ''' statements. It must stay in step with CreateTableSchema and _AllFieldsList.
  ''' </summary>
  Protected Overrides ReadOnly Property AllFieldNames() As String
    Get
      Return "[db_pk],[db_dbe_pk],[db_name],[db_desc],[db_enablebroker],[db_timestamp],[db_collation]"
    End Get
  End Property

  ''' <summary>
  ''' Gets database on which this BusinessObject operates on.
  ''' </summary>
  Public Overrides ReadOnly Property Database() As String
    Get
      ' Key of the data source this object uses, not the name of any database defined by its rows.
      Return "StrataFrame"
    End Get
  End Property

  ''' <summary>
  ''' Gets the primary key field of the table that this BusinessObject operates on.
  ''' </summary>
  Public Overrides ReadOnly Property PrimaryKeyFields() As String()
    Get
      Return _PrimaryKeyFields
    End Get
  End Property

  ''' <summary>
  ''' Gets table name.
  ''' </summary>
  Public Overrides ReadOnly Property TableName() As String
    Get
      Return "DBEDatabases"
    End Get
  End Property

  ''' <summary>
  ''' Gets the table schema.
  ''' </summary>
  Public Overrides ReadOnly Property TableSchema() As String
    Get
      Return "dbo"
    End Get
  End Property

  Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
    ' Column types here must agree with the descriptor types and property casts below. A mismatch
    ' would make the CType calls in the getters fail.
    Return New DataColumn() {New DataColumn("db_pk", GetType(Integer)), _
      New DataColumn("db_dbe_pk", GetType(Integer)), _
      New DataColumn("db_name", GetType(String)), _
      New DataColumn("db_desc", GetType(String)), _
      New DataColumn("db_enablebroker", GetType(Boolean)), _
      New DataColumn("db_timestamp", GetType(Date)), _
      New DataColumn("db_collation", GetType(String))}
  End Function


  ''' <summary>
  ''' Adds broken rule.
  ''' </summary>
  ''' <param name="Field">The field for which the problem was found.</param>
  ''' <param name="ErrorMessage">Error message.</param>
  Protected Overloads Sub AddBrokenRule(ByVal Field As DBEDatabasesBOFieldNames, ByVal ErrorMessage As String)
    ' Typed overload so rule code can pass an enum field instead of a string name. The string
    ' overload below is the one the rule handler above uses.
    MyBase.AddBrokenRule(Field, ErrorMessage)
  End Sub

  ''' <summary>
  ''' Adds broken rule.
  ''' </summary>
  ''' <param name="FieldName">Field that has problems.</param>
  ''' <param name="ErrorMessage">Error message.</param>
  Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
    MyBase.AddBrokenRule(FieldName, ErrorMessage)
  End Sub

  ''' <summary>
  ''' Adds broken rule based on a language file key.
  ''' </summary>
  ''' <param name="Field">The field for which the problem was found.</param>
  ''' <param name="ErrorMessageKey">Key in the language file of the error message to use.</param>
  Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEDatabasesBOFieldNames, ByVal ErrorMessageKey As String)
    MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
  End Sub

  ''' <summary>
  ''' Adds broken rule based on a language file key.
  ''' </summary>
  ''' <param name="ErrorMessageKey">Key in the language file of the error message to use.</param>
  Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
    MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
  End Sub

  '
  ' Stored fields information - for use by the Immediate (Where) window.
  '
  Private Shared _AllFieldsList As List(Of String)
  Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
  Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
  Private Shared _FieldLengths As Dictionary(Of String, Integer)
  Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
  Private Shared _FieldPermissionKeys As Dictionary(Of String, String)

  ''' <summary>
  ''' Runs once before first use of the type and fills every shared lookup. All of them hold entries
  ''' for the same seven columns, except _FieldEnums, which also holds CUSTOM_FIELD (hence capacity
  ''' 8).
  ''' </summary>
  Shared Sub New()
    _PropertyDescriptors.Add("db_pk", New FieldDescriptor(DBEDatabasesBOFieldNames.db_pk, GetType(Integer)))
    _PropertyDescriptors.Add("db_dbe_pk", New FieldDescriptor(DBEDatabasesBOFieldNames.db_dbe_pk, GetType(Integer)))
    _PropertyDescriptors.Add("db_name", New FieldDescriptor(DBEDatabasesBOFieldNames.db_name, GetType(String)))
    _PropertyDescriptors.Add("db_desc", New FieldDescriptor(DBEDatabasesBOFieldNames.db_desc, GetType(String)))
    _PropertyDescriptors.Add("db_enablebroker", New FieldDescriptor(DBEDatabasesBOFieldNames.db_enablebroker, GetType(Boolean)))
    _PropertyDescriptors.Add("db_timestamp", New FieldDescriptor(DBEDatabasesBOFieldNames.db_timestamp, GetType(Date)))
    _PropertyDescriptors.Add("db_collation", New FieldDescriptor(DBEDatabasesBOFieldNames.db_collation, GetType(String)))

    ' Column names in table order, returned by AllFieldsList.
    _AllFieldsList = New List(Of String)(7)
    _AllFieldsList.Add("db_pk")
    _AllFieldsList.Add("db_dbe_pk")
    _AllFieldsList.Add("db_name")
    _AllFieldsList.Add("db_desc")
    _AllFieldsList.Add("db_enablebroker")
    _AllFieldsList.Add("db_timestamp")
    _AllFieldsList.Add("db_collation")

    ' Text columns are declared as AnsiString, matching the VarChar parameters used in the name
    ' queries.
    _FieldDbTypes = New Dictionary(Of String, DbType)(7)
    _FieldDbTypes.Add("db_pk", DbType.Int32)
    _FieldDbTypes.Add("db_dbe_pk", DbType.Int32)
    _FieldDbTypes.Add("db_name", DbType.AnsiString)
    _FieldDbTypes.Add("db_desc", DbType.AnsiString)
    _FieldDbTypes.Add("db_enablebroker", DbType.Boolean)
    _FieldDbTypes.Add("db_timestamp", DbType.DateTime)
    _FieldDbTypes.Add("db_collation", DbType.AnsiString)

    _FieldEnums = New BusinessLayerFieldEnumDictionary(8)
    _FieldEnums.Add("db_pk", DBEDatabasesBOFieldNames.db_pk)
    _FieldEnums.Add("db_dbe_pk", DBEDatabasesBOFieldNames.db_dbe_pk)
    _FieldEnums.Add("db_name", DBEDatabasesBOFieldNames.db_name)
    _FieldEnums.Add("db_desc", DBEDatabasesBOFieldNames.db_desc)
    _FieldEnums.Add("db_enablebroker", DBEDatabasesBOFieldNames.db_enablebroker)
    _FieldEnums.Add("db_timestamp", DBEDatabasesBOFieldNames.db_timestamp)
    _FieldEnums.Add("db_collation", DBEDatabasesBOFieldNames.db_collation)
    _FieldEnums.Add("CUSTOM_FIELD", DBEDatabasesBOFieldNames.CUSTOM_FIELD)

    ' Per-column sizes as given; db_name allows up to 100 characters and db_collation up to 128.
    _FieldLengths = New Dictionary(Of String, Integer)(7)
    _FieldLengths.Add("db_pk", 4)
    _FieldLengths.Add("db_dbe_pk", 4)
    _FieldLengths.Add("db_name", 100)
    _FieldLengths.Add("db_desc", -1)
    _FieldLengths.Add("db_enablebroker", 1)
    _FieldLengths.Add("db_timestamp", 8)
    _FieldLengths.Add("db_collation", 128)

    ' Per-column native type codes are kept as stored integers and are returned as they are by
    ' FieldNativeDbTypes.
    _FieldNativeDbTypes = New Dictionary(Of String, Integer)(7)
    _FieldNativeDbTypes.Add("db_pk", 8)
    _FieldNativeDbTypes.Add("db_dbe_pk", 8)
    _FieldNativeDbTypes.Add("db_name", 22)
    _FieldNativeDbTypes.Add("db_desc", 22)
    _FieldNativeDbTypes.Add("db_enablebroker", 2)
    _FieldNativeDbTypes.Add("db_timestamp", 4)
    _FieldNativeDbTypes.Add("db_collation", 22)

    ' Created empty, so no field has a permission key entry.
    _FieldPermissionKeys = New Dictionary(Of String, String)(7)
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

  '
  ' Stored fields properties.
  '

  ''' <summary>
  ''' Gets or sets Primary Key.
  ''' </summary>
  <Browsable(False), BusinessFieldDisplayInEditor(), Description("Primary Key"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property db_pk() As Integer
    Get
      ' Every field property reads or writes the current row, so its value changes when the cursor
      ' moves. With no current row the access fails.
      Return CType(CurrentRow("db_pk"), Integer)
    End Get

    Set(ByVal Value As Integer)
      CurrentRow("db_pk") = Value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets Foreign Key.
  ''' </summary>
  <Browsable(False), BusinessFieldDisplayInEditor(), Description("Foreign Key"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property db_dbe_pk() As Integer
    Get
      Return CType(CurrentRow("db_dbe_pk"), Integer)
    End Get

    Set(ByVal Value As Integer)
      CurrentRow("db_dbe_pk") = Value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets Database Name.
  ''' </summary>
  <Browsable(False), BusinessFieldDisplayInEditor(), Description("Database Name"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property db_name() As String
    Get
      ' CType on a DBNull column value throws InvalidCastException, so a null name, description or
      ' collation cannot be read through these properties.
      Return CType(CurrentRow("db_name"), String)
    End Get

    Set(ByVal Value As String)
      CurrentRow("db_name") = Value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets Description.
  ''' </summary>
  <Browsable(False), BusinessFieldDisplayInEditor(), Description("Description"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property db_desc() As String
    Get
      Return CType(CurrentRow("db_desc"), String)
    End Get

    Set(ByVal Value As String)
      CurrentRow("db_desc") = Value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets whether the broker service should be enabled.
  ''' </summary>
  <Browsable(False), BusinessFieldDisplayInEditor(), Description("Determines whether the broker service should be enabled"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property db_enablebroker() As Boolean
    Get
      Return CType(CurrentRow("db_enablebroker"), Boolean)
    End Get

    Set(ByVal Value As Boolean)
      CurrentRow("db_enablebroker") = Value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets Time Stamp.
  ''' </summary>
  <Browsable(False), BusinessFieldDisplayInEditor(), Description("Time Stamp"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property db_timestamp() As DateTime
    Get
      ' The column is a Date, so the cast matches the schema type exactly.
      Return CType(CurrentRow("db_timestamp"), DateTime)
    End Get

    Set(ByVal Value As DateTime)
      CurrentRow("db_timestamp") = Value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets Database Collation.
  ''' </summary>
  <Browsable(False), BusinessFieldDisplayInEditor(), Description("The desired collation of the database"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property db_collation() As String
    Get
      Return CType(CurrentRow("db_collation"), String)
    End Get

    Set(ByVal Value As String)
      CurrentRow("db_collation") = Value
    End Set
  End Property

  ''' <summary>
  ''' Lets the base layer interpret field enums passed as System.Enum against this object's enum
  ''' type.
  ''' </summary>
  Public Overrides Function GetFieldEnumType() As Type
    Return GetType(DBEDatabasesBOFieldNames)
  End Function

End Class
