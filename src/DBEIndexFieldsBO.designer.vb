Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Microsoft.VisualBasic
Imports VelmeNex.StrataFrame
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.UI.Windows.Forms

Public Class DBEIndexFieldsBO
	Inherits BusinessLayer
	Implements IProfile


#Region "Component Designer Generated Code"

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()

		'This call is required by the Component Designer.
		InitializeComponent()

	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New(ByVal Container As System.ComponentModel.IContainer)
		MyBase.New()

		'Required for Windows.Forms Class Composition Designer support
		Container.Add(Me)


		'This call is required by the Component Designer.
		InitializeComponent()

	End Sub

	'Component overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Private Sub InitializeComponent()
		Dim relInfo As New BusinessParentRelationship

		relInfo.ForeignKeyField = New String() {DBEIndexFieldsBO.DBEIndexFieldsBOFieldNames.idf_idx_pk.ToString}
		relInfo.ParentBusinessObjectType = GetType(DBEIndexesBO).ToString
		relInfo.ParentPrimaryKeyField = New String() {DBEIndexesBO.DBEIndexesBOFieldNames.idx_pk.ToString}

		Me.ParentRelationship = relInfo

		Me.UpdateConcurrencyType = VelmeNex.StrataFrame.Data.ConcurrencyTypeOptions.Unspecified
	End Sub

#End Region
	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides Property RequiredFields() As RequiredFieldsCollection
		Get
			Return MyBase.RequiredFields
		End Get
		Set(ByVal Value As RequiredFieldsCollection)
			MyBase.RequiredFields = Value
		End Set
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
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
			Return "[idf_pk],[idf_idx_pk],[idf_fieldpk],[idf_direction],[idf_timestamp]"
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
			Return "DBEIndexFields"
		End Get
	End Property

	Public Overrides ReadOnly Property TableSchema() As String
		Get
			Return "dbo"
		End Get
	End Property

	Protected Overrides Function CreateTableSchema() As System.Data.DataColumn()

		'	WARNING!!! MODIFICATIONS TO THIS CODE MAY CAUSE TROUBLE
		'	              WHEN UPGRADING FUTURE VERSIONS.

		'** TREEVIEW Branch("DesignerCode")
		'** TREEVIEW Leaf("Schema", "Code") Begin SchemaCode
		Return New DataColumn() {New DataColumn("idf_pk", GetType(Int32)), New DataColumn("idf_idx_pk", GetType(Int32)), New DataColumn("idf_fieldpk", GetType(Int32)), New DataColumn("idf_direction", GetType(Int32)), New DataColumn("idf_timestamp", GetType(DateTime))}
		'** TREEVIEW Leaf("Schema", "Code") End SchemaCode
	End Function

	Protected Overloads Sub AddBrokenRule(ByVal Field As DBEIndexFieldsBO.DBEIndexFieldsBOFieldNames, ByVal ErrorMessage As String)
		MyBase.AddBrokenRule(Field, ErrorMessage)
	End Sub

	'Overload added by CodeSmith Tool
	Protected Overloads Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
		MyBase.AddBrokenRule(FieldName, ErrorMessage)
	End Sub

	Protected Overloads Sub AddBrokenRuleByKey(ByVal Field As DBEIndexFieldsBO.DBEIndexFieldsBOFieldNames, ByVal ErrorMessageKey As String)
		MyBase.AddBrokenRuleByKey(Field, ErrorMessageKey)
	End Sub

	'Overload added by CodeSmith Tool
	Protected Overloads Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
		MyBase.AddBrokenRuleByKey(FieldName, ErrorMessageKey)
	End Sub

	Public Overrides ReadOnly Property AllFieldsList() As System.Collections.Generic.List(Of String)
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

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<BusinessFieldDisplayInEditor()> _
	<Description("Primary Key")> _
	Public Property idf_pk() As Int32
		Get
			Return CType(MyBase.CurrentRow("idf_pk"), Int32)
		End Get
		Set(ByVal Value As Int32)
			MyBase.CurrentRow("idf_pk") = Value
		End Set
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<BusinessFieldDisplayInEditor()> _
	<Description("Foreign Key")> _
	Public Property idf_idx_pk() As Int32
		Get
			Return CType(MyBase.CurrentRow("idf_idx_pk"), Int32)
		End Get
		Set(ByVal Value As Int32)
			MyBase.CurrentRow("idf_idx_pk") = Value
		End Set
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<BusinessFieldDisplayInEditor()> _
	<Description("Field Primary Key")> _
	Public Property idf_fieldpk() As Int32
		Get
			Return CType(MyBase.CurrentRow("idf_fieldpk"), Int32)
		End Get
		Set(ByVal Value As Int32)
			MyBase.CurrentRow("idf_fieldpk") = Value
		End Set
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<BusinessFieldDisplayInEditor()> _
	<Description("Sort Direction")> _
	Public Property idf_direction() As Int32
		Get
			Return CType(MyBase.CurrentRow("idf_direction"), Int32)
		End Get
		Set(ByVal Value As Int32)
			MyBase.CurrentRow("idf_direction") = Value
		End Set
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<BusinessFieldDisplayInEditor()> _
	<Description("Time Stamp")> _
	Public Property idf_timestamp() As DateTime
		Get
			Return CType(MyBase.CurrentRow("idf_timestamp"), DateTime)
		End Get
		Set(ByVal Value As DateTime)
			MyBase.CurrentRow("idf_timestamp") = Value
		End Set
	End Property


