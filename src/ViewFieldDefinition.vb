' Parses one field reference taken from a view definition into a table name and a field name. When
' the reference has no qualifier, it looks up the table in the given database.
Option Strict On

Public Class ViewFieldDefinition

	Friend Sub New(ByVal FieldDefinitionInView As String, ByVal DatabasePK As Integer)
		' For example, "dbo.Orders.Total AS Amount" gives the table "dbo.Orders" and the field
		' "Amount". Input made only of dots leaves the array empty, so the indexing below throws.
		Dim splitDefinition() As String = FieldDefinitionInView.Split(New Char() {"."c}, StringSplitOptions.RemoveEmptyEntries)
		Dim splitAlias() As String

		If splitDefinition(splitDefinition.Length - 1).ToUpper.Contains(" AS ") Then
			splitAlias = splitDefinition(splitDefinition.Length - 1).Split(" "c)
			_FieldName = splitAlias(splitAlias.Length - 1).Trim
		Else
			If splitDefinition(splitDefinition.Length - 1).Trim.Equals("*", StringComparison.OrdinalIgnoreCase) Then
				_FieldName = "All Fields"
			Else
				_FieldName = splitDefinition(splitDefinition.Length - 1).Trim
			End If
		End If

		' An unqualified name is resolved by looking up the column in the database identified by
		' DatabasePK.
		If splitDefinition.Length <= 1 Then
			Dim DBE As New VelmeNex.StrataFrame.Business.DBEFieldsBO
			_TableName = DBE.GetTableNameByField(DatabasePK, _FieldName)
			DBE.Dispose()
		Else
			_TableName = ""
			For i As Integer = 0 To splitDefinition.Length - 2
				If _TableName.Length > 0 Then
					_TableName &= "."
				End If
				_TableName &= splitDefinition(i)
			Next
		End If

	End Sub

	Private _TableName As String
	Private _FieldName As String

	Public Property TableName() As String
		Get
			Return _TableName
		End Get
		Friend Set(ByVal Value As String)
			_TableName = Value
		End Set
	End Property

	Public Property FieldName() As String
		Get
			Return _FieldName
		End Get
		Friend Set(ByVal Value As String)
			_FieldName = Value
		End Set
	End Property

End Class
