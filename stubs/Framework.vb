' Stand-in for the framework's enums and attributes that the business objects name. It is not
' the framework itself: it holds only the members the business objects use.

Namespace VelmeNex.StrataFrame.Data

    ''' <summary>
    ''' How an update guards against a row that was changed since it was read. OptimisticRowVersion
    ''' compares the row version column and OriginalValues compares every field; the other values
    ''' save without a check.
    ''' </summary>
    Public Enum ConcurrencyTypeOptions
        None = 0
        Overwrite = 1
        OriginalValues = 2
        OptimisticAllFields = 3
        OptimisticRowVersion = 4
        TimeStamp = 5
        VersioningInteger = 6
        BypassConcurrencyChecks = 7
        Disabled = 8
        Unspecified = 9
        [Default] = 10
    End Enum

    ''' <summary>
    ''' The compression of a deployment package. -1 is the unset value the profiles store.
    ''' </summary>
    Public Enum CompressionType
        None = 0
    End Enum

End Namespace

Namespace VelmeNex.StrataFrame.Security

    ''' <summary>
    ''' The permission that field security resolves for a field.
    ''' </summary>
    Public Class PermissionInfo
    End Class

End Namespace

Namespace VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Marks a property as a field that the framework's editors show.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class BusinessFieldDisplayInEditorAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace VelmeNex.StrataFrame.Tools

    ''' <summary>
    ''' The text shown for an enum member.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field)>
    Public Class EnumDisplayValueAttribute
        Inherits Attribute

        Private ReadOnly _DisplayValue As String

        Public Sub New(ByVal DisplayValue As String)
            _DisplayValue = DisplayValue
        End Sub

        Public ReadOnly Property DisplayValue() As String
            Get
                Return _DisplayValue
            End Get
        End Property
    End Class

End Namespace

Namespace VelmeNex.StrataFrame.Messaging

    ''' <summary>
    ''' The framework's message dialog. With no window to show, the message key and its arguments
    ''' are written to standard error.
    ''' </summary>
    Public NotInheritable Class MessageForm

        Public Shared Sub ShowMessageByKey(ByVal Key As String, ByVal ParamArray Arguments() As Object)
            Console.Error.WriteLine(Key & ": " & String.Join(", ", Arguments))
        End Sub

    End Class

End Namespace

Namespace VelmeNex.StrataFrame.DBEngine.SQL

    Public Enum IndexOrder
        NotSpecified = 0
    End Enum

    Public Enum AssemblyProcedureNameType
        AssemblyName = 0
    End Enum

    Public Enum DBEHistoryType
        Change = 1
    End Enum

    Public Enum DBEDeploymentMergeType
        NoAction = 0
    End Enum

    ''' <summary>
    ''' How many levels of child tables a deployment package follows. All is a level count deep
    ''' enough for any real tree that still ends when relationships form a cycle.
    ''' </summary>
    Public Enum DBEDeploymentChildrenLevels
        All = 100
    End Enum

    ''' <summary>
    ''' Where a deployment package reads its data. The value 1 is a server source.
    ''' </summary>
    Public Enum DBEDeploymentDataImportType
        XMLFile = 2
    End Enum

    ''' <summary>
    ''' The kinds of object that the metadata database stores.
    ''' </summary>
    Public Enum DBEObjectType
        Profile = 1
        Database = 2
        FileGroup = 3
        DataFile = 4
        Table = 5
        Field = 6
        Index = 7
        IndexField = 8
        Relationship = 9
        StoredProcedure = 10
        UserDefinedFunction = 11
        View = 12
        ViewIndex = 13
        ViewIndexField = 14
        Trigger = 15
        Assembly = 16
        Script = 17
        DeploymentData = 18
    End Enum

End Namespace
