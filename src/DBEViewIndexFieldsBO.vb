' Maps rows of the DBEViewIndexFields table onto typed properties of a business object. Each row
' names one column of a view index and its sort direction. The shared constructor builds the field
' metadata once: field lists, database types, lengths, enum mappings and property descriptors. The
' overriding properties return those same shared objects to every instance. Each typed property
' reads and writes the CurrentRow column of the same name, and the nested descriptor routes
' designer or binding access through those properties. InitializeComponent ties each row to a
' parent index record and marks the field name as required.
Option Strict On

Public Class DBEViewIndexFieldsBO
	Inherits BusinessLayer
	Implements VelmeNex.StrataFrame.Business.IProfile

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' The instance adds itself to the given container before initializing, so the container
	''' disposes it along with its other components.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New(ByVal Container As System.ComponentModel.IContainer)
		'Required for Windows.Forms Class Composition Designer support
		Container.Add(Me)

		InitializeComponent()
	End Sub

	''' <summary>
	''' One member per table column plus CUSTOM_FIELD, which has no column: it appears in
	''' _FieldEnums but not in the field list, type, length or descriptor tables.
	''' </summary>
	Public Enum DBEViewIndexFieldsBOFieldNames

		idf_pk
		idf_vidx_pk
		idf_fieldname
		idf_direction
		idf_timestamp
		CUSTOM_FIELD

	End Enum

#Region " Component Designer generated code "

	'Required by the Component Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  Do not modify it
	'using the code editor.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' Child components are released only on an explicit Dispose(True); the base class dispose
		' runs in both cases.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  Do not modify it
	'using the code editor.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Private Sub InitializeComponent()
		Dim BusinessParentRelationship1 As New BusinessParentRelationship
		Dim RequiredField1 As New RequiredField
		'
		'BusinessParentRelationship1
		'
		BusinessParentRelationship1.ForeignKeyField = New String() {"idf_vidx_pk"}
		BusinessParentRelationship1.ParentBusinessObjectType = "VelmeNex.StrataFrame.Business.DBEViewIndexesBO"
		BusinessParentRelationship1.ParentPrimaryKeyField = New String() {"vidx_pk"}
		Me.ParentRelationship = BusinessParentRelationship1
		'
		'RequiredField1
		'
		RequiredField1.FieldName = "idf_fieldname"
		RequiredField1.FieldType = System.Data.SqlDbType.Text
		Me.RequiredFields.AddRange(New VelmeNex.StrataFrame.Business.RequiredField() {RequiredField1})
		Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.None

	End Sub

	<System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Overrides Property RequiredFields() As RequiredFieldsCollection
		Get
			Return MyBase.RequiredFields
		End Get
		Set(ByVal value As RequiredFieldsCollection)
			MyBase.RequiredFields = value
		End Set
	End Property

	''' <summary>
	''' InitializeComponent sets this to match idf_vidx_pk against the parent index object's
	''' vidx_pk; the hidden serialization attribute keeps the designer from writing it out again.
	''' </summary>
	<System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Overrides Property ParentRelationship() As IBusinessParentRelationship
		Get
			Return MyBase.ParentRelationship
		End Get
		Set(ByVal value As IBusinessParentRelationship)
			MyBase.ParentRelationship = value
		End Set
	End Property
#End Region
	''' <summary>
	''' Shared single-element key array; PrimaryKeyFields returns this same array object to every
	''' instance and caller.
	''' </summary>
	Private Shared _PrimaryKeyFields() As String = New String() {"idf_pk"}

	Protected Overrides ReadOnly Property AllFieldNames() As String
		Get
			' Bracketed column list kept in the same order as CreateTableSchema and
			' _AllFieldsList.
			Return "[idf_pk],[idf_vidx_pk],[idf_fieldname],[idf_direction],[idf_timestamp]"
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
			Return "DBEViewIndexFields"
		End Get
	End Property

	Public Overrides ReadOnly Property TableSchema() As String
		Get
			Return "dbo"
		End Get
	End Property

	Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()
		' Column CLR types match the typed properties, except idf_direction, which is stored as
		' Int32 and only cast to the enum inside its property.
		Return New System.Data.DataColumn() {New System.Data.DataColumn("idf_pk", GetType(System.Int32)), New System.Data.DataColumn("idf_vidx_pk", GetType(System.Int32)), New System.Data.DataColumn("idf_fieldname", GetType(System.String)), New System.Data.DataColumn("idf_direction", GetType(System.Int32)), New System.Data.DataColumn("idf_timestamp", GetType(System.DateTime))}
	End Function

	''' <summary>
	''' The enum overloads let rule code name a column without a string literal; every overload
	''' passes its arguments straight to the base class.
	''' </summary>
	Protected Overloads Sub AddBrokenRule(ByVal Field As DBEViewIndexFieldsBOFieldNames, ByVal ErrorMessage As String)
		MyBase.AddBrokenRule(Field, ErrorMessage)
	End Sub

	Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
		MyBase.AddBrokenRule(FieldName, ErrorMessage)
	End Sub

	Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEViewIndexFieldsBOFieldNames, ByVal ErrorMessageKey As String)
		MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
	End Sub

	Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
		MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
	End Sub

#Region " Fields "

	''' <summary>
	''' Shared metadata, filled once by the shared constructor; the overriding properties below hand
	''' out these same shared instances rather than per-object copies.
	''' </summary>
	Private Shared _AllFieldsList As System.Collections.Generic.List(Of String)
	Private Shared _FieldDbTypes As System.Collections.Generic.Dictionary(Of String, System.Data.DbType)
	Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
	Private Shared _FieldLengths As System.Collections.Generic.Dictionary(Of String, Integer)
	Private Shared _FieldNativeDbTypes As System.Collections.Generic.Dictionary(Of String, Integer)
	''' <summary>
	''' Created empty in the shared constructor, so no column carries a permission key.
	''' </summary>
	Private Shared _FieldPermissionKeys As System.Collections.Generic.Dictionary(Of String, String)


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

	Public Overrides ReadOnly Property FieldPermissionKeys() As System.Collections.Generic.Dictionary(Of String, String)
		Get
			Return _FieldPermissionKeys
		End Get
	End Property

	<System.ComponentModel.Browsable(False), VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Primary Key"), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property idf_pk() As Integer
		Get
			' CInt casts the raw column value; a DBNull in the row makes the cast throw, so the
			' column must hold a value before this is read.
			Return CInt(CurrentRow("idf_pk"))
		End Get
		Set(ByVal Value As Integer)
			CurrentRow("idf_pk") = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False), VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Foreign Key"), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property idf_vidx_pk() As Integer
		Get
			Return CInt(CurrentRow("idf_vidx_pk"))
		End Get
		Set(ByVal Value As Integer)
			CurrentRow("idf_vidx_pk") = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False), VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Field Name"), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property idf_fieldname() As String
		Get
			' CStr on a DBNull column value throws as well, so an unsaved row needs idf_fieldname
			' set before it is read.
			Return CStr(CurrentRow("idf_fieldname"))
		End Get
		Set(ByVal Value As String)
			CurrentRow("idf_fieldname") = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False), VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Sort Direction"), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property idf_direction() As VelmeNex.StrataFrame.DBEngine.SQL.IndexOrder
		Get
			' The stored Int32 is cast to IndexOrder without range checking, so an integer that
			' names no IndexOrder member passes through unchanged.
			Return CType(CurrentRow("idf_direction"), VelmeNex.StrataFrame.DBEngine.SQL.IndexOrder)
		End Get
		Set(ByVal Value As VelmeNex.StrataFrame.DBEngine.SQL.IndexOrder)
			CurrentRow("idf_direction") = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(False), VelmeNex.StrataFrame.UI.Windows.Forms.BusinessFieldDisplayInEditor(), System.ComponentModel.Description("Time Stamp"), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property idf_timestamp() As System.DateTime
		Get
			Return CDate(CurrentRow("idf_timestamp"))
		End Get
		Set(ByVal Value As System.DateTime)
			CurrentRow("idf_timestamp") = Value
		End Set
	End Property