#Region "Class Types"

	Public Enum DBEIndexFieldsBOFieldNames
		idf_pk
		idf_idx_pk
		idf_fieldpk
		idf_direction
		idf_timestamp
		CUSTOM_FIELD
	End Enum

#End Region

	Public Overrides Function GetFieldEnumType() As System.Type
		Return GetType(DBEIndexFieldsBOFieldNames)
	End Function

#Region "Check Security and Permissions"

	Protected Overrides Function CreateNewFieldSecurityEventArgs(ByVal Field As System.Enum, ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As VelmeNex.StrataFrame.Security.PermissionInfo) As CheckFieldSecurityEventArgsBase
		Return New CheckFieldSecurityEventArgs(Of DBEIndexFieldsBOFieldNames)(Field, CustomField, PermissionKey, Perm)
	End Function

	Public Event CheckFieldSecurity(ByVal sender As Object, ByVal e As CheckFieldSecurityEventArgs(Of DBEIndexFieldsBOFieldNames))

	Protected Overloads Overrides Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
		RaiseEvent CheckFieldSecurity(Me, DirectCast(e, CheckFieldSecurityEventArgs(Of DBEIndexFieldsBOFieldNames)))
	End Sub

#End Region

#Region "Class Variables"

	Private Shared _PrimaryKeyFields As String() = {DBEIndexFieldsBO.DBEIndexFieldsBOFieldNames.idf_pk.ToString}
	Private Shared _AreCustomDescriptorsEvaluated As Boolean = False
	Private Shared _PropertyDescriptors As PropertyDescriptorDictionary = New PropertyDescriptorDictionary(10)
	Private Shared _AllFieldsList As List(Of String)
	Private Shared _FieldDbTypes As Dictionary(Of String, DbType)
	Private Shared _FieldEnums As BusinessLayerFieldEnumDictionary
	Private Shared _FieldLengths As Dictionary(Of String, Integer)
	Private Shared _FieldNativeDbTypes As Dictionary(Of String, Integer)
	Private Shared _FieldPermissionKeys As Dictionary(Of String, String)
	Private _SkipRulesCheck As Boolean = False

#End Region

