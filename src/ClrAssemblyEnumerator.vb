''' <summary>
''' What a CLR assembly registered with a database offers to it.
''' </summary>
Public Class ClrAssemblyEnumerator

    ''' <summary>
    ''' The CLR objects found in one assembly file.
    ''' </summary>
    Public Class AssemblyInfo

        Private _Sprocs As New Dictionary(Of String, String)

        ''' <summary>
        ''' The assembly's stored procedures: each procedure's name and the code that creates it.
        ''' </summary>
        Public ReadOnly Property Sprocs() As Dictionary(Of String, String)
            Get
                Return _Sprocs
            End Get
        End Property

    End Class

End Class