#End Region

#Region " Field Security Methods "

    ''' <summary>
    ''' Returns the enum whose members name this object's fields, CUSTOM_FIELD included.
    ''' </summary>
    Public Overrides Function GetFieldEnumType() As Type
        Return GetType(DBEViewIndexFieldsBOFieldNames)
    End Function

	Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
		' Building the args typed to this object's field enum is what lets OnCheckFieldSecurity
		' downcast them below.
		Return New CheckFieldSecurityEventArgs(Of DBEViewIndexFieldsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
	End Function

	''' <summary>
	''' Shadows the base event with a signature typed to the field enum; it is raised only from
	''' OnCheckFieldSecurity.
	''' </summary>
	Public Shadows Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEViewIndexFieldsBOFieldNames))

	Protected Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
		' The downcast assumes the args came from CreateNewFieldSecurityEventArgs; args of any
		' other type make CType throw InvalidCastException.
		RaiseEvent CheckFieldSecurity(Me, CType(e, CheckFieldSecurityEventArgs(Of DBEViewIndexFieldsBOFieldNames)))
	End Sub

#End Region


#Region " Field Property Descriptors "


	''' <summary>
	''' Property descriptor for a single column: GetValue and SetValue switch on the enum member and
	''' go through the typed properties, so their casts and CurrentRow access apply unchanged.
	''' </summary>
	Private Class FieldDescriptor
		Inherits FieldPropertyDescriptor(Of DBEViewIndexFieldsBOFieldNames)

		''' <summary>
		''' Shared across all descriptors, since every one of them describes the same business
		''' object type.
		''' </summary>
		Private Shared _ComponentType As System.Type = GetType(DBEViewIndexFieldsBO)

		Public Sub New(ByVal [field] As DBEViewIndexFieldsBOFieldNames, ByVal fieldType As Type)
			MyBase.New([field], fieldType)
		End Sub

		Public Overrides Function GetValue(ByVal component As Object) As Object
			Select Case Me.Field
				Case DBEViewIndexFieldsBOFieldNames.idf_pk
					Return CType(component, DBEViewIndexFieldsBO).idf_pk
				Case DBEViewIndexFieldsBOFieldNames.idf_vidx_pk
					Return CType(component, DBEViewIndexFieldsBO).idf_vidx_pk
				Case DBEViewIndexFieldsBOFieldNames.idf_fieldname
					Return CType(component, DBEViewIndexFieldsBO).idf_fieldname
				Case DBEViewIndexFieldsBOFieldNames.idf_direction
					Return CType(component, DBEViewIndexFieldsBO).idf_direction
				Case DBEViewIndexFieldsBOFieldNames.idf_timestamp
					Return CType(component, DBEViewIndexFieldsBO).idf_timestamp
				' Reached by CUSTOM_FIELD, the only enum member without a case here.
				Case Else
					Throw New BusinessLayerException("Field not supported.")
			End Select
		End Function

		Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
			Select Case Me.Field
				Case DBEViewIndexFieldsBOFieldNames.idf_pk
					' CInt converts the boxed value under VB rules, so for example a String "12"
					' becomes 12 and a non-numeric string throws.
					CType(component, DBEViewIndexFieldsBO).idf_pk = CInt(value)
				Case DBEViewIndexFieldsBOFieldNames.idf_vidx_pk
					CType(component, DBEViewIndexFieldsBO).idf_vidx_pk = CInt(value)
				Case DBEViewIndexFieldsBOFieldNames.idf_fieldname
					CType(component, DBEViewIndexFieldsBO).idf_fieldname = CStr(value)
				Case DBEViewIndexFieldsBOFieldNames.idf_direction
					' The value must be convertible to IndexOrder; a boxed Integer is converted to
					' the matching enum value.
					CType(component, DBEViewIndexFieldsBO).idf_direction = CType(value, VelmeNex.StrataFrame.DBEngine.SQL.IndexOrder)
				Case DBEViewIndexFieldsBOFieldNames.idf_timestamp
					CType(component, DBEViewIndexFieldsBO).idf_timestamp = CDate(value)
				' As in GetValue, CUSTOM_FIELD falls through to this exception.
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

	''' <summary>
	''' Shared by every instance, so it records whether any instance has already asked.
	''' </summary>
	Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
	Private Shared _PropertyDescriptors As PropertyDescriptorDictionary
	Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
		Get
			' The first read ever returns False and flips the flag; every later read, on any
			' instance, returns True. For example, if two objects each read it in turn, the first
			' sees False and the second sees True.
			Dim AreEvaluated As Boolean = _AreCustomDescriptorsEvaluated
			_AreCustomDescriptorsEvaluated = True
			Return AreEvaluated
		End Get
	End Property

	Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
		Get
			Return _PropertyDescriptors
		End Get
	End Property

    ''' <summary>
    ''' Runs once before the type is first used and fills every shared table; the numbers passed to
    ''' the constructors are only initial capacities, not limits.
    ''' </summary>
    Shared Sub New()
        _PropertyDescriptors = New PropertyDescriptorDictionary(10)

        ' Descriptor keys equal column names; idf_direction is described with its enum type even
        ' though its DbType below is Int32.
        _PropertyDescriptors.Add("idf_pk", New FieldDescriptor(DBEViewIndexFieldsBOFieldNames.idf_pk, GetType(Integer)))
        _PropertyDescriptors.Add("idf_vidx_pk", New FieldDescriptor(DBEViewIndexFieldsBOFieldNames.idf_vidx_pk, GetType(Integer)))
        _PropertyDescriptors.Add("idf_fieldname", New FieldDescriptor(DBEViewIndexFieldsBOFieldNames.idf_fieldname, GetType(String)))
        _PropertyDescriptors.Add("idf_direction", New FieldDescriptor(DBEViewIndexFieldsBOFieldNames.idf_direction, GetType(VelmeNex.StrataFrame.DBEngine.SQL.IndexOrder)))
        _PropertyDescriptors.Add("idf_timestamp", New FieldDescriptor(DBEViewIndexFieldsBOFieldNames.idf_timestamp, GetType(Date)))


        _AllFieldsList = New System.Collections.Generic.List(Of String)(5)
        _AllFieldsList.Add("idf_pk")
        _AllFieldsList.Add("idf_vidx_pk")
        _AllFieldsList.Add("idf_fieldname")
        _AllFieldsList.Add("idf_direction")
        _AllFieldsList.Add("idf_timestamp")

        _FieldDbTypes = New System.Collections.Generic.Dictionary(Of String, System.Data.DbType)(5)
        _FieldDbTypes.Add("idf_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("idf_vidx_pk", System.Data.DbType.Int32)
        _FieldDbTypes.Add("idf_fieldname", System.Data.DbType.AnsiString)
        _FieldDbTypes.Add("idf_direction", System.Data.DbType.Int32)
        _FieldDbTypes.Add("idf_timestamp", System.Data.DbType.DateTime)

        ' Six entries rather than five, because CUSTOM_FIELD is mapped here although it has no
        ' column.
        _FieldEnums = New VelmeNex.StrataFrame.Business.BusinessLayerFieldEnumDictionary(6)
        _FieldEnums.Add("idf_pk", DBEViewIndexFieldsBOFieldNames.idf_pk)
        _FieldEnums.Add("idf_vidx_pk", DBEViewIndexFieldsBOFieldNames.idf_vidx_pk)
        _FieldEnums.Add("idf_fieldname", DBEViewIndexFieldsBOFieldNames.idf_fieldname)
        _FieldEnums.Add("idf_direction", DBEViewIndexFieldsBOFieldNames.idf_direction)
        _FieldEnums.Add("idf_timestamp", DBEViewIndexFieldsBOFieldNames.idf_timestamp)
        _FieldEnums.Add("CUSTOM_FIELD", DBEViewIndexFieldsBOFieldNames.CUSTOM_FIELD)

        _FieldLengths = New System.Collections.Generic.Dictionary(Of String, Integer)(5)
        ' Fixed-size columns use their byte sizes, 4 for Int32 and 8 for DateTime, while the text
        ' field name is given 255.
        _FieldLengths.Add("idf_pk", 4)
        _FieldLengths.Add("idf_vidx_pk", 4)
        _FieldLengths.Add("idf_fieldname", 255)
        _FieldLengths.Add("idf_direction", 4)
        _FieldLengths.Add("idf_timestamp", 8)

        _FieldNativeDbTypes = New System.Collections.Generic.Dictionary(Of String, Integer)(5)
        _FieldNativeDbTypes.Add("idf_pk", 8)
        _FieldNativeDbTypes.Add("idf_vidx_pk", 8)
        _FieldNativeDbTypes.Add("idf_fieldname", 22)
        _FieldNativeDbTypes.Add("idf_direction", 8)
        _FieldNativeDbTypes.Add("idf_timestamp", 4)

        _FieldPermissionKeys = New System.Collections.Generic.Dictionary(Of String, String)(5)

    End Sub

    ''' <summary>
    ''' Loads every index-field row under one profile by chaining joins: index field to index
    ''' (idf_vidx_pk = vidx_pk), index to view, view to database, and database to profile. The
    ''' integer is appended as text, so ProfilePK 7 ends the filter with "dbe_pk = 7".
    ''' </summary>
    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements VelmeNex.StrataFrame.Business.IProfile.GetAllByProfilePK
        FillDataTable("SELECT DBEViewIndexFields.* FROM DBEViewIndexFields, DBEViewIndexes, DBEViews, DBEDatabases, DBEProfile " & _
         "WHERE idf_vidx_pk = vidx_pk AND vidx_vw_pk = vw_pk AND vw_db_pk = db_pk AND db_dbe_pk = dbe_pk AND dbe_pk = " & ProfilePK.ToString)

	End Sub


	Private Sub DBEViewIndexFieldsBO_CheckRulesOnCurrentRow(ByVal e As VelmeNex.StrataFrame.Business.CheckRulesEventArgs) Handles Me.CheckRulesOnCurrentRow


	End Sub

	''' <summary>
	''' New rows start with the current local time and an unspecified sort direction. idf_fieldname
	''' gets no default here, so it must be set to satisfy its required-field rule before saving.
	''' </summary>
	Private Sub DBEViewIndexFieldsBO_SetDefaultValues() Handles Me.SetDefaultValues

		idf_timestamp = Date.Now
		idf_direction = DBEngine.SQL.IndexOrder.NotSpecified

	End Sub

End Class
