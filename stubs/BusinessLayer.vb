' Stand-in for the framework's BusinessLayer base class. It is not the framework itself: it
' holds only the members the business objects use, and hands all data work to MariaDB through
' MySqlConnector, with the connection string from the environment variable DBE_CONNECTION_STRING.

Namespace VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' A business object over one table: it holds the rows read, checks the rules of added and
    ''' changed rows and saves them.
    ''' </summary>
    Public Class BusinessLayer
        Inherits Component

#Region " Events "

        Public Event CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs)
        Public Event BusinessRulesChecked(ByVal e As BusinessRulesCheckedEventArgs)
        Public Event SetDefaultValues()
        Public Event AfterSave(ByVal e As AfterSaveUndoEventArgs)

#End Region

#Region " Private Fields "

        Private ReadOnly _EventHandlers As New Dictionary(Of String, [Delegate])
        Private _RequiredFields As New RequiredFieldsCollection
        Private _ParentRelationship As IBusinessParentRelationship
        Private ReadOnly _BrokenRules As New List(Of BrokenRule)
        Private _CurrentDataTable As DataTable
        Private _CurrentRowIndex As Integer = -1
        Private _NextNewKey As Integer = -1

#End Region

#Region " Constructors "

        Public Sub New()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        End Sub

#End Region

#Region " Overridable Description "

        Public Overridable Property RequiredFields() As RequiredFieldsCollection
            Get
                Return _RequiredFields
            End Get
            Set(ByVal Value As RequiredFieldsCollection)
                _RequiredFields = Value
            End Set
        End Property

        Public Overridable Property ParentRelationship() As IBusinessParentRelationship
            Get
                Return _ParentRelationship
            End Get
            Set(ByVal Value As IBusinessParentRelationship)
                _ParentRelationship = Value
            End Set
        End Property

        Protected Overridable ReadOnly Property AllFieldNames() As String
            Get
                Return "*"
            End Get
        End Property

        Public Overridable ReadOnly Property Database() As String
            Get
                Return ""
            End Get
        End Property

        Public Overridable ReadOnly Property TableName() As String
            Get
                Return ""
            End Get
        End Property

        Public Overridable ReadOnly Property TableSchema() As String
            Get
                Return "dbo"
            End Get
        End Property

        Public Overridable ReadOnly Property PrimaryKeyFields() As String()
            Get
                Return New String() {}
            End Get
        End Property

        Protected Overridable Function CreateTableSchema() As DataColumn()
            Return New DataColumn() {}
        End Function

        Public Overridable ReadOnly Property AllFieldsList() As List(Of String)
            Get
                Return New List(Of String)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
            Get
                Return New Dictionary(Of String, DbType)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldEnums() As BusinessLayerFieldEnumDictionary
            Get
                Return New BusinessLayerFieldEnumDictionary(0)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
            Get
                Return New Dictionary(Of String, Integer)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
            Get
                Return New Dictionary(Of String, Integer)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldPermissionKeys() As Dictionary(Of String, String)
            Get
                Return New Dictionary(Of String, String)
            End Get
        End Property

        Public Overridable Function GetFieldEnumType() As Type
            Return Nothing
        End Function

        Protected Overridable Function CreateNewFieldSecurityEventArgs(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As PermissionInfo) As CheckFieldSecurityEventArgsBase
            Return Nothing
        End Function

        Protected Overridable Sub OnCheckFieldSecurity(ByVal e As CheckFieldSecurityEventArgsBase)
        End Sub

        Protected Overridable ReadOnly Property AreCustomDescriptorsEvaluated() As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overridable ReadOnly Property PropertyDescriptors() As PropertyDescriptorDictionary
            Get
                Return New PropertyDescriptorDictionary(0)
            End Get
        End Property

#End Region

