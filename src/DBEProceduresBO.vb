' Maps rows of the dbo.DBEProcedures table onto a business object whose typed properties read and
' write the current row. Each row is a stored procedure definition tied to a database entry
' through sp_db_pk. The shared constructor builds the field metadata and property descriptors once
' per process, and every instance reads them. The nested FieldDescriptor routes data binding
' through the typed properties. Fill methods load rows by database, category, name or profile, and
' the four-argument GetAll merges generated procedure rows for tables and assemblies with the
' stored rows into one sorted copy. New rows get defaults from the SetDefaultValues handler, and a
' checked row is rejected when another row in the same database already uses its name.
#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports VelmeNex.StrataFrame.Messaging

#End Region

#Region "DBEProcedures Business Object"

''' <summary>
''' Business object for one table; it also implements IProfile, whose only member seen here is
''' GetAllByProfilePK, used to load every procedure reachable from a profile.
''' </summary>
Public Class DBEProceduresBO
    Inherits BusinessLayer

    Implements IProfile

#Region " Component Designer generated code "

    'This Sub New is necessary to add the object to the auto created class list.
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()

        InitializeComponent()

    End Sub

    'This Sub New is necessary to add the object to the auto created class list.
        <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(Container As System.ComponentModel.IContainer)

            ' The base constructor runs before the container takes ownership, so the container can
            ' later dispose this component together with its siblings.
            MyBase.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)

        InitializeComponent()

    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose call (disposing True) releases the designer's component
        ' container; a finalizer pass skips it but still reaches the base class.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose is called on both paths, so the base layer always gets its own cleanup
        ' even when components was never created.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
        'It can be modified using the Component Designer.  Do not modify it using the code editor.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub InitializeComponent()
            Dim _DatabasesRelationship As BusinessParentRelationship = New BusinessParentRelationship
            Dim _RequiredField As RequiredField = New RequiredField
            Dim _RequiredField1 As RequiredField = New RequiredField
            Dim _RequiredField2 As RequiredField = New RequiredField
            '
            '_DatabasesRelationship
            '
            _DatabasesRelationship.ForeignKeyField = New String() {"sp_db_pk"}
            _DatabasesRelationship.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEDatabasesBO"
            _DatabasesRelationship.ParentPrimaryKeyField = New String() {"db_pk"}
            Me.ParentRelationship = _DatabasesRelationship
            'sp_schema
            '
            _RequiredField.FieldName = "sp_schema"
            _RequiredField.FieldType = System.Data.SqlDbType.Text
            'sp_name
            '
            _RequiredField1.FieldName = "sp_name"
            _RequiredField1.FieldType = System.Data.SqlDbType.Text
            'sp_procedure
            '
            _RequiredField2.FieldName = "sp_procedure"
            _RequiredField2.FieldType = System.Data.SqlDbType.Text
            Me.RequiredFields.AddRange(New RequiredField() {_RequiredField, _RequiredField1, _RequiredField2})
            Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None
        End Sub

#End Region

#Region " Custom Class Attributes "

        ''' <summary>
        ''' A single key column, sp_pk. PrimaryKeyFields hands out this same shared array to every
        ''' caller, so writing into the returned array changes it for all instances.
        ''' </summary>
        Private Shared _PrimaryKeyFields() As String = New String() {"sp_pk"}

#End Region

#Region " RequiredFields "

        ''' <summary>
        ''' Hidden from the property grid and from designer serialization; the three required fields
        ''' (sp_schema, sp_name, sp_procedure) are added in InitializeComponent, not persisted from
        ''' the designer.
        ''' </summary>
        <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overrides Overloads Property RequiredFields() As RequiredFieldsCollection
            Get
                Return MyBase.RequiredFields
            End Get
            Set(Value As RequiredFieldsCollection)
                MyBase.RequiredFields = Value
            End Set
        End Property

#End Region

#Region " Common Properties "

        ''' <summary>
        ''' Hide this property from the designer.
        ''' </summary>
        <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overrides Overloads Property ParentRelationship() As IBusinessParentRelationship
            Get
                ' Holds the relationship set in InitializeComponent, which links sp_db_pk here to
                ' db_pk on the parent databases business object.
                Return MyBase.ParentRelationship
            End Get
            Set(Value As IBusinessParentRelationship)
                MyBase.ParentRelationship = Value
            End Set
        End Property

#End Region

