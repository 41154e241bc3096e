''' <summary>
''' Builds the stored procedures that bind the CLR stored procedures of registered assemblies.
''' </summary>
Public Class ClrSprocGenerator

    ''' <summary>
    ''' SQL types of the .NET and SqlTypes parameter types, by type name.
    ''' </summary>
    Private Shared _SqlTypes As New Dictionary(Of String, String) From {
        {"Int32", "int"}, {"SqlInt32", "int"}, {"Int64", "bigint"}, {"SqlInt64", "bigint"},
        {"Int16", "smallint"}, {"SqlInt16", "smallint"}, {"Byte", "tinyint"}, {"SqlByte", "tinyint"},
        {"Boolean", "bit"}, {"SqlBoolean", "bit"}, {"Double", "float"}, {"SqlDouble", "float"},
        {"Single", "real"}, {"SqlSingle", "real"}, {"Decimal", "decimal(18, 0)"}, {"SqlDecimal", "decimal(18, 0)"},
        {"DateTime", "datetime"}, {"SqlDateTime", "datetime"}, {"Guid", "uniqueidentifier"}, {"SqlGuid", "uniqueidentifier"},
        {"String", "nvarchar(4000)"}, {"SqlString", "nvarchar(4000)"}, {"Byte[]", "varbinary(max)"}, {"SqlBinary", "varbinary(max)"}}

    ''' <summary>
    ''' Reads the file of every assembly row and finds its CLR stored procedures: the public shared
    ''' methods that carry the SqlProcedure attribute. The result is keyed by the file's name.
    ''' </summary>
    Public Shared Function GetClrSprocsFromAssemblies(ByVal Assemblies As DBEAssembliesBO) As Dictionary(Of String, ClrAssemblyEnumerator.AssemblyInfo)
        Dim result As New Dictionary(Of String, ClrAssemblyEnumerator.AssemblyInfo)
        For Each row As DBEAssembliesBO In Assemblies.GetEnumerable
            ' The file is read into a context of its own that is unloaded afterwards, so that no
            ' assembly stays loaded in the process.
            Dim context As New Runtime.Loader.AssemblyLoadContext(Nothing, True)
            Try
                Dim loaded As Reflection.Assembly = context.LoadFromAssemblyPath(row.as_assemblypath)
                Dim assemblyName As String = loaded.GetName().Name
                Dim info As New ClrAssemblyEnumerator.AssemblyInfo
                For Each t As Type In loaded.GetTypes()
                    For Each method As Reflection.MethodInfo In t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.DeclaredOnly)
                        If method.GetCustomAttributesData().Any(Function(a) a.AttributeType.Name = "SqlProcedureAttribute") Then
                            ' AssemblyName, the only naming rule, joins the assembly's name to the method's.
                            Dim sprocName As String = assemblyName & "_" & method.Name
                            info.Sprocs(sprocName) = GetSprocCode(row.as_autosprocschema, sprocName, assemblyName, t, method)
                        End If
                    Next
                Next
                result(IO.Path.GetFileName(row.as_assemblypath)) = info
            Finally
                context.Unload()
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' The code that creates the procedure: its parameters with their SQL types, then the
    ''' external name of the method it binds.
    ''' </summary>
    Private Shared Function GetSprocCode(ByVal Schema As String, ByVal SprocName As String, ByVal AssemblyName As String, ByVal ClassType As Type, ByVal Method As Reflection.MethodInfo) As String
        Dim parameters As New List(Of String)
        For Each parameter As Reflection.ParameterInfo In Method.GetParameters()
            Dim parameterType As Type = If(parameter.ParameterType.IsByRef, parameter.ParameterType.GetElementType(), parameter.ParameterType)
            parameters.Add("    @" & parameter.Name & " " & _SqlTypes(parameterType.Name) & If(parameter.ParameterType.IsByRef, " OUTPUT", ""))
        Next
        Return "CREATE PROCEDURE [" & Schema & "].[" & SprocName & "]" & vbCrLf &
            If(parameters.Count > 0, String.Join("," & vbCrLf, parameters) & vbCrLf, "") &
            "AS EXTERNAL NAME [" & AssemblyName & "].[" & ClassType.FullName & "].[" & Method.Name & "]"
    End Function

End Class