#Region " Save Settings "

        Public Property InsertUsingStoredProcedure As Boolean
        Public Property UpdateUsingStoredProcedure As Boolean
        Public Property DeleteUsingStoredProcedure As Boolean
        Public Property RowVersionOrTimestampColumn As String = ""
        Public Property UpdateConcurrencyType As ConcurrencyTypeOptions

#End Region

#Region " Rows "

        ''' <summary>
        ''' The schema and table name that the object's SQL reads from.
        ''' </summary>
        Public ReadOnly Property TableNameAndSchema() As String
            Get
                Return TableSchema & "." & TableName
            End Get
        End Property

        ''' <summary>
        ''' The rows of the object; a new object holds the columns of CreateTableSchema.
        ''' </summary>
        Public ReadOnly Property CurrentDataTable() As DataTable
            Get
                If _CurrentDataTable Is Nothing Then
                    _CurrentDataTable = New DataTable(TableName)
                    _CurrentDataTable.Columns.AddRange(CreateTableSchema())
                End If
                Return _CurrentDataTable
            End Get
        End Property

        Public ReadOnly Property CurrentRow() As DataRow
            Get
                Return CurrentDataTable.Rows(_CurrentRowIndex)
            End Get
        End Property

        Public ReadOnly Property CurrentRowIndex() As Integer
            Get
                Return _CurrentRowIndex
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return CurrentDataTable.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal FieldName As String) As Object
            Get
                Return CurrentRow(FieldName)
            End Get
        End Property

        Public Function MoveFirst() As Boolean
            Return MoveAbsolute(0)
        End Function

        Public Function MoveNext() As Boolean
            Return MoveAbsolute(_CurrentRowIndex + 1)
        End Function

        ''' <summary>
        ''' Makes the row at the index current; False, with the position left alone, when no row
        ''' has that index.
        ''' </summary>
        Public Function MoveAbsolute(ByVal Index As Integer) As Boolean
            If Index < 0 OrElse Index >= Count Then Return False
            _CurrentRowIndex = Index
            Return True
        End Function

        ''' <summary>
        ''' Yields the object itself once for each row, with that row current; afterwards the row
        ''' that was current before is current again.
        ''' </summary>
        Public Iterator Function GetEnumerable() As IEnumerable(Of BusinessLayer)
            Dim savedIndex As Integer = _CurrentRowIndex
            Dim index As Integer = 0
            While MoveAbsolute(index)
                Yield Me
                index += 1
            End While
            MoveAbsolute(savedIndex)
        End Function

        ''' <summary>
        ''' Adds a row whose columns hold the empty value of their type and whose key holds a
        ''' temporary negative value, makes it current and raises SetDefaultValues.
        ''' </summary>
        Public Sub NewRow()
            Dim row As DataRow = CurrentDataTable.NewRow()
            For Each column As DataColumn In CurrentDataTable.Columns
                row(column) = EmptyValue(column.DataType)
            Next
            For Each keyField As String In PrimaryKeyFields
                row(keyField) = _NextNewKey
                _NextNewKey -= 1
            Next
            CurrentDataTable.Rows.Add(row)
            _CurrentRowIndex = CurrentDataTable.Rows.Count - 1
            RaiseEvent SetDefaultValues()
        End Sub

        Private Shared Function EmptyValue(ByVal DataType As Type) As Object
            If DataType Is GetType(String) Then Return ""
            If DataType Is GetType(Boolean) Then Return False
            If DataType Is GetType(DateTime) Then Return DateTime.Now
            If DataType.IsValueType Then Return Convert.ChangeType(0, DataType)
            Return DBNull.Value
        End Function

        ''' <summary>
        ''' Replaces the rows with those of the table, in its DefaultView order. CloneSchema takes
        ''' the table's columns; otherwise the object keeps its own and gains those it lacks.
        ''' </summary>
        Public Sub CopyDataFrom(ByVal Source As DataTable, ByVal CopyType As BusinessCloneDataType)
            If CopyType = BusinessCloneDataType.CloneSchema Then
                _CurrentDataTable = Source.Clone()
            Else
                CurrentDataTable.Rows.Clear()
                For Each column As DataColumn In Source.Columns
                    If Not CurrentDataTable.Columns.Contains(column.ColumnName) Then CurrentDataTable.Columns.Add(column.ColumnName, column.DataType)
                Next
            End If
            For Each view As DataRowView In Source.DefaultView
                Dim row As DataRow = CurrentDataTable.NewRow()
                For Each column As DataColumn In Source.Columns
                    row(column.ColumnName) = view(column.ColumnName)
                Next
                CurrentDataTable.Rows.Add(row)
            Next
            CurrentDataTable.AcceptChanges()
            _CurrentRowIndex = If(Count > 0, 0, -1)
        End Sub