#Region " BusinessLayer Overrides "

        ''' <summary>
        ''' Bracketed column list used by the base layer for this table; its twelve names and order
        ''' must stay in step with CreateTableSchema, the field enum and _AllFieldsList.
        ''' </summary>
        Protected Overrides ReadOnly Property AllFieldNames() As String
            Get
                ' Adding a column means editing this list, CreateTableSchema, the enum, the
                ' FieldDescriptor cases and each shared dictionary in the shared constructor
                ' together.
                Return "[sp_pk],[sp_db_pk],[sp_priority],[sp_Category],[sp_schema],[sp_name],[sp_desc],[sp_precreate],[sp_procedure],[sp_RequireVersion],[sp_RequiredMajorVersion],[sp_created]"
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


        ''' <summary>
        ''' Together with TableSchema this names dbo.DBEProcedures; the hand-written queries below
        ''' also name the table directly, so a rename must touch both places.
        ''' </summary>
        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DBEProcedures"
            End Get
        End Property


        Public Overrides ReadOnly Property TableSchema() As String
            Get
                Return "dbo"
            End Get
        End Property


        ''' <summary>
        ''' Builds the empty column set for the in-memory table: twelve columns typed to match the
        ''' properties. The sp_autogenerated column used by the merged GetAll is not among them and
        ''' is added only to that copy.
        ''' </summary>
        Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
            Return New System.Data.DataColumn() _
            {New DataColumn("sp_pk", GetType(System.Int32)), _
            New DataColumn("sp_db_pk", GetType(System.Int32)), _
            New DataColumn("sp_priority", GetType(System.Int32)), _
            New DataColumn("sp_Category", GetType(System.String)), _
            New DataColumn("sp_schema", GetType(System.String)), _
            New DataColumn("sp_name", GetType(System.String)), _
            New DataColumn("sp_desc", GetType(System.String)), _
            New DataColumn("sp_precreate", GetType(System.String)), _
            New DataColumn("sp_procedure", GetType(System.String)), _
            New DataColumn("sp_RequireVersion", GetType(System.Boolean)), _
            New DataColumn("sp_RequiredMajorVersion", GetType(System.Int32)), _
            New DataColumn("sp_created", GetType(System.DateTime))}
        End Function

#End Region

#Region " AddBrokenRule "

        ''' <summary>
        ''' Typed overload so rule code can pass a DBEProceduresBOFieldNames value, as the
        ''' CheckRulesOnCurrentRow handler does for sp_name; it forwards unchanged to the base.
        ''' </summary>
        Protected Overloads Sub AddBrokenRule(ByVal Field As DBEProceduresBOFieldNames, ByVal ErrorMessage As String)

            Call MyBase.AddBrokenRule(Field, ErrorMessage)

        End Sub

        ''' <summary>
        ''' String overload for callers that only have a field name; forwards to the base without
        ''' checking the name against _AllFieldsList.
        ''' </summary>
        Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)

            Call MyBase.AddBrokenRule(FieldName, ErrorMessage)

        End Sub

        ''' <summary>
        ''' Same as AddBrokenRule, except the message is given as a lookup key that the base layer
        ''' resolves instead of literal text.
        ''' </summary>
        Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEProceduresBOFieldNames, ByVal ErrorMessageKey As String)

            Call MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)

        End Sub
        Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)

            Call MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)

        End Sub

#End Region

#Region " Shared Field Collections "

        ''' <summary>
        ''' These shared collections are created once in the shared constructor and then read by
        ''' every instance through the overriding properties below; none is rebuilt per object.
        ''' </summary>
        Private Shared _AllFieldsList As List(Of String)
        Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
        Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
        Private Shared _FieldLengths As Dictionary(Of String, Integer)
        Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
        Private Shared _FieldPermissionKeys As Dictionary(Of String, String)

        ''' <summary>
        ''' Shared variable that contains a list of all fields defined by an enumerated list.
        ''' </summary>
        Public Overrides ReadOnly Property AllFieldsList() As List(Of String)
            Get
                Return _AllFieldsList
            End Get
        End Property

        ''' <summary>
        ''' Shared variable that contains a list of the DbTypes for all of the defined fields.
        ''' </summary>
        Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
            Get
                Return _FieldDbTypes
            End Get
        End Property

        ''' <summary>
        ''' Maps field names to enum values and, unlike the other collections, also holds
        ''' CUSTOM_FIELD, giving it thirteen entries against twelve.
        ''' </summary>
        Public Overrides ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
            Get
                Return _FieldEnums
            End Get
        End Property

        ''' <summary>
        ''' Byte or character sizes per field as filled in the shared constructor; the three
        ''' long-text fields carry -1 rather than a positive size.
        ''' </summary>
        Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
            Get
                Return _FieldLengths
            End Get
        End Property

        ''' <summary>
        ''' Shared variable that contains a list of the native DbTypes for all of the defined fields.
        ''' </summary>
        Public Overrides ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
            Get
                Return _FieldNativeDbTypes
            End Get
        End Property

        ''' <summary>
        ''' Created empty in the shared constructor, so no field here is tied to a permission key.
        ''' </summary>
        Public Overrides ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
            Get
                Return _FieldPermissionKeys
            End Get
        End Property


#End Region

#Region " Field Properties "

#Region "sp_pk"

        ''' <summary>
        ''' <para> Database Table Primary Key Field</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Primary Key")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_pk() As Int32
            Get
                ' Reads from whichever row CurrentRow points at, so the object must be positioned
                ' on a row; a DBNull in the column makes the Int32 conversion throw.
                Return CType(Me.CurrentRow("sp_pk"), Int32)
            End Get
            Set(Value As Int32)
                ' Writes into the current DataRow, so the change is tracked there and picked up
                ' when the base layer saves.
                CurrentRow("sp_pk") = value
            End Set
        End Property

#End Region

#Region "sp_db_pk"

        ''' <summary>
        ''' <para>(Foreign Key)</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Foreign Key")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_db_pk() As Int32
            Get
                Return CType(Me.CurrentRow("sp_db_pk"), Int32)
            End Get
            Set(Value As Int32)
                CurrentRow("sp_db_pk") = value
            End Set
        End Property

#End Region

#Region "sp_priority"

    ''' <summary> 
    ''' <para>Contains the deployment priority for the stored procedure.</para>
    ''' </summary>
    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Contains the deployment priority for the stored procedure")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property sp_priority() As Int32
        Get
            ' Lower values sort first in GetAll(DatabasePK) and GetAllByProfilePK;
            ' SetDefaultValues gives new rows 10 while generated rows in the merged GetAll get
            ' 100.
            Return CType(Me.CurrentRow("sp_priority"), Int32)
        End Get
        Set(Value As Int32)
            CurrentRow("sp_priority") = value
        End Set
    End Property

#End Region

