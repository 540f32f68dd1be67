''' <summary>
''' Form class whose load handler performs no work at all.
''' </summary>
Public Class clickbox

    Private Sub clickbox_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