#End Region

#Region " Data Access "

        Private Shared Function OpenConnection() As MySqlConnection
            Dim connection As New MySqlConnection(Environment.GetEnvironmentVariable("DBE_CONNECTION_STRING"))
            connection.Open()
            Return connection
        End Function

        ''' <summary>
        ''' Hands the command's text, type and parameters to MariaDB unchanged.
        ''' </summary>
        Private Shared Function ToServerCommand(ByVal Command As DbCommand, ByVal Connection As MySqlConnection) As MySqlCommand
            Dim serverCommand As New MySqlCommand(Command.CommandText, Connection)
            serverCommand.CommandType = Command.CommandType
            For Each parameter As DbParameter In Command.Parameters
                serverCommand.Parameters.AddWithValue(parameter.ParameterName, If(parameter.Value, DBNull.Value))
            Next
            Return serverCommand
        End Function

        Public Sub FillDataTable(ByVal CommandText As String)
            FillDataTable(New MySqlCommand(CommandText))
        End Sub

        Public Sub FillDataTable(ByVal Command As DbCommand)
            Using connection As MySqlConnection = OpenConnection(), serverCommand As MySqlCommand = ToServerCommand(Command, connection)
                Fill(serverCommand)
            End Using
        End Sub

        ''' <summary>
        ''' Replaces the rows, and the columns besides those of CreateTableSchema, with the result.
        ''' </summary>
        Private Sub Fill(ByVal Command As MySqlCommand)
            _CurrentDataTable = Nothing
            Load(Command, CurrentDataTable)
            _CurrentRowIndex = If(Count > 0, 0, -1)
        End Sub

        ''' <summary>
        ''' Adds the rows of the result to the table; a result column the table lacks is added to it.
        ''' </summary>
        Private Shared Sub Load(ByVal Command As MySqlCommand, ByVal Table As DataTable)
            Using reader As MySqlDataReader = Command.ExecuteReader()
                For i As Integer = 0 To reader.FieldCount - 1
                    If Not Table.Columns.Contains(reader.GetName(i)) Then
                        Table.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
                    End If
                Next
                While reader.Read()
                    Dim row As DataRow = Table.NewRow()
                    For i As Integer = 0 To reader.FieldCount - 1
                        row(reader.GetName(i)) = reader.GetValue(i)
                    Next
                    Table.Rows.Add(row)
                End While
            End Using
            Table.AcceptChanges()
        End Sub

        Public Sub FillByPrimaryKey(ByVal PrimaryKey As Integer)
            FillByField(PrimaryKeyFields(0), PrimaryKey)
        End Sub

        Public Sub FillByParentPrimaryKey(ByVal ParentPrimaryKey As Integer)
            FillByField(ParentRelationship.ForeignKeyField(0), ParentPrimaryKey)
        End Sub

        Private Sub FillByField(ByVal FieldName As String, ByVal Value As Integer)
            Using connection As MySqlConnection = OpenConnection(),
                  command As New MySqlCommand("SELECT * FROM " & TableNameAndSchema & " WHERE [" & FieldName & "] = @value", connection)
                command.Parameters.AddWithValue("@value", Value)
                Fill(command)
            End Using
        End Sub

        Public Function GetDataTable(ByVal CommandText As String) As DataTable
            Dim table As New DataTable()
            Using connection As MySqlConnection = OpenConnection(), command As New MySqlCommand(CommandText, connection)
                Load(command, table)
            End Using
            Return table
        End Function

        ''' <summary>
        ''' The first column of the first row, or Nothing when there is no row or it holds NULL.
        ''' </summary>
        Public Function ExecuteScalar(ByVal CommandText As String) As Object
            Return ExecuteScalar(New MySqlCommand(CommandText))
        End Function

        Public Function ExecuteScalar(ByVal Command As DbCommand) As Object
            Using connection As MySqlConnection = OpenConnection(), serverCommand As MySqlCommand = ToServerCommand(Command, connection)
                Dim value As Object = serverCommand.ExecuteScalar()
                If value Is DBNull.Value Then Return Nothing
                Return value
            End Using
        End Function

        ''' <summary>
        ''' Runs the statement and returns the number of rows it affected.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal CommandText As String) As Integer
            Return ExecuteNonQuery(New MySqlCommand(CommandText))
        End Function

        Public Function ExecuteNonQuery(ByVal Command As DbCommand) As Integer
            Using connection As MySqlConnection = OpenConnection(), serverCommand As MySqlCommand = ToServerCommand(Command, connection)
                Return serverCommand.ExecuteNonQuery()
            End Using
        End Function