#Region "sp_Category"

    ''' <summary> 
    ''' <para>Designer category name.</para>
    ''' </summary>
    <Browsable(False)> _
    <BusinessFieldDisplayInEditor()> _
    <Description("Designer category name")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property sp_Category() As String
        Get
            ' Grouping key used by FillWithDistinctCategories and GetAllByCategory, and the first
            ' sort key of the merged GetAll list.
            Return CType(Me.CurrentRow("sp_Category"), String)
        End Get
        Set(Value As String)
            CurrentRow("sp_Category") = value
        End Set
    End Property

#End Region

#Region "sp_schema"

        ''' <summary>
        ''' <para> Stores the procedure's schema name.</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Schema Name")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_schema() As String
            Get
                ' Required field; new rows default to dbo in SetDefaultValues, and generated rows
                ' take the schema from their table or assembly entry.
                Return CType(Me.CurrentRow("sp_schema"), String)
            End Get
            Set(Value As String)
                CurrentRow("sp_schema") = value
            End Set
        End Property

#End Region

#Region "sp_name"

        ''' <summary>
        ''' <para> Stores the procedure's name</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Procedure Name")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_name() As String
            Get
                ' Required field, and the one the duplicate-name rule checks within a database;
                ' the check ignores sp_schema.
                Return CType(Me.CurrentRow("sp_name"), String)
            End Get
            Set(Value As String)
                CurrentRow("sp_name") = value
            End Set
        End Property

#End Region

#Region "sp_desc"

        ''' <summary>
        ''' <para> Contains a detailed description of what the procedure does</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Description")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_desc() As String
            Get
                Return CType(Me.CurrentRow("sp_desc"), String)
            End Get
            Set(Value As String)
                CurrentRow("sp_desc") = value
            End Set
        End Property

#End Region

#Region "sp_precreate"

        ''' <summary>
        ''' <para> Code that will get run before the procedure is created (to clean up for example)</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Pre-Create Code")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_precreate() As String
            Get
                ' New rows start with two SET statements (ANSI_NULLS and QUOTED_IDENTIFIER), one
                ' per line, from SetDefaultValues.
                Return CType(Me.CurrentRow("sp_precreate"), String)
            End Get
            Set(Value As String)
                CurrentRow("sp_precreate") = value
            End Set
        End Property

#End Region

#Region "sp_procedure"

        ''' <summary>
        ''' <para> SQL code that makes up this procedure (no CREATE statement)</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Procedure Code")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_procedure() As String
            Get
                ' Required field; in the merged GetAll only assembly-generated rows set it, so
                ' table-generated rows leave it DBNull and reading it through this property
                ' converts a DBNull.
                Return CType(Me.CurrentRow("sp_procedure"), String)
            End Get
            Set(Value As String)
                CurrentRow("sp_procedure") = value
            End Set
        End Property

#End Region

#Region "sp_RequireVersion"

        ''' <summary>
        ''' <para> Indicates whether or not this procedure requires a Specific version number</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Require Version Indicator")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_RequireVersion() As Boolean
            Get
                Return CType(Me.CurrentRow("sp_RequireVersion"), Boolean)
            End Get
            Set(Value As Boolean)
                CurrentRow("sp_RequireVersion") = value
            End Set
        End Property

#End Region

#Region "sp_RequiredMajorVersion"

        ''' <summary>
        ''' <para> Required Major Version</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Required Major Version")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_RequiredMajorVersion() As Int32
            Get
                Return CType(Me.CurrentRow("sp_RequiredMajorVersion"), Int32)
            End Get
            Set(Value As Int32)
                CurrentRow("sp_RequiredMajorVersion") = value
            End Set
        End Property

#End Region

#Region "sp_created"

        ''' <summary>
        ''' <para> Time stamp at which this record was created or last updated</para>
        ''' </summary>
        <Browsable(False)> _
        <BusinessFieldDisplayInEditor()> _
        <Description("Time Stamp")> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property sp_created() As Date
            Get
                ' SetDefaultValues stamps new rows with the local DateTime.Now; generated rows
                ' copy the table or assembly timestamp instead.
                Return CType(Me.CurrentRow("sp_created"), Date)
            End Get
            Set(Value As Date)
                CurrentRow("sp_created") = value
            End Set
        End Property

#End Region

#End Region

#Region " Enumerated Field Names "

        ''' <summary>
        ''' Member order matches the column order of CreateTableSchema. CUSTOM_FIELD has no column;
        ''' it exists only in _FieldEnums, and FieldDescriptor rejects it.
        ''' </summary>
        Enum DBEProceduresBOFieldNames
            sp_pk
            sp_db_pk
            sp_priority
            sp_Category
            sp_schema
            sp_name
            sp_desc
            sp_precreate
            sp_procedure
            sp_RequireVersion
            sp_RequiredMajorVersion
            sp_created
            CUSTOM_FIELD
        End Enum

#End Region

#Region " GetFieldEnumType "

        ''' <summary>
        ''' Tells the base layer which enum names the fields, so it can translate between these enum
        ''' values and column names.
        ''' </summary>
        Public Overrides Function GetFieldEnumType() As System.Type

            Return GetType(DBEProceduresBOFieldNames)

        End Function

#End Region

