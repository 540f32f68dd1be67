''' <summary>
''' Length, width and height of the model: the box around its nodes in real coordinates (din8
''' plus xe_z, ye_z, ze_z).
''' </summary>
Public Class abmessungen
    Private Sub abmessungen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 152
        Dim kmin(3), kmax(3) As Single
        If neck < 1 Then Exit Sub
        box_berechnen(kmin, kmax)
        ' The offsets cancel in the lengths; the limits are shown as real coordinates.
        Label4.Text = Str(kmax(1) - kmin(1))
        Label5.Text = Str(kmax(2) - kmin(2))
        Label6.Text = Str(kmax(3) - kmin(3))
        Label7.Text = Str(kmin(1) + xe_z) + " .." + Str(kmax(1) + xe_z)
        Label8.Text = Str(kmin(2) + ye_z) + " .." + Str(kmax(2) + ye_z)
        Label9.Text = Str(kmin(3) + ze_z) + " .." + Str(kmax(3) + ze_z)
    End Sub

    ''' <summary>
    ''' The box around nodes 1..neck (neck >= 1) as din8 holds them: kmin(k) to kmax(k) for
    ''' k = 1 x, 2 y, 3 z. Form3 starts its ranges with it too.
    ''' </summary>
    Public Shared Sub box_berechnen(ByVal kmin() As Single, ByVal kmax() As Single)
        Dim i, k As Integer
        For k = 1 To 3
            kmin(k) = din8(1, k)
            kmax(k) = din8(1, k)
        Next k
        For i = 2 To neck
            For k = 1 To 3
                If din8(i, k) < kmin(k) Then kmin(k) = din8(i, k)
                If din8(i, k) > kmax(k) Then kmax(k) = din8(i, k)
            Next k
        Next i
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
