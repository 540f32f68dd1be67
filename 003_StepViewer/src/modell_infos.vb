''' <summary>
''' Shows, on load, a file name and several counts held in variables outside this form, and switches
''' its captions to English when language is 0.
''' </summary>
Public Class modell_infos
    Private Sub modell_infos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Label12.Text = meansdatei
        ' Str puts a leading space before non-negative numbers, so a count of 12 appears as " 12".
        Me.Label8.Text = Str(nfla)
        Me.Label9.Text = Str(neck)
        Me.Label10.Text = Str(ngrup)
        Me.Label27.Text = Str(nfla)
        Me.Label11.Text = Str(nelka)
        Me.Label13.Text = Str(nmi_zul)
        Me.Label26.Text = Str(nmi_zul)
        Me.Label14.Text = Str(nmin_zul)
        Me.Label16.Text = Str(in7ka_zulaessig)

        ' For any other language value, the captions keep their designer text.
        If language = 0 Then
            Me.Text = "Infos Structure Model"

            Me.Label1.Text = "FEM Project:"
            Me.Label2.Text = "Element type:"
            Me.Label3.Text = "Number of Elements:"
            Me.Label4.Text = "Number of Nodes:"
            Me.Label5.Text = "Number of Element Groups:"
            Me.Label6.Text = "Number of Edge Lines:"
            Me.Label7.Text = "SHEL3 Surface-Element"
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Closing only dismisses the dialog; nothing shown here is written back.
        Me.Close()
    End Sub
End Class
