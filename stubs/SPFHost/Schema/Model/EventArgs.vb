' Stand-in for the engineering-data server: the arguments of the object events that run through
' every interface layer (create, update, delete, terminate, relationships, copy, validate).
Imports SPF.Server.Schema.Collections
Imports SPF.Server.Schema.Interface.Generated

Namespace SPF.Server.Schema.Model

    ''' <summary>An event whose later steps a caller may ask to skip.</summary>
    Public Class SuppressibleEventArgs
        Inherits System.EventArgs
    End Class

    ''' <summary>An event that a layer may cancel, giving a message or an exception.</summary>
    Public Class CancelEventArgs
        Inherits System.EventArgs
        Public Property Cancel As Boolean
        Public Property CancelMessage As String
        Public Property CancelException As Exception
    End Class

    Public Class CreateEventArgs
        Inherits SuppressibleEventArgs
    End Class

    Public Class UpdateEventArgs
        Inherits SuppressibleEventArgs
    End Class

    Public Class CopyEventArgs
        Inherits System.EventArgs
    End Class

    Public Class ValidateEventArgs
        Inherits CancelEventArgs
    End Class

    Public Class ValidateForClaimEventArgs
        Inherits CancelEventArgs
    End Class

    ''' <summary>A relationship being added, updated or removed; GetEnd gives the other end.</summary>
    Public Class RelEventArgs
        Inherits CancelEventArgs
        Public Property Rel As IRel
    End Class

    Public Class GetMethodsArgs
        Inherits System.EventArgs
    End Class

    Public Class GetRelDefsForDragDropArgs
        Inherits System.EventArgs
    End Class

    Public Class CompareObjectsResult
    End Class

End Namespace
