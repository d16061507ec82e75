' Stand-in for the engineering-data server: values a request hangs on an interface layer of an object
' for this reply only (they are never stored), and the update state of an object, as 003 uses them.
Imports SPF.Server.Schema.Model

Namespace SPF.Server.Schema.Model

    ''' <summary>A named value of a layer for the reply only.</summary>
    Public Class DynamicProperty
        Public ReadOnly Property Name As String
        Public Property Value As Object

        Public Sub New(ByVal pstrName As String, ByVal pobjValue As Object)
            Name = pstrName
            Value = pobjValue
        End Sub
    End Class

    Partial Public Class DynamicCollection

        ''' <summary>Adds the value under the name.</summary>
        Public Overloads Sub Add(ByVal pstrName As String, ByVal pobjValue As Object)
            MyBase.Add(pstrName, New DynamicProperty(pstrName, pobjValue))
        End Sub

        ''' <summary>The value of the name, or Nothing when the collection lacks it.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal pstrName As String) As DynamicProperty
            Get
                Return DirectCast(MyBase.Item(DirectCast(pstrName, Object)), DynamicProperty)
            End Get
        End Property
    End Class

    ''' <summary>What is being done to an object in the current request.</summary>
    Public Enum ObjectUpdateStates
        None
        Deleting
        Terminating
        UPTCreateNewRevision
        UPTFinishCreateNewRevision
    End Enum

    Partial Public Interface IInterface
        ReadOnly Property DynamicProperties As DynamicCollection
    End Interface

    Partial Public Class InterfaceBase
        Private ReadOnly mcolDynamicProperties As New DynamicCollection()

        ''' <summary>The values this layer carries for the reply only.</summary>
        Public ReadOnly Property DynamicProperties As DynamicCollection Implements IInterface.DynamicProperties
            Get
                Return mcolDynamicProperties
            End Get
        End Property

        ''' <summary>What is being done to the object in the current request (kept by the core).</summary>
        Public ReadOnly Property ObjectUpdateState As ObjectUpdateStates
            Get
                Return Core.UpdateState
            End Get
        End Property
    End Class

    Partial Public Class SuppressibleEventArgs
        ''' <summary>True when the caller asked for the event's later steps to be skipped.</summary>
        Public Property SuppressEvents As Boolean
    End Class

End Namespace

Namespace SPF.Server.Schema.Interface.Default

    Partial Public Class IObjectDefault
        ''' <summary>What is being done to the object in the current request (set by the object events).</summary>
        Friend Property UpdateState As ObjectUpdateStates
    End Class

End Namespace