#Region "Class Constructor"

	Shared Sub New()

		'!! TREEVIEW Leaf("Methods", "AddCustomDescriptors") Begin AddCustomDescriptors
		_PropertyDescriptors.Add(DBEIndexFieldsBOFieldNames.idf_pk.ToString, New FieldDescriptor(DBEIndexFieldsBOFieldNames.idf_pk, GetType(Int32)))
		_PropertyDescriptors.Add(DBEIndexFieldsBOFieldNames.idf_idx_pk.ToString, New FieldDescriptor(DBEIndexFieldsBOFieldNames.idf_idx_pk, GetType(Int32)))
		_PropertyDescriptors.Add(DBEIndexFieldsBOFieldNames.idf_fieldpk.ToString, New FieldDescriptor(DBEIndexFieldsBOFieldNames.idf_fieldpk, GetType(Int32)))
		_PropertyDescriptors.Add(DBEIndexFieldsBOFieldNames.idf_direction.ToString, New FieldDescriptor(DBEIndexFieldsBOFieldNames.idf_direction, GetType(Int32)))
		_PropertyDescriptors.Add(DBEIndexFieldsBOFieldNames.idf_timestamp.ToString, New FieldDescriptor(DBEIndexFieldsBOFieldNames.idf_timestamp, GetType(DateTime)))

		'!! TREEVIEW Leaf("Methods", "AddCustomDescriptors") End AddCustomDescriptors

		'!! TREEVIEW Leaf("Methods", "ClassConstructor") Begin ClassConstructorText
		_AllFieldsList = New List(Of String)(5)
		_AllFieldsList.Add(DBEIndexFieldsBOFieldNames.idf_pk.ToString)
		_AllFieldsList.Add(DBEIndexFieldsBOFieldNames.idf_idx_pk.ToString)
		_AllFieldsList.Add(DBEIndexFieldsBOFieldNames.idf_fieldpk.ToString)
		_AllFieldsList.Add(DBEIndexFieldsBOFieldNames.idf_direction.ToString)
		_AllFieldsList.Add(DBEIndexFieldsBOFieldNames.idf_timestamp.ToString)
		_FieldDbTypes = New Dictionary(Of String, DbType)(5)
		_FieldDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_pk.ToString, DbType.Int32)
		_FieldDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_idx_pk.ToString, DbType.Int32)
		_FieldDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_fieldpk.ToString, DbType.Int32)
		_FieldDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_direction.ToString, DbType.Int32)
		_FieldDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_timestamp.ToString, DbType.DateTime)
		_FieldEnums = New BusinessLayerFieldEnumDictionary(6)
		_FieldEnums.Add(DBEIndexFieldsBOFieldNames.idf_pk.ToString, DBEIndexFieldsBOFieldNames.idf_pk)
		_FieldEnums.Add(DBEIndexFieldsBOFieldNames.idf_idx_pk.ToString, DBEIndexFieldsBOFieldNames.idf_idx_pk)
		_FieldEnums.Add(DBEIndexFieldsBOFieldNames.idf_fieldpk.ToString, DBEIndexFieldsBOFieldNames.idf_fieldpk)
		_FieldEnums.Add(DBEIndexFieldsBOFieldNames.idf_direction.ToString, DBEIndexFieldsBOFieldNames.idf_direction)
		_FieldEnums.Add(DBEIndexFieldsBOFieldNames.idf_timestamp.ToString, DBEIndexFieldsBOFieldNames.idf_timestamp)
		_FieldEnums.Add(DBEIndexFieldsBOFieldNames.CUSTOM_FIELD.ToString, DBEIndexFieldsBOFieldNames.CUSTOM_FIELD)
		_FieldLengths = New Dictionary(Of String, Integer)(5)
		_FieldLengths.Add(DBEIndexFieldsBOFieldNames.idf_pk.ToString, 4)
		_FieldLengths.Add(DBEIndexFieldsBOFieldNames.idf_idx_pk.ToString, 4)
		_FieldLengths.Add(DBEIndexFieldsBOFieldNames.idf_fieldpk.ToString, 4)
		_FieldLengths.Add(DBEIndexFieldsBOFieldNames.idf_direction.ToString, 4)
		_FieldLengths.Add(DBEIndexFieldsBOFieldNames.idf_timestamp.ToString, 8)
		_FieldNativeDbTypes = New Dictionary(Of String, Integer)(5)
		_FieldNativeDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_pk.ToString, 8)
		_FieldNativeDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_idx_pk.ToString, 8)
		_FieldNativeDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_fieldpk.ToString, 8)
		_FieldNativeDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_direction.ToString, 8)
		_FieldNativeDbTypes.Add(DBEIndexFieldsBOFieldNames.idf_timestamp.ToString, 4)
		_FieldPermissionKeys = New Dictionary(Of String, String)(5)

		'!! TREEVIEW Leaf("Methods", "ClassConstructor") End ClassConstructorText

	End Sub

#End Region