#End Region

#Region " Rules "

        ''' <summary>
        ''' The rules broken in the last check, in the order they broke.
        ''' </summary>
        Public ReadOnly Property BrokenRules() As List(Of BrokenRule)
            Get
                Return _BrokenRules
            End Get
        End Property

        Protected Sub AddBrokenRule(ByVal Field As [Enum], ByVal ErrorMessage As String)
            AddBrokenRule(Field.ToString(), ErrorMessage)
        End Sub

        ''' <summary>
        ''' Records a broken rule on the field; the name is matched to its column without regard
        ''' to case.
        ''' </summary>
        Protected Sub AddBrokenRule(ByVal FieldName As String, ByVal ErrorMessage As String)
            If CurrentDataTable.Columns.Contains(FieldName) Then
                FieldName = CurrentDataTable.Columns(FieldName).ColumnName
            End If
            _BrokenRules.Add(New BrokenRule(FieldName, ErrorMessage))
        End Sub

        ''' <summary>
        ''' In this stub the key itself is recorded as the rule's message; the framework looks the
        ''' key up in its localized text instead.
        ''' </summary>
        Protected Sub AddBrokenRuleByKey(ByVal Field As [Enum], ByVal ErrorMessageKey As String)
            AddBrokenRule(Field.ToString(), ErrorMessageKey)
        End Sub

        Protected Sub AddBrokenRuleByKey(ByVal FieldName As String, ByVal ErrorMessageKey As String)
            AddBrokenRule(FieldName, ErrorMessageKey)
        End Sub

        ''' <summary>
        ''' Checks the current row; True when no rule broke.
        ''' </summary>
        Public Function CheckRulesOnRow() As Boolean
            _BrokenRules.Clear()
            CheckCurrentRow()
            Return _BrokenRules.Count = 0
        End Function

        Private Sub CheckCurrentRow()
            For Each field As RequiredField In RequiredFields
                Dim value As Object = CurrentRow(field.FieldName)
                If value Is DBNull.Value OrElse (TypeOf value Is String AndAlso CStr(value).Trim().Length = 0) OrElse
                   (TypeOf value IsNot String AndAlso TypeOf value IsNot Boolean AndAlso TypeOf value IsNot DateTime AndAlso value.Equals(Convert.ChangeType(0, value.GetType()))) Then
                    AddBrokenRule(field.FieldName, "This field is required.")
                End If
            Next
            RaiseEvent CheckRulesOnCurrentRow(New CheckRulesEventArgs())
        End Sub

#End Region

