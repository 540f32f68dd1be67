''' <summary>
''' Base for the dispose pattern: the public Dispose runs Dispose(True) and suppresses finalization,
''' and the overridable Dispose(Boolean) sets the disposed flag.
''' </summary>
Public MustInherit Class IsDisposable
    Implements IDisposable

    Protected disposed As Boolean

    Protected Sub New()
        disposed = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposed Then
            If disposing Then
            End If
        End If

        disposed = True
    End Sub
End Class
