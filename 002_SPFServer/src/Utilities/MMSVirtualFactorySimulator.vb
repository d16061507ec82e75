' Restart runs Stop then Start, both of which have empty bodies.
Namespace Utilities
Public Class MMSVirtualFactorySimulator

    Public Sub Start()

    End Sub

    Public Sub [Stop]()

    End Sub

    Public Sub Restart()
        [Stop]()
        Start()
    End Sub
End Class
End Namespace
