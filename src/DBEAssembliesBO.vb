' Loads assembly rows for a profile or for one database into the business object's table, ordered
' by rank; fills defaults for new rows; and on rule checks flags the path field when the file is
' missing or is not a CLR assembly.
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.IO
Partial Public Class DBEAssembliesBO
    Implements IProfile
    Public Sub GetAllByProfilePK(ByVal ProfilePK As Integer) Implements IProfile.GetAllByProfilePK
        ' Joins each assembly to its database and that database to the profile, so only assemblies
        ' of the profile's databases return, grouped by database and then by rank.
        FillDataTable("SELECT DBEAssemblies.* FROM dbeassemblies,dbedatabases, dbeprofile WHERE as_db_pk = DBEDatabases.db_pk AND dbedatabases.db_dbe_pk = dbeprofile.dbe_pk AND DBEDatabases.db_dbe_pk = " + ProfilePK.ToString + " ORDER BY as_db_pk, as_Rank")
    End Sub
    Public Sub GetAll(ByVal DatabasePK As Integer)
        ' Reads the assemblies of one database only, with the key passed as a parameter.
        Using cmd As New SqlClient.SqlCommand("SELECT * FROM DBEAssemblies WHERE as_db_pk=@db_pk ORDER BY as_Rank")
            cmd.Parameters.Add("@db_pk", System.Data.SqlDbType.Int).Value = DatabasePK
            FillDataTable(cmd)
        End Using
    End Sub

    ''' <summary>
    ''' Checks the current row's as_assemblypath; it is called only once the file is known to exist.
    ''' </summary>
    Private Function IsAssemblyValid() As Boolean
        Dim blnValid As Boolean = True
        Try
            ' Any exception from reading the assembly's name, whatever the cause, makes the path
            ' count as invalid. Reading the name leaves the assembly unloaded.
            AssemblyName.GetAssemblyName(as_assemblypath)
        Catch ex As Exception
            blnValid = False
        End Try
        Return blnValid

    End Function

    Private Sub DBEAssembliesBO_CheckRulesOnCurrentRow(ByVal e As StrataFrame.Business.CheckRulesEventArgs) Handles MyBase.CheckRulesOnCurrentRow
        ' When _SkipRulesCheck is set, neither path check runs and no rule is broken.
        If _SkipRulesCheck = False Then
            'Validate Assembly path
            If Not File.Exists(as_assemblypath) Then
                'No valid assembly found
                AddBrokenRule(DBEAssembliesBOFieldNames.as_assemblypath, "Assembly file not found at specified location.")
            Else
                ' Only reached for an existing file, so each failure gets exactly one of the two
                ' messages.
                If Not IsAssemblyValid() Then
                    AddBrokenRule(DBEAssembliesBOFieldNames.as_assemblypath, "Specified file is not a valid CLR assembly.")
                End If
            End If
        End If
    End Sub

    Private Sub DBEAssembliesBO_SetDefaultValues() Handles MyBase.SetDefaultValues
        ' New rows start at the Safe level, named after the assembly, with procedure creation on,
        ' under schema dbo.
        as_securitylevel = Microsoft.SqlServer.Management.Smo.AssemblySecurityLevel.Safe
        as_spnametype = DBEngine.SQL.AssemblyProcedureNameType.AssemblyName
        as_createsps = True
        as_created = DateTime.Now
        as_autosprocschema = "dbo"
    End Sub
End Class