#Region "Methods"

	Protected Overrides ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
		Get
			AreCustomDescriptorsEvaluated = _AreCustomDescriptorsEvaluated
			_AreCustomDescriptorsEvaluated = True
		End Get
	End Property

	Protected Overrides ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
		Get
			Return DBEIndexFieldsBO._PropertyDescriptors
		End Get
	End Property


	<DefaultValue(False)> _
	<Description("When True, all of the rules checking is ignored.  This is used when importing a database to prevent errors that may have been established outside of the meta-data engine.")> _
	<Category("StrataFrame: Framework")> _
	Public Property SkipRulesCheck() As Boolean
		Get
			Return _SkipRulesCheck
		End Get
		Set(ByVal Value As Boolean)
			_SkipRulesCheck = Value
		End Set
	End Property


	Public Sub GetAllByProfilePK(ByVal ProfilePK As Int32) Implements IProfile.GetAllByProfilePK
		'	WARNING!!! MODIFICATIONS TO THIS CODE MAY CAUSE TROUBLE
		'	              WHEN UPGRADING FUTURE VERSIONS.

		'** TREEVIEW Branch("MethodTypes")
		'** TREEVIEW Leaf("Methods", "Custom") Begin CustomMethodCode
		MyBase.FillDataTable("SELECT DBEIndexfields.* FROM DBEIndexFields, DBEIndexes, DBETables, DBEDatabases, DBEProfile WHERE idf_idx_pk = idx_pk AND idx_tbl_pk = tbl_pk AND tbl_db_pk = db_pk AND db_dbe_pk = dbe_pk AND dbe_pk = " + ProfilePK.ToString)
		'** TREEVIEW Leaf("Methods", "Custom") End CustomMethodCode
	End Sub


	Public Sub GetAll(ByVal IndexPK As Int32)

		'	WARNING!!! MODIFICATIONS TO THIS CODE MAY CAUSE TROUBLE
		'	              WHEN UPGRADING FUTURE VERSIONS.

		'** TREEVIEW Branch("MethodTypes")
		'** TREEVIEW Leaf("Methods", "GetAll") Begin GetAllMethodCode
		MyBase.FillDataTable("Select * FROM DBEIndexFields WHERE idf_idx_pk=" & IndexPK.ToString)
		'** TREEVIEW Leaf("Methods", "GetAll") End GetAllMethodCode
	End Sub


	Public Function DeleteAllFields(ByVal IndexPK As Int32) As Boolean

		'	WARNING!!! MODIFICATIONS TO THIS CODE MAY CAUSE TROUBLE
		'	              WHEN UPGRADING FUTURE VERSIONS.

		'** TREEVIEW Branch("MethodTypes")
		'** TREEVIEW Leaf("Methods", "Delete") Begin DeleteMethodCode

		'!! TREEVIEW Leaf("Methods", "Delete") Begin InitVariables

		Dim recordsDeleted As Int32

		'!! TREEVIEW Leaf("Methods", "Delete") End InitVariables

		'!! TREEVIEW Leaf("Methods", "Delete") Begin DeleteCode

		recordsDeleted = MyBase.ExecuteNonQuery("DELETE FROM DBEIndexFields WHERE idf_idx_pk=" & IndexPK.ToString)

		Return recordsDeleted > 0

		'!! TREEVIEW Leaf("Methods", "Delete") End DeleteCode
		'** TREEVIEW Leaf("Methods", "Delete") End DeleteMethodCode
	End Function


	Public Function GetIndexFieldCount(ByVal IndexFieldPK As Int32) As Integer

		'	WARNING!!! MODIFICATIONS TO THIS CODE MAY CAUSE TROUBLE
		'	              WHEN UPGRADING FUTURE VERSIONS.

		'** TREEVIEW Branch("MethodTypes")
		'** TREEVIEW Leaf("Methods", "Custom") Begin CustomMethodCode

		'!! TREEVIEW Leaf("Methods", "Custom") Begin InitVariables

		Dim cmd As New SqlClient.SqlCommand
		Dim currentPK As Integer

		'!! TREEVIEW Leaf("Methods", "Custom") End InitVariables

		'!! TREEVIEW Leaf("Methods", "Custom") Begin CustomCode
		If Me.Count = 0 Then
			currentPK = -1
		Else
			currentPK = idf_pk
		End If

		cmd.CommandText = "Select Count(*) From DBEIndexFields WHERE (idf_pk != @idf_pk) AND (idf_fieldpk=@idf_fieldpk)"
		cmd.Parameters.Add(New SqlClient.SqlParameter("@idf_pk", SqlDbType.Int))
		cmd.Parameters.Add(New SqlClient.SqlParameter("@idf_fieldpk", SqlDbType.Int))

		cmd.Parameters("@idf_pk").Value = currentPK
		cmd.Parameters("@idf_fieldpk").Value = IndexFieldPK

		Return CType(Me.ExecuteScalar(cmd), Integer)
		'!! TREEVIEW Leaf("Methods", "Custom") End CustomCode
		'** TREEVIEW Leaf("Methods", "Custom") End CustomMethodCode
	End Function

	'	WARNING!!! MODIFICATIONS TO THIS CODE MAY CAUSE TROUBLE
	'	              WHEN UPGRADING FUTURE VERSIONS.

	'** TREEVIEW Branch("MethodTypes")
	'** TREEVIEW Leaf("Methods", "CountByFieldPK") Begin CountByFieldPKMethodCode
	Public Function GetCountByFieldPK(ByVal IndexFieldPK As Int32) As Integer
		Return CType(MyBase.ExecuteScalar("SELECT COUNT(*) FROM DBEIndexFields WHERE idf_fieldpk = " & IndexFieldPK.ToString), Integer)
	End Function
	'** TREEVIEW Leaf("Methods", "CountByFieldPK") End CountByFieldPKMethodCode