#Region " Save "

        ''' <summary>
        ''' Checks the rules of every added or changed row, then inserts, updates and deletes them.
        ''' Returns False, saving nothing, when a rule broke and the save was not forced.
        ''' </summary>
        Public Function Save() As Boolean
            _BrokenRules.Clear()
            Dim savedIndex As Integer = _CurrentRowIndex
            For index As Integer = 0 To Count - 1
                If CurrentDataTable.Rows(index).RowState = DataRowState.Added OrElse CurrentDataTable.Rows(index).RowState = DataRowState.Modified Then
                    _CurrentRowIndex = index
                    CheckCurrentRow()
                End If
            Next
            _CurrentRowIndex = savedIndex
            Dim checkedArgs As New BusinessRulesCheckedEventArgs()
            RaiseEvent BusinessRulesChecked(checkedArgs)
            If _BrokenRules.Count > 0 AndAlso Not checkedArgs.IgnoreRulesAndForceSave Then Return False

            Using connection As MySqlConnection = OpenConnection()
                For Each row As DataRow In CurrentDataTable.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Deleted)
                    Select Case row.RowState
                        Case DataRowState.Added
                            InsertRow(row, connection)
                        Case DataRowState.Modified
                            UpdateRow(row, connection)
                        Case DataRowState.Deleted
                            DeleteRow(row, connection)
                    End Select
                    row.AcceptChanges()
                Next
            End Using
            If _CurrentRowIndex >= Count Then _CurrentRowIndex = Count - 1
            RaiseEvent AfterSave(New AfterSaveUndoEventArgs())
            Return True
        End Function

        ''' <summary>
        ''' The stored columns of the row other than the key.
        ''' </summary>
        Private Function SavedFields() As List(Of String)
            Return AllFieldsList.FindAll(Function(f) Array.IndexOf(PrimaryKeyFields, f) < 0 AndAlso CurrentDataTable.Columns.Contains(f))
        End Function

        ''' <summary>
        ''' The stored procedure that saves rows of this table, named by the table and the action.
        ''' </summary>
        Private Function ProcedureCommand(ByVal Action As String, ByVal Fields As IEnumerable(Of String), ByVal Row As DataRow, ByVal Version As DataRowVersion, ByVal Connection As MySqlConnection) As MySqlCommand
            Dim command As New MySqlCommand(TableSchema & "." & TableName & "_" & Action, Connection)
            command.CommandType = CommandType.StoredProcedure
            For Each field As String In Fields
                command.Parameters.AddWithValue("@p_" & field, Row(field, Version))
            Next
            Return command
        End Function

        Private Sub InsertRow(ByVal Row As DataRow, ByVal Connection As MySqlConnection)
            Dim fields As List(Of String) = SavedFields()
            Dim command As MySqlCommand
            If InsertUsingStoredProcedure Then
                fields.Remove(RowVersionOrTimestampColumn)
                command = ProcedureCommand("Insert", fields, Row, DataRowVersion.Current, Connection)
            Else
                command = New MySqlCommand("INSERT INTO " & TableNameAndSchema & " ([" & String.Join("], [", fields) & "]) VALUES (@" & String.Join(", @", fields) & "); SELECT LAST_INSERT_ID()", Connection)
                For Each field As String In fields
                    command.Parameters.AddWithValue("@" & field, Row(field))
                Next
            End If
            Using command
                Using reader As MySqlDataReader = command.ExecuteReader()
                    ' The generated key, and for a procedure the row version, go back into the row.
                    If reader.Read() Then
                        Row(PrimaryKeyFields(0)) = reader.GetValue(0)
                        If reader.FieldCount > 1 Then Row(RowVersionOrTimestampColumn) = reader.GetValue(1)
                    End If
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Updates the row; with OptimisticRowVersion or OriginalValues a row changed since it was
        ''' read is not overwritten and the save fails.
        ''' </summary>
        Private Sub UpdateRow(ByVal Row As DataRow, ByVal Connection As MySqlConnection)
            Dim key As String = PrimaryKeyFields(0)
            Dim fields As List(Of String) = SavedFields()
            Dim saved As Boolean
            If UpdateUsingStoredProcedure Then
                Dim procedureFields As New List(Of String)(fields)
                procedureFields.Insert(0, key)
                Using command As MySqlCommand = ProcedureCommand("Update", procedureFields, Row, DataRowVersion.Current, Connection)
                    Dim version As Object = command.ExecuteScalar()
                    saved = version IsNot Nothing
                    If saved Then Row(RowVersionOrTimestampColumn) = version
                End Using
            Else
                Dim checkedFields As New List(Of String)
                If UpdateConcurrencyType = ConcurrencyTypeOptions.OriginalValues Then
                    checkedFields.AddRange(fields)
                ElseIf UpdateConcurrencyType = ConcurrencyTypeOptions.OptimisticRowVersion Then
                    checkedFields.Add(RowVersionOrTimestampColumn)
                    Row(RowVersionOrTimestampColumn) = CInt(Row(RowVersionOrTimestampColumn, DataRowVersion.Original)) + 1
                End If
                Dim sql As String = "UPDATE " & TableNameAndSchema & " SET " & String.Join(", ", fields.ConvertAll(Function(f) "[" & f & "] = @" & f)) &
                    " WHERE [" & key & "] = @original_" & key
                For Each field As String In checkedFields
                    sql &= " AND [" & field & "] <=> @original_" & field
                Next
                Using command As New MySqlCommand(sql, Connection)
                    For Each field As String In fields
                        command.Parameters.AddWithValue("@" & field, Row(field))
                    Next
                    command.Parameters.AddWithValue("@original_" & key, Row(key, DataRowVersion.Original))
                    For Each field As String In checkedFields
                        command.Parameters.AddWithValue("@original_" & field, Row(field, DataRowVersion.Original))
                    Next
                    saved = command.ExecuteNonQuery() > 0 OrElse checkedFields.Count = 0
                End Using
            End If
            If Not saved Then
                Throw New BusinessLayerException("The row was changed by another user since it was read; it was not saved.")
            End If
        End Sub

        Private Sub DeleteRow(ByVal Row As DataRow, ByVal Connection As MySqlConnection)
            Dim key As String = PrimaryKeyFields(0)
            Dim command As MySqlCommand
            If DeleteUsingStoredProcedure Then
                command = ProcedureCommand("Delete", New String() {key}, Row, DataRowVersion.Original, Connection)
            Else
                command = New MySqlCommand("DELETE FROM " & TableNameAndSchema & " WHERE [" & key & "] = @" & key, Connection)
                command.Parameters.AddWithValue("@" & key, Row(key, DataRowVersion.Original))
            End If
            Using command
                command.ExecuteNonQuery()
            End Using
        End Sub

#End Region

#Region " Event Handlers "

        ''' <summary>
        ''' Handlers of the derived objects' own events, stored under the event's name.
        ''' </summary>
        Protected Sub AddEventHandler(ByVal EventName As String, ByVal Handler As [Delegate])
            Dim current As [Delegate] = Nothing
            _EventHandlers.TryGetValue(EventName, current)
            _EventHandlers(EventName) = [Delegate].Combine(current, Handler)
        End Sub

        Protected Sub RemoveEventHandler(ByVal EventName As String, ByVal Handler As [Delegate])
            Dim current As [Delegate] = Nothing
            If _EventHandlers.TryGetValue(EventName, current) Then
                _EventHandlers(EventName) = [Delegate].Remove(current, Handler)
            End If
        End Sub

        Protected Function GetEventHandler(ByVal EventName As String) As [Delegate]
            Dim current As [Delegate] = Nothing
            _EventHandlers.TryGetValue(EventName, current)
            Return current
        End Function

#End Region

    End Class

End Namespace
