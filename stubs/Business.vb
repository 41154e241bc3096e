' Stand-in for the framework's companion types of BusinessLayer. It is not the framework
' itself: it holds only the members the business objects use.

Namespace VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' A field that must hold a value before a row is saved.
    ''' </summary>
    Public Class RequiredField
        Public Property FieldName As String
        Public Property FieldType As SqlDbType
    End Class

    Public Class RequiredFieldsCollection
        Inherits List(Of RequiredField)
    End Class

    ''' <summary>
    ''' Ties a business object to its parent through its foreign key fields.
    ''' </summary>
    Public Interface IBusinessParentRelationship
        Property ForeignKeyField As String()
        Property ParentBusinessObjectType As String
        Property ParentPrimaryKeyField As String()
    End Interface

    Public Class BusinessParentRelationship
        Implements IBusinessParentRelationship
        Public Property ForeignKeyField As String() Implements IBusinessParentRelationship.ForeignKeyField
        Public Property ParentBusinessObjectType As String Implements IBusinessParentRelationship.ParentBusinessObjectType
        Public Property ParentPrimaryKeyField As String() Implements IBusinessParentRelationship.ParentPrimaryKeyField
    End Class

    ''' <summary>
    ''' A rule that a row broke: the field it names and its message.
    ''' </summary>
    Public Class BrokenRule
        Public Sub New(ByVal FieldName As String, ByVal Message As String)
            Me.FieldName = FieldName
            Me.Message = Message
        End Sub
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property Message As String
    End Class

    Public Class CheckRulesEventArgs
        Inherits EventArgs
    End Class

    Public Class BusinessRulesCheckedEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Set to True to save the rows although rules are broken.
        ''' </summary>
        Public Property IgnoreRulesAndForceSave As Boolean
    End Class

    Public Class AfterSaveUndoEventArgs
        Inherits EventArgs
    End Class

    Public Class BusinessLayerException
        Inherits Exception
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    ''' <summary>
    ''' How CopyDataFrom takes the rows of a table: both modes copy the source's rows in its
    ''' DefaultView order; CloneSchema also takes the source's columns in place of the object's own.
    ''' </summary>
    Public Enum BusinessCloneDataType
        ClearAndFillFromDefaultView = 0
        CloneSchema = 1
    End Enum

    ''' <summary>
    ''' Describes one field of a business object to data binding.
    ''' </summary>
    Public MustInherit Class FieldPropertyDescriptor
        Inherits PropertyDescriptor

        Private ReadOnly _FieldType As Type

        Protected Sub New(ByVal Name As String, ByVal FieldType As Type)
            MyBase.New(Name, Nothing)
            _FieldType = FieldType
        End Sub

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return _FieldType
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public MustInherit Class FieldPropertyDescriptor(Of T)
        Inherits FieldPropertyDescriptor

        Private ReadOnly _Field As T

        Protected Sub New(ByVal Field As T, ByVal FieldType As Type)
            MyBase.New(Field.ToString(), FieldType)
            _Field = Field
        End Sub

        Public ReadOnly Property Field As T
            Get
                Return _Field
            End Get
        End Property
    End Class

    Public Class PropertyDescriptorDictionary
        Inherits Dictionary(Of String, FieldPropertyDescriptor)
        Public Sub New(ByVal Capacity As Integer)
            MyBase.New(Capacity)
        End Sub
    End Class

    Public Class BusinessLayerFieldEnumDictionary
        Inherits Dictionary(Of String, [Enum])
        Public Sub New(ByVal Capacity As Integer)
            MyBase.New(Capacity)
        End Sub
    End Class

    Public MustInherit Class CheckFieldSecurityEventArgsBase
        Inherits EventArgs
    End Class

    Public Class CheckFieldSecurityEventArgs(Of T)
        Inherits CheckFieldSecurityEventArgsBase

        Public Sub New(ByVal Field As [Enum], ByVal CustomField As String, ByVal PermissionKey As String, ByVal Perm As PermissionInfo)
        End Sub
    End Class

End Namespace