#End Region


#Region "Business Rules"

	Private Sub DBEIndexFieldsBO_BusinessRulesChecked(ByVal e As VelmeNex.StrataFrame.Business.BusinessRulesCheckedEventArgs) Handles MyBase.BusinessRulesChecked
		e.IgnoreRulesAndForceSave = _SkipRulesCheck
	End Sub

	Private Sub DBEIndexFieldsBO_CheckRulesOnCurrentRow(ByVal e As VelmeNex.StrataFrame.Business.CheckRulesEventArgs) Handles MyBase.CheckRulesOnCurrentRow
		If Not _SkipRulesCheck Then
			If Me.idf_fieldpk = 0 Then
				AddBrokenRule(DBEIndexFieldsBO.DBEIndexFieldsBOFieldNames.idf_fieldpk.ToString, "At least one field must exist for each index.")
			End If
		End If
	End Sub

#End Region

#Region "Default Values"

	Private Sub DBEIndexFieldsBO_SetDefaultValues() Handles MyBase.SetDefaultValues
		idf_timestamp = Now
	End Sub

#End Region

#Region "Class FieldDescriptor"

	'	WARNING!!! MODIFICATIONS TO THIS CODE MAY CAUSE TROUBLE
	'	              WHEN UPGRADING FUTURE VERSIONS.

	'	ATTENTION!!! THE SECTION OF CODE MAY CONTAIN CUSTOM CODE THAT WILL NOT
	'	    BE OVERWRITTEN DURING UPGRADES. HOWEVER, IT SHOULD BE REVIEWED IF
	'	    PROBLEMS ARISE AFTER AN UPGRADE.

	'** TREEVIEW Branch("FieldDescriptor")
	Private Class FieldDescriptor
		Inherits FieldPropertyDescriptor(Of DBEIndexFieldsBOFieldNames)
		Private Shared _ComponentType As Type = GetType(DBEIndexFieldsBO)

		Public Sub New(ByVal [field] As DBEIndexFieldsBOFieldNames, ByVal fieldType As Type)
			MyBase.New([field], fieldType)
		End Sub


		Public Overloads Overrides Function GetValue(ByVal component As Object) As Object
			Select Case Field
				Case DBEIndexFieldsBOFieldNames.idf_pk
					Return CType(component, DBEIndexFieldsBO).idf_pk
				Case DBEIndexFieldsBOFieldNames.idf_idx_pk
					Return CType(component, DBEIndexFieldsBO).idf_idx_pk
				Case DBEIndexFieldsBOFieldNames.idf_fieldpk
					Return CType(component, DBEIndexFieldsBO).idf_fieldpk
				Case DBEIndexFieldsBOFieldNames.idf_direction
					Return CType(component, DBEIndexFieldsBO).idf_direction
				Case DBEIndexFieldsBOFieldNames.idf_timestamp
					Return CType(component, DBEIndexFieldsBO).idf_timestamp
				Case Else
					Throw New BusinessLayerException("Field not supported.")
			End Select
		End Function

		Public Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
			Select Case Field
				Case DBEIndexFieldsBOFieldNames.idf_pk
					CType(component, DBEIndexFieldsBO).idf_pk = CType(value, Int32)
				Case DBEIndexFieldsBOFieldNames.idf_idx_pk
					CType(component, DBEIndexFieldsBO).idf_idx_pk = CType(value, Int32)
				Case DBEIndexFieldsBOFieldNames.idf_fieldpk
					CType(component, DBEIndexFieldsBO).idf_fieldpk = CType(value, Int32)
				Case DBEIndexFieldsBOFieldNames.idf_direction
					CType(component, DBEIndexFieldsBO).idf_direction = CType(value, Int32)
				Case DBEIndexFieldsBOFieldNames.idf_timestamp
					CType(component, DBEIndexFieldsBO).idf_timestamp = CType(value, DateTime)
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
	'** TREEVIEW Leaf("FieldDescriptor", "Class") End Class

#End Region

End Class
