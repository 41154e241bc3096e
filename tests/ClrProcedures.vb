Namespace Microsoft.SqlServer.Server

    ''' <summary>
    ''' Marks a CLR stored procedure; the generator recognises the attribute by its name.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class SqlProcedureAttribute
        Inherits Attribute
    End Class

End Namespace

''' <summary>
''' A CLR stored procedure in this assembly, for the merged procedure list.
''' </summary>
Public Class OrderProcedures

    <Microsoft.SqlServer.Server.SqlProcedure>
    Public Shared Sub CloseOrder(ByVal OrderId As Integer, ByVal Reason As String)
    End Sub

    Public Shared Sub NotAProcedure()
    End Sub

End Class
