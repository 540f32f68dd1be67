Imports System.Windows.Forms

' The Ribbon stand-in as a form uses it: the rendered controls are clicked, the form's handlers run.
Public Class RibbonTests

    Private Class RibbonForm
        Inherits Form
        Friend WithEvents Ribbon1 As New Ribbon()
        Friend WithEvents Knopf As New RibbonButton() With {.Text = "Zoomen"}
        Friend WithEvents Combo As New RibbonComboBox() With {.Text = "Shading", .TextBoxText = "50%", .TextBoxWidth = 44}
        Friend WithEvents Eintrag40 As New RibbonLabel() With {.Text = "40%"}
        Friend Geklickt As String = ""

        Public Sub New()
            Dim tab As New RibbonTab() With {.Text = "View"}
            Dim panel As New RibbonPanel() With {.Text = "Info"}
            Combo.DropDownItems.Add(New RibbonLabel() With {.Text = "30%"})
            Combo.DropDownItems.Add(Eintrag40)
            panel.Items.Add(Knopf)
            panel.Items.Add(Combo)
            tab.Panels.Add(panel)
            Ribbon1.Tabs.Add(tab)
            Controls.Add(Ribbon1)
        End Sub

        Private Sub Knopf_Click(sender As Object, e As EventArgs) Handles Knopf.Click
            Geklickt &= "Knopf;"
        End Sub

        Private Sub Eintrag40_Click(sender As Object, e As EventArgs) Handles Eintrag40.Click
            Geklickt &= "40;"
        End Sub
    End Class

    Private Shared Function Suchen(Of T As Control)(c As Control, text As String) As T
        For Each k As Control In c.Controls
            If TypeOf k Is T AndAlso k.Text = text Then Return CType(k, T)
            Dim r As T = Suchen(Of T)(k, text)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ClickOnButtonRunsHandlerAndPanelTextIsShown()
        Using f As New RibbonForm()
            f.Show()
            Suchen(Of Button)(f, "Zoomen").PerformClick()
            Assert.Equal("Knopf;", f.Geklickt)
            f.Ribbon1.Tabs(0).Panels(0).Text = "Edge-Modus"
            Assert.NotNull(Suchen(Of Label)(f, "Edge-Modus"))
        End Using
    End Sub

    <Fact>
    Public Sub ComboDropDownItemRaisesItsOwnClick()
        Using f As New RibbonForm()
            f.Show()
            Dim feld As TextBox = Suchen(Of TextBox)(f, "50%")
            Dim pfeil As Button = feld.Parent.Controls.OfType(Of Button)().Single()
            pfeil.PerformClick()
            pfeil.ContextMenuStrip.Items(1).PerformClick()
            Assert.Equal("40;", f.Geklickt)
            Assert.Equal("40%", feld.Text)
        End Using
    End Sub
End Class
