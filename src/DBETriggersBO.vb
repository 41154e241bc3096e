' Holds the business rules and data loading for trigger rows that belong to database tables.
' AddHandlers attaches a trigger-name uniqueness check and default-value setup to the base class
' events. The uniqueness check asks the database for other triggers with the same name. The fill
' methods load rows through parameterized commands, either by table key or by profile key.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text

Partial Class DBETriggersBO

#Region " Public methods "
#Region " New methods "

    ''' <summary>
    ''' The constructor below calls this, so a deserialized instance also checks rules and sets
    ''' defaults on new rows.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler CheckRulesOnCurrentRow, AddressOf DBETriggersBO_CheckRulesOnCurrentRow
        AddHandler SetDefaultValues, AddressOf DBETriggersBO_SetDefaultValues
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    ''' <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo" /> object containing the information required to deserialize the class.</param>
    ''' <param name="context">The <see cref="T:System.Runtime.Serialization.StreamingContext" /> structure containing the source and destination of the serialized stream associated with the class.</param>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandlers()
    End Sub

#End Region

#End Region 'Public methods end region

#Region " Protected methods "

    Private Sub DBETriggersBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs)
        ' Count is converted to Boolean, so the database query runs only when at least one row is
        ' held.
        If Count AndAlso Not IsUniqueTriggerName() Then
            AddBrokenRule(DBETriggersBO.DBETriggersBOFieldNames.tr_Name, "The trigger name is already in use within this database.")
        End If
    End Sub

    ''' <summary>
    ''' A new row gets a prelude of session settings, a skeleton trigger body and the current local
    ''' time as its creation time.
    ''' </summary>
    Private Sub DBETriggersBO_SetDefaultValues()
        ' Pre create
        Dim sb As StringBuilder = New StringBuilder(1024)
        sb.AppendLine("set ANSI_NULLS ON")
        sb.AppendLine("set QUOTED_IDENTIFIER ON")
        tr_PreCreate = sb.ToString()

        ' Procedure Code
        sb = New StringBuilder(1024)
        ' The body starts at the firing clause and holds no CREATE header.
        sb.AppendLine("AFTER INSERT,DELETE,UPDATE")
        sb.AppendLine("AS")
        sb.AppendLine("BEGIN")
        sb.AppendLine("")
        sb.AppendLine("    -- Prevent the result count from interfering")
        sb.AppendLine("    SET NOCOUNT ON;")
        sb.AppendLine("")
        sb.AppendLine("    -- Add trigger logic here")
        sb.AppendLine("")
        sb.AppendLine("END")
        tr_ProcedureCode = sb.ToString()

        ' creation time
        tr_CreatedAt = Date.Now

    End Sub

#Region " Private Methods "

    ''' <summary>
    ''' The query counts triggers that have the same name and sit in the same database as the row's
    ''' table, leaving out the row itself by its primary key. A count of 0 returns True, and a count
    ''' of 2 returns False.
    ''' </summary>
    Private Function IsUniqueTriggerName() As Boolean
        Dim sql As String
        sql = _
            "SELECT COUNT(*) " & _
            "FROM DBETriggers, DBETables, DBEDatabases " & _
            "WHERE " & _
                "tr_tbl_pk = tbl_pk " & _
                "AND tbl_db_pk = db_pk " & _
                "AND tr_pk != @primaryKey " & _
                "AND tr_Name = @TriggerName " & _
                "AND db_pk = (SELECT tbl_db_pk FROM DBETables WHERE tbl_pk = @tablePk)"

        Dim cmd As New SqlCommand(sql)
        cmd.Parameters.AddWithValue("@primaryKey", tr_pk).SqlDbType = SqlDbType.Int
        cmd.Parameters.AddWithValue("@TriggerName", tr_Name).SqlDbType = SqlDbType.VarChar
        cmd.Parameters.AddWithValue("@tablePk", tr_tbl_pk).SqlDbType = SqlDbType.Int
        Return CType(ExecuteScalar(cmd), Integer) = 0
    End Function

#End Region

#Region " Fill Methods "

    Public Sub FillAll(ByVal tablePk As Integer)
        ' This returns the triggers of one table, sorted by trigger name.
        Dim cmd As New SqlClient.SqlCommand("SELECT * FROM DBETriggers WHERE tr_tbl_pk = @tablePk ORDER BY tr_name")
        cmd.Parameters.AddWithValue("@tablePk", tablePk).SqlDbType = SqlDbType.Int
        FillDataTable(cmd)
    End Sub

    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK

        ' The joins go from trigger to table to database, and keep only the triggers whose
        ' database's db_dbe_pk equals the given profile key.
        Dim cmd As New SqlClient.SqlCommand("SELECT DBETriggers.* FROM DBETriggers, DBETables, DBEDatabases, DBEProfile " & _
                                            "WHERE " & _
                                                "tr_tbl_pk = dbetables.tbl_pk AND " & _
                                                "tbl_db_pk = DBEDatabases.db_pk AND " & _
                                                "dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND " & _
                                                "DBEDatabases.db_dbe_pk = @profilePk")
        cmd.Parameters.AddWithValue("@profilePk", ProfilePK).SqlDbType = SqlDbType.Int

        FillDataTable(cmd)
    End Sub

#End Region

#End Region 'Protected methods end region

End Class