#Region " CheckFieldSecurity "

        ''' <summary>
        ''' Builds the event args typed to this object's field enum, which is what lets
        ''' OnCheckFieldSecurity cast them back without failing.
        ''' </summary>
        Protected Overrides Function CreateNewFieldSecurityEventArgs(Field As [Enum], CustomField As String, PermissionKey As String, Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase

            Return New CheckFieldSecurityEventArgs(Of DBEProceduresBOFieldNames)(Field, CustomField, PermissionKey, Perm)

        End Function

        ''' <summary>
        ''' Shadows the base event so handlers receive args typed with DBEProceduresBOFieldNames
        ''' instead of the untyped base args.
        ''' </summary>
        Public Shadows Event CheckFieldSecurity(sender As Object, e As CheckFieldSecurityEventArgs(Of DBEProceduresBOFieldNames))

        Protected Overrides Sub OnCheckFieldSecurity(e As CheckFieldSecurityEventArgsBase)

            ' DirectCast throws InvalidCastException if the args were not created by
            ' CreateNewFieldSecurityEventArgs above, so both overrides must change together.
            RaiseEvent CheckFieldSecurity(Me, DirectCast(e, CheckFieldSecurityEventArgs(Of DBEProceduresBOFieldNames)))

        End Sub

#End Region

#Region " FieldDescriptor Class "

    ''' <summary>
    ''' Property descriptor for one field; binding reads and writes go through the typed properties
    ''' instead of the raw row, so their conversions apply.
    ''' </summary>
    Private Class FieldDescriptor
        Inherits FieldPropertyDescriptor(Of DBEProceduresBOFieldNames)

        ''' <summary>
        ''' Computed once for the type and returned by ComponentType for every descriptor instance.
        ''' </summary>
        Private Shared _ComponentType As Type = GetType(DBEProceduresBO)

        Public Sub New(field As DBEProceduresBOFieldNames, fieldType As System.Type)

            MyBase.New(field, fieldType)

        End Sub

        Public Overrides Function GetValue(component As Object) As Object

            Dim Value As Object

            ' Dispatches on the field enum stored in the base descriptor; component must be a
            ' DBEProceduresBO or the DirectCast throws.
            Select Case Me.Field

                Case DBEProceduresBOFieldNames.sp_pk
                    Value = DirectCast(component, DBEProceduresBO).[sp_pk]

                Case DBEProceduresBOFieldNames.sp_db_pk
                    Value = DirectCast(component, DBEProceduresBO).[sp_db_pk]

                Case DBEProceduresBOFieldNames.sp_priority
                    Value = DirectCast(component, DBEProceduresBO).[sp_priority]

                Case DBEProceduresBOFieldNames.sp_Category
                    Value = DirectCast(component, DBEProceduresBO).[sp_Category]

                Case DBEProceduresBOFieldNames.sp_schema
                    Value = DirectCast(component, DBEProceduresBO).[sp_schema]

                Case DBEProceduresBOFieldNames.sp_name
                    Value = DirectCast(component, DBEProceduresBO).[sp_name]

                Case DBEProceduresBOFieldNames.sp_desc
                    Value = DirectCast(component, DBEProceduresBO).[sp_desc]

                Case DBEProceduresBOFieldNames.sp_precreate
                    Value = DirectCast(component, DBEProceduresBO).[sp_precreate]

                Case DBEProceduresBOFieldNames.sp_procedure
                    Value = DirectCast(component, DBEProceduresBO).[sp_procedure]

                Case DBEProceduresBOFieldNames.sp_RequireVersion
                    Value = DirectCast(component, DBEProceduresBO).[sp_RequireVersion]

                Case DBEProceduresBOFieldNames.sp_RequiredMajorVersion
                    Value = DirectCast(component, DBEProceduresBO).[sp_RequiredMajorVersion]

                Case DBEProceduresBOFieldNames.sp_created
                    Value = DirectCast(component, DBEProceduresBO).[sp_created]

                Case Else

                    ' Reached for CUSTOM_FIELD or any enum value added later without a case here.
                    Throw New BusinessLayerException("Field not supported.")

            End Select

            Return Value

        End Function

        ''' <summary>
        ''' CType converts the incoming object to the property's type, so for example a boxed string
        ''' "5" becomes Int32 5 for sp_priority, while "abc" throws.
        ''' </summary>
        Public Overrides Sub SetValue(component As Object, value As Object)

            Select Case Me.Field

                Case DBEProceduresBOFieldNames.sp_pk
                    DirectCast(component, DBEProceduresBO).[sp_pk] = CType(value, Int32)

                Case DBEProceduresBOFieldNames.sp_db_pk
                    DirectCast(component, DBEProceduresBO).[sp_db_pk] = CType(value, Int32)

                Case DBEProceduresBOFieldNames.sp_priority
                    DirectCast(component, DBEProceduresBO).[sp_priority] = CType(value, Int32)

                Case DBEProceduresBOFieldNames.sp_Category
                    DirectCast(component, DBEProceduresBO).[sp_Category] = CType(value, String)

                Case DBEProceduresBOFieldNames.sp_schema
                    DirectCast(component, DBEProceduresBO).[sp_schema] = CType(value, String)

                Case DBEProceduresBOFieldNames.sp_name
                    DirectCast(component, DBEProceduresBO).[sp_name] = CType(value, String)

                Case DBEProceduresBOFieldNames.sp_desc
                    DirectCast(component, DBEProceduresBO).[sp_desc] = CType(value, String)

                Case DBEProceduresBOFieldNames.sp_precreate
                    DirectCast(component, DBEProceduresBO).[sp_precreate] = CType(value, String)

                Case DBEProceduresBOFieldNames.sp_procedure
                    DirectCast(component, DBEProceduresBO).[sp_procedure] = CType(value, String)

                Case DBEProceduresBOFieldNames.sp_RequireVersion
                    DirectCast(component, DBEProceduresBO).[sp_RequireVersion] = CType(value, Boolean)

                Case DBEProceduresBOFieldNames.sp_RequiredMajorVersion
                    DirectCast(component, DBEProceduresBO).[sp_RequiredMajorVersion] = CType(value, Int32)

                Case DBEProceduresBOFieldNames.sp_created
                    DirectCast(component, DBEProceduresBO).[sp_created] = CType(value, Date)

                Case Else

                    ' Same rule as GetValue: CUSTOM_FIELD and unlisted values are rejected here.
                    Throw New BusinessLayerException("Field not supported.")

            End Select

        End Sub

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return _ComponentType
            End Get
        End Property

    End Class

#End Region

#Region " AreCustomDescriptorsEvaluated "

        ''' <summary>
        ''' Shared across all instances, so the flag flips once per process, not once per object.
        ''' </summary>
        Private Shared _AreCustomDescriptorsEvaluated As Boolean = False

        ' Turn this function off if you have customized descriptors
        Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
            Get
                ' Returns the old value then sets the flag: the first read in the process gets
                ' False, and every later read gets True.
                Dim Value As Boolean = _AreCustomDescriptorsEvaluated

                _AreCustomDescriptorsEvaluated = True

                Return Value
            End Get
        End Property

#End Region

#Region " Property Descriptors "

        Private Shared _PropertyDescriptors As PropertyDescriptorDictionary

        ''' <summary>
        ''' Runs once, before the type is first used, and fills every shared collection that the
        ''' instance properties return.
        ''' </summary>
        Shared Sub New()

            ' 17 is only the starting capacity; twelve descriptors are added, one per real column,
            ' and CUSTOM_FIELD gets none.
            _PropertyDescriptors = New PropertyDescriptorDictionary(17)
            _PropertyDescriptors.Add("sp_pk", New FieldDescriptor(DBEProceduresBOFieldNames.sp_pk, GetType(System.Int32)))
            _PropertyDescriptors.Add("sp_db_pk", New FieldDescriptor(DBEProceduresBOFieldNames.sp_db_pk, GetType(System.Int32)))
            _PropertyDescriptors.Add("sp_priority", New FieldDescriptor(DBEProceduresBOFieldNames.sp_priority, GetType(System.Int32)))
            _PropertyDescriptors.Add("sp_Category", New FieldDescriptor(DBEProceduresBOFieldNames.sp_Category, GetType(System.String)))
            _PropertyDescriptors.Add("sp_schema", New FieldDescriptor(DBEProceduresBOFieldNames.sp_schema, GetType(System.String)))
            _PropertyDescriptors.Add("sp_name", New FieldDescriptor(DBEProceduresBOFieldNames.sp_name, GetType(System.String)))
            _PropertyDescriptors.Add("sp_desc", New FieldDescriptor(DBEProceduresBOFieldNames.sp_desc, GetType(System.String)))
            _PropertyDescriptors.Add("sp_precreate", New FieldDescriptor(DBEProceduresBOFieldNames.sp_precreate, GetType(System.String)))
            _PropertyDescriptors.Add("sp_procedure", New FieldDescriptor(DBEProceduresBOFieldNames.sp_procedure, GetType(System.String)))
            _PropertyDescriptors.Add("sp_RequireVersion", New FieldDescriptor(DBEProceduresBOFieldNames.sp_RequireVersion, GetType(System.Boolean)))
            _PropertyDescriptors.Add("sp_RequiredMajorVersion", New FieldDescriptor(DBEProceduresBOFieldNames.sp_RequiredMajorVersion, GetType(System.Int32)))
            _PropertyDescriptors.Add("sp_created", New FieldDescriptor(DBEProceduresBOFieldNames.sp_created, GetType(System.DateTime)))

            ' Same twelve names in the same order as AllFieldNames and the enum.
            _AllFieldsList = New List(Of String)(12)
            _AllFieldsList.Add("sp_pk")
            _AllFieldsList.Add("sp_db_pk")
            _AllFieldsList.Add("sp_priority")
            _AllFieldsList.Add("sp_Category")
            _AllFieldsList.Add("sp_schema")
            _AllFieldsList.Add("sp_name")
            _AllFieldsList.Add("sp_desc")
            _AllFieldsList.Add("sp_precreate")
            _AllFieldsList.Add("sp_procedure")
            _AllFieldsList.Add("sp_RequireVersion")
            _AllFieldsList.Add("sp_RequiredMajorVersion")
            _AllFieldsList.Add("sp_created")

            _FieldDbTypes = New Dictionary(Of String, DbType)(12)
            _FieldDbTypes.Add("sp_pk", DbType.Int32)
            _FieldDbTypes.Add("sp_db_pk", DbType.Int32)
            _FieldDbTypes.Add("sp_priority", DbType.Int32)
            _FieldDbTypes.Add("sp_Category", DbType.String)
            ' sp_Category is String while the other text fields are AnsiString; the queries follow
            ' this, with GetAllByCategory passing NVarChar and FillByProcedureName VarChar.
            _FieldDbTypes.Add("sp_schema", DbType.AnsiString)
            _FieldDbTypes.Add("sp_name", DbType.AnsiString)
            _FieldDbTypes.Add("sp_desc", DbType.AnsiString)
            _FieldDbTypes.Add("sp_precreate", DbType.AnsiString)
            _FieldDbTypes.Add("sp_procedure", DbType.AnsiString)
            _FieldDbTypes.Add("sp_RequireVersion", DbType.Boolean)
            _FieldDbTypes.Add("sp_RequiredMajorVersion", DbType.Int32)
            _FieldDbTypes.Add("sp_created", DbType.DateTime)

            ' Capacity 13 because CUSTOM_FIELD is registered alongside the twelve columns.
            _FieldEnums = New BusinessLayerFieldEnumDictionary(13)
            _FieldEnums.Add("sp_pk", DBEProceduresBOFieldNames.sp_pk)
            _FieldEnums.Add("sp_db_pk", DBEProceduresBOFieldNames.sp_db_pk)
            _FieldEnums.Add("sp_priority", DBEProceduresBOFieldNames.sp_priority)
            _FieldEnums.Add("sp_Category", DBEProceduresBOFieldNames.sp_Category)
            _FieldEnums.Add("sp_schema", DBEProceduresBOFieldNames.sp_schema)
            _FieldEnums.Add("sp_name", DBEProceduresBOFieldNames.sp_name)
            _FieldEnums.Add("sp_desc", DBEProceduresBOFieldNames.sp_desc)
            _FieldEnums.Add("sp_precreate", DBEProceduresBOFieldNames.sp_precreate)
            _FieldEnums.Add("sp_procedure", DBEProceduresBOFieldNames.sp_procedure)
            _FieldEnums.Add("sp_RequireVersion", DBEProceduresBOFieldNames.sp_RequireVersion)
            _FieldEnums.Add("sp_RequiredMajorVersion", DBEProceduresBOFieldNames.sp_RequiredMajorVersion)
            _FieldEnums.Add("sp_created", DBEProceduresBOFieldNames.sp_created)
            _FieldEnums.Add("CUSTOM_FIELD", DBEProceduresBOFieldNames.CUSTOM_FIELD)

            ' Keyed by field name; the values are copied as given, with -1 for sp_desc,
            ' sp_precreate and sp_procedure.
            _FieldLengths = New Dictionary(Of String, Integer)(12)
            _FieldLengths.Add("sp_pk", 4)
            _FieldLengths.Add("sp_db_pk", 4)
            _FieldLengths.Add("sp_priority", 4)
            _FieldLengths.Add("sp_Category", 512)
            _FieldLengths.Add("sp_schema", 256)
            _FieldLengths.Add("sp_name", 255)
            _FieldLengths.Add("sp_desc", -1)
            _FieldLengths.Add("sp_precreate", -1)
            _FieldLengths.Add("sp_procedure", -1)
            _FieldLengths.Add("sp_RequireVersion", 1)
            _FieldLengths.Add("sp_RequiredMajorVersion", 4)
            _FieldLengths.Add("sp_created", 8)

            ' Provider-specific type codes per field, kept as plain integers keyed by field name.
            _FieldNativeDbTypes = New Dictionary(Of String, Integer)(12)
            _FieldNativeDbTypes.Add("sp_pk", 8)
            _FieldNativeDbTypes.Add("sp_db_pk", 8)
            _FieldNativeDbTypes.Add("sp_priority", 8)
            _FieldNativeDbTypes.Add("sp_Category", 12)
            _FieldNativeDbTypes.Add("sp_schema", 22)
            _FieldNativeDbTypes.Add("sp_name", 22)
            _FieldNativeDbTypes.Add("sp_desc", 22)
            _FieldNativeDbTypes.Add("sp_precreate", 22)
            _FieldNativeDbTypes.Add("sp_procedure", 22)
            _FieldNativeDbTypes.Add("sp_RequireVersion", 2)
            _FieldNativeDbTypes.Add("sp_RequiredMajorVersion", 8)
            _FieldNativeDbTypes.Add("sp_created", 4)

            ' Left empty, so FieldPermissionKeys never finds a key for any field.
            _FieldPermissionKeys = New Dictionary(Of String, String)(12)

        End Sub

        ''' <summary>
        ''' Returns the shared dictionary built in the shared constructor; every instance hands out
        ''' the same descriptors.
        ''' </summary>
        Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
            Get
                Return _PropertyDescriptors
            End Get
        End Property

#End Region

#Region " FillWithDistinctCategories "

    ''' <summary>
    ''' Fills the data table with all of the categories that are assigned to procedures in the table.
    ''' </summary>
    Public Sub FillWithDistinctCategories()

        ' Call the overloaded method
        FillDataTable("SELECT DISTINCT sp_Category FROM DBEProcedures ORDER BY sp_Category")

    End Sub

    ''' <summary>
    ''' Fills the data table with all of the categories that are assigned to procedures in the table, ASSOCIATED WITH THE SPECIFIED DATABASE
    ''' </summary>
    ''' <param name="databasePk">The Primary Key of the Database entry.</param>
    Public Sub FillWithDistinctCategories(ByVal databasePk As Integer)

        ' Create a command to be used
        Dim _Command As New SqlCommand("SELECT DISTINCT sp_Category FROM DBEProcedures WHERE sp_db_pk = @databasePk ORDER BY sp_Category")
        ' The key is bound as an Int parameter. SQL DISTINCT groups NULL categories into one row,
        ' and ORDER BY places that row first.
        _Command.Parameters.Add("@databasePk", SqlDbType.Int).Value = databasePk

        ' Call the overloaded method
        FillDataTable(_Command)

    End Sub

#End Region

#Region " FillByProcedureName "

    ''' <summary>
    ''' Fills the data table based on the database and procedure name specified
    ''' </summary>
    ''' <param name="databasePk">The Primary Key of the Database entry of the SQL Server in which the procedure resides.</param>
    ''' <param name="schemaName">The name of the schema in which the procedure resides.</param>
    ''' <param name="procedureName">The name of the procedure.</param>
    Public Sub FillByProcedureName(ByVal databasePk As Integer, ByVal schemaName As String, ByVal procedureName As String)

        ' The Using block disposes the command once FillDataTable has loaded the rows.
        Using _SelectCommand As New SqlCommand("SELECT * FROM dbo.DBEProcedures WHERE sp_db_pk = @dbPk AND sp_schema = @schema AND sp_name = @name")
            _SelectCommand.Parameters.Add("@dbPk", SqlDbType.Int).Value = databasePk
            ' Schema and name are sent as VarChar; matching follows the server's collation for
            ' those columns.
            _SelectCommand.Parameters.Add("@schema", SqlDbType.VarChar).Value = schemaName
            _SelectCommand.Parameters.Add("@name", SqlDbType.VarChar).Value = procedureName
            FillDataTable(_SelectCommand)
        End Using

    End Sub

#End Region

        ''' <summary>
        ''' The integer key is written into the SQL text; rows are ordered by priority, then
        ''' category, then name, before any re-sorting by the merged GetAll.
        ''' </summary>
        Public Sub GetAll(ByVal DatabasePK As Integer)

            Me.FillDataTable("SELECT * FROM DBEProcedures WHERE sp_db_pk=" & DatabasePK.ToString & " ORDER BY sp_priority, sp_category, sp_name")

        End Sub

        ''' <summary>
        ''' Shorthand for the full overload with category filtering off; the empty category name is
        ''' never used on that path.
        ''' </summary>
        Public Sub GetAll(ByVal DatabasePK As Integer, ByVal IncludeTableInsertAndUpdateProcedures As Boolean)
            GetAll(DatabasePK, IncludeTableInsertAndUpdateProcedures, False, "")
        End Sub

        ''' <summary>
        ''' Builds a combined list: generated rows first go into an empty copy, then this object is
        ''' refilled from the database and its rows are appended, and finally the sorted copy
        ''' replaces this object's data.
        ''' </summary>
        Public Sub GetAll(ByVal DatabasePK As Integer, ByVal IncludeTableInsertAndUpdateProcedures As Boolean, ByVal byCategory As Boolean, ByVal categoryName As String)

            '' Copy the current table
            ' no matter what, we want table structure of Procedure BO
            Dim _ProceduresTable As DataTable = Me.CurrentDataTable.Clone
            ' The column exists only in this merged copy, never in DBEProcedures, so it is the one
            ' way to tell generated rows from stored ones. Clone copies the columns of the current
            ' table but none of its rows, so after an earlier merged list it already holds the column.
            If Not _ProceduresTable.Columns.Contains("sp_autogenerated") Then _ProceduresTable.Columns.Add("sp_autogenerated", GetType(Boolean))

            ' Add any Insert and Update procedures if applicable
            If IncludeTableInsertAndUpdateProcedures Then

                ' Find all tables that are inside the specified database.  We'll need to 
                ' Add additional stored procedures for Inserts and Updates if applicable to each table
                Dim _TablesBO As New DBETablesBO
                ' When filtering by category no tables are loaded, so MoveFirst below finds no
                ' rows and no table delete, insert or update procedures are added. Nor are
                ' assemblies loaded, so no assembly procedures are added either.
                If Not byCategory Then
                    ' Only this branch loads tables for the database; otherwise _TablesBO stays
                    ' empty.
                    _TablesBO.FillByParentPrimaryKey(DatabasePK)
                End If
                ' Each table entry can add up to three rows, one for each of its delete, insert
                ' and update flags that is set.
                If _TablesBO.MoveFirst() Then
                    Do

                            ' Add if there is a delete procedure
                            If _TablesBO.tbl_deletesproc Then
                                Dim row As DataRow
                                row = _ProceduresTable.NewRow()
                                ' A zero key marks the row as having no stored record; sp_db_pk
                                ' and sp_procedure are not set for table rows, so they stay
                                ' DBNull.
                                row.Item("sp_pk") = 0
                                row.Item("sp_name") = _TablesBO.tbl_deletesprocname
                                row.Item("sp_desc") = "Automatically-Generated"
                                ' Table-generated rows take the table's timestamp so the
                                ' sp_created column holds a value for each of them.
                                row.Item("sp_created") = _TablesBO.tbl_timestamp
                                row.Item("sp_autogenerated") = True
                                row.Item("sp_schema") = _TablesBO.tbl_schema
                                ' Priority 100 against the default of 10 for new stored rows;
                                ' within one category a generated row sorts after any stored row
                                ' whose priority is below 100.
                                row.Item("sp_priority") = 100
                                row.Item("sp_Category") = "Auto-Generated"
                                _ProceduresTable.Rows.Add(row)
                            End If

                            ' Add if there is an insert procedure
                            If _TablesBO.tbl_insertsproc Then
                                ' Same shape as the delete row; only the procedure name source
                                ' differs.
                                Dim row As DataRow
                                row = _ProceduresTable.NewRow()
                                row.Item("sp_pk") = 0
                                row.Item("sp_name") = _TablesBO.tbl_insertsprocname
                                row.Item("sp_desc") = "Automatically-Generated"
                                row.Item("sp_created") = _TablesBO.tbl_timestamp
                                row.Item("sp_autogenerated") = True
                                row.Item("sp_schema") = _TablesBO.tbl_schema
                                row.Item("sp_priority") = 100
                                row.Item("sp_Category") = "Auto-Generated"
                                _ProceduresTable.Rows.Add(row)
                            End If

                            ' Add if there is an update procedure
                            If _TablesBO.tbl_updatesproc Then
                                ' Same shape again, using the update procedure name; a table with
                                ' all three flags yields three rows.
                                Dim row As DataRow
                                row = _ProceduresTable.NewRow()
                                row.Item("sp_pk") = 0
                                row.Item("sp_name") = _TablesBO.tbl_updatesprocname
                                row.Item("sp_desc") = "Automatically-Generated"
                                row.Item("sp_created") = _TablesBO.tbl_timestamp
                                row.Item("sp_autogenerated") = True
                                row.Item("sp_schema") = _TablesBO.tbl_schema
                                row.Item("sp_priority") = 100
                                row.Item("sp_Category") = "Auto-Generated"
                                _ProceduresTable.Rows.Add(row)
                            End If

                    Loop While _TablesBO.MoveNext
                End If

                ' Add stored procedures for Table-Valued Functions
                Dim _AssembliesBO As New DBEAssembliesBO
                ' As with tables, assemblies are only loaded when no category filter is given.
                If Not byCategory Then
                    _AssembliesBO.FillByParentPrimaryKey(DatabasePK)
                End If
                ' Each missing assembly file raises one message, but the loop continues and the
                ' generator below still receives every assembly.
                For Each _Assembly As DBEAssembliesBO In _AssembliesBO.GetEnumerable
                    If Not IO.File.Exists(_Assembly.as_assemblypath) Then
                        MessageForm.ShowMessageByKey("DMTAssemblyNotFound", _Assembly.as_assemblypath)
                    End If
                Next
                Try
                    ' The generator's dictionary is keyed by assembly file name, which is why the
                    ' lookup below strips the folder with Path.GetFileName.
                    Dim clrSprocs As Dictionary(Of String, ClrAssemblyEnumerator.AssemblyInfo) = ClrSprocGenerator.GetClrSprocsFromAssemblies(_AssembliesBO)
                    For Each _assembly As DBEAssembliesBO In _AssembliesBO.GetEnumerable
                        If _assembly.as_createsps Then
                            ' If the file name has no entry, the indexer throws
                            ' KeyNotFoundException, control jumps to the Catch, and no more
                            ' assembly rows are added; rows already added remain.
                            Dim assemblyInfo As ClrAssemblyEnumerator.AssemblyInfo = clrSprocs(Path.GetFileName(_assembly.as_assemblypath))
                            For Each sprocName As String In assemblyInfo.Sprocs.Keys
                                Dim row As DataRow = _ProceduresTable.NewRow
                                ' Unlike table rows, assembly rows carry the database key and the
                                ' generated procedure body.
                                row.Item("sp_db_pk") = _assembly.as_db_pk
                                row.Item("sp_procedure") = assemblyInfo.Sprocs(sprocName)
                                row.Item("sp_schema") = _assembly.as_autosprocschema
                                row.Item("sp_name") = sprocName
                                row.Item("sp_priority") = 100
                                row.Item("sp_autogenerated") = True
                                row.Item("sp_Category") = "Auto-Generated"
                                row.Item("sp_desc") = "Automatically-Generated"
                                ' Used only to keep the grid sortable
                                row.Item("sp_created") = _assembly.as_created
                                _ProceduresTable.Rows.Add(row)
                            Next
                        End If
                    Next ' _assembly
                Catch ex As Exception
                    ' The exception is consumed after the message is shown, so the method goes on
                    ' to load the stored rows.
                    MessageForm.ShowMessageByKey("DMTAssemblyNotValid", _AssembliesBO.as_assemblypath)
                End Try
            End If

            ' Refilling this object discards whatever it held before; the empty copy was cloned
            ' earlier, so only the structure carried over.
            If byCategory Then
                GetAllByCategory(DatabasePK, categoryName)
            Else
                GetAll(DatabasePK)
            End If
            ' Copies each stored row column by column through Me.Item, since the copy has one more
            ' column than the source table.
            If MoveFirst() Then
                Do
                    Dim row As DataRow = _ProceduresTable.NewRow
                    For Each c As DataColumn In Me.CurrentDataTable.Columns
                        row(c.ColumnName) = Me.Item(c.ColumnName)
                    Next
                    ' Stored rows are flagged False, so sp_autogenerated alone separates them from
                    ' generated rows.
                    row("sp_autogenerated") = False
                    _ProceduresTable.Rows.Add(row)
                Loop While MoveNext()
            End If
            _ProceduresTable.DefaultView.Sort = "sp_Category, sp_priority, sp_name"
            ' Called with the ClearAndFillFromDefaultView option, so this object's data is
            ' replaced by the copy in the order of the sort set just above.
            CopyDataFrom(_ProceduresTable, BusinessCloneDataType.ClearAndFillFromDefaultView)
        End Sub

        ''' <summary>
        ''' Fills this table object with all Procedures with the given Category Name.
        ''' </summary>
        ''' <param name="DatabasePK">The database's Primary Key.</param>
        Public Overloads Sub GetAllByCategory(ByVal DatabasePK As Integer, ByVal categoryName As String)

            ' Filters by database and exact category. Under SQL's equality rules a NULL
            ' sp_Category never matches, so uncategorised rows cannot be loaded here.
            Dim _Select As New SqlCommand("SELECT * FROM DBEProcedures WHERE sp_db_pk= @databasePk AND sp_Category=@category ORDER BY sp_priority, sp_category, sp_name")
            _Select.Parameters.Add("@databasePk", SqlDbType.Int).Value = DatabasePK
            ' NVarChar matches the String type registered for sp_Category, unlike the VarChar used
            ' for the other text fields.
            _Select.Parameters.Add("@category", SqlDbType.NVarChar).Value = categoryName
            Me.FillDataTable(_Select)

        End Sub



#Region " GetAllByProfilePK "

    ''' <summary>
    ''' Fills this table object with all Procedures that match the ProfilePK and does not exclude by DbType.
    ''' </summary>
    ''' <param name="ProfilePK">The profile's Primary Key.</param>
    Public Overloads Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK

        ' Joins procedures to their database entry and that entry to its profile; the profile key
        ' is compared with db_dbe_pk and written into the SQL text, and the result is ordered by
        ' priority only.
        Me.FillDataTable("SELECT DBEProcedures.* FROM dbeprocedures,dbedatabases, dbeprofile WHERE sp_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = " & ProfilePK.ToString & " ORDER BY sp_priority")

    End Sub

#End Region

        ''' <summary>
        ''' Counts other rows in the given database that share ProcedureName, excluding the current
        ''' row's key so a record does not clash with itself; schema is not compared.
        ''' </summary>
        Function GetProcedureCount(ByVal DatabasePK As Integer, ByVal ProcedureName As String) As Integer

            Dim cmd As New SqlCommand
            Dim pk As Integer
            ' Ensure that there isn't another procedure
            ' with the name the user has entered
            If Me.Count = 0 Then
                ' With no rows loaded there is no current key, so -1 is used as the excluded key
                ' and every match is counted.
                pk = -1
            Else
                ' Example: editing row 7 named usp_Load in database 3 counts only rows in database
                ' 3 named usp_Load whose key is not 7.
                pk = Me.sp_pk
            End If

            cmd.CommandText = "SELECT Count(*) " & _
                              "FROM DBEProcedures " & _
                              "WHERE sp_pk != @sp_pk"

            With cmd
                .CommandText += " AND sp_name=@sp_name AND sp_db_pk=@sp_db_pk"
                .Parameters.Add(New SqlParameter("@sp_pk", SqlDbType.Int))
                .Parameters.Add(New SqlParameter("@sp_db_pk", SqlDbType.Int))
                .Parameters.Add(New SqlParameter("@sp_name", SqlDbType.VarChar))
                .Parameters("@sp_pk").Value = pk
                .Parameters("@sp_db_pk").Value = DatabasePK
                .Parameters("@sp_name").Value = ProcedureName
            End With

            ' Count(*) returns a single integer, which the base layer's ExecuteScalar hands back
            ' for CType to convert.
            Return CType(Me.ExecuteScalar(cmd), Integer)

        End Function

        Private Sub DBEProceduresBO_CheckRulesOnCurrentRow( _
           e As CheckRulesEventArgs) _
           Handles Me.CheckRulesOnCurrentRow

            ' Runs for each row that is checked; any count above zero means another procedure in
            ' the same database already has this name, even under a different schema.
            If GetProcedureCount(Me.sp_db_pk, Me.sp_name) > 0 Then

                ' The broken rule is attached to sp_name, so the message is tied to the name
                ' field.
                Me.AddBrokenRule(DBEProceduresBOFieldNames.sp_name, "A stored procedure with this name already exists in the database.")

            End If


        End Sub


        ''' <summary>
        ''' Fires when a new row is added, giving it a schema, pre-create text, timestamp and
        ''' priority before the user edits it.
        ''' </summary>
        Private Sub DBEProceduresBO_SetDefaultValues() Handles Me.SetDefaultValues

            ' 1024 is only the starting capacity; AppendLine ends each statement with the
            ' environment's newline.
            Dim precreate As New StringBuilder(1024)

            precreate.AppendLine("set ANSI_NULLS ON")
            precreate.AppendLine("set QUOTED_IDENTIFIER ON")


            ' Set default values when adding a new row
            Me.sp_schema = "dbo"
            Me.sp_precreate = precreate.ToString()
            Me.sp_created = DateTime.Now
            ' 10 places new stored rows ahead of generated rows, which use 100, when both share a
            ' category.
            Me.sp_priority = 10

        End Sub


    End Class

#End Region
