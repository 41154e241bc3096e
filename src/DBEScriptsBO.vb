' Loads the script rows that belong to one profile, sorted by type and then priority, and gives
' each new row default values. Every constructor runs InitializeComponent and then attaches the
' rule-check and default-value handlers.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.Security
Imports VelmeNex.StrataFrame.UI.Windows.Forms


Partial Public Class DBEScriptsBO

#Region "Constructors"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        AddHandlers()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Container.Add(Me)
        InitializeComponent()
        AddHandlers()
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        InitializeComponent()
        AddHandlers()
    End Sub

    ''' <summary>
    ''' Every constructor calls this, so each instance reacts to both events.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler CheckRulesOnCurrentRow, AddressOf DBEScriptsBO_CheckRulesOnCurrentRow
        AddHandler SetDefaultValues, AddressOf DBEScriptsBO_SetDefaultValues
    End Sub

    Private Sub DBEScriptsBO_CheckRulesOnCurrentRow(ByVal e As CheckRulesEventArgs)

    End Sub
#End Region

    ''' <summary>
    ''' A new row is stamped with the local clock time and starts as a pre-profile script with
    ''' priority 1.
    ''' </summary>
    Private Sub DBEScriptsBO_SetDefaultValues()
        Me.sc_CreatedAt = DateTime.Now()
        Me.sc_Type = ScriptType.PreProfileScript
        Me.sc_Priority = 1
    End Sub


    Public Sub FillAllByProfile(ByVal profilePk As Integer)
        ' Rows are grouped by sc_Type and then sorted by priority within each group, so priorities
        ' 2 and 1 come back as 1, 2.
        Dim Cmd As New SqlCommand("SELECT * FROM DBEScripts WHERE sc_dbe_pk = @dbe_pk ORDER BY sc_Type, sc_Priority")
        Cmd.Parameters.Add("@dbe_pk", SqlDbType.Int).Value = profilePk
        Me.FillDataTable(Cmd)
    End Sub

    ''' <summary>
    ''' Interface callers get the same ordered fill as FillAllByProfile.
    ''' </summary>
    Public Sub GetAllByProfilePK(ByVal profilePk As Integer) Implements IProfile.GetAllByProfilePK
        Me.FillAllByProfile(profilePk)
    End Sub

End Class
