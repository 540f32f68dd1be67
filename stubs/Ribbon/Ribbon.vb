' Stand-in for the Office Ribbon control (classes System.Windows.Forms.Ribbon*), the third-party
' Windows Forms control that the viewer's main window (003 Form1) and its Farben window are built
' with. It holds only the members the viewer calls, written from those calls, and shows them with
' plain Windows Forms controls: a bar with the orb menu, the quick-access buttons and one header
' per tab; below it the panels of the chosen tab (items in columns, title underneath), each item
' a clickable control that raises the item's Click. Drop-down items open as a small menu.
' Images are shown at 16 x 16 where given.

Namespace System.Windows.Forms

    Public Enum RibbonArrowDirection
        Left
    End Enum

    Public Enum RibbonElementSizeMode
        Compact = 1
    End Enum

    Public Class RibbonItemCollection
        Inherits List(Of RibbonItem)
    End Class

    Public Class RibbonPanelCollection
        Inherits List(Of RibbonPanel)
    End Class

    Public Class RibbonTabCollection
        Inherits List(Of RibbonTab)
    End Class

    ''' <summary>What items, panels and tabs share: a Text, brought onto their controls by Zeigen.</summary>
    Public MustInherit Class RibbonMitText
        Private _text As String = ""

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Zeigen()
            End Set
        End Property

        ' Brings Text, Checked... set by code onto the controls.
        Friend Overridable Sub Zeigen()
        End Sub
    End Class

    ''' <summary>The part common to all items: Text, Checked, Click...</summary>
    Public MustInherit Class RibbonItem
        Inherits RibbonMitText
        Public Event Click As EventHandler

        Private _checked As Boolean

        Public Property Value As String
        Public Property MaxSizeMode As RibbonElementSizeMode
        Public Property ToolTip As String
        Public Property ToolTipTitle As String

        ' The row that shows the item, the panel it sits on, the ribbon that built it.
        Friend Ansicht As Zeile
        Friend Panel As RibbonPanel
        Friend Ribbon As Ribbon

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                Zeigen()
            End Set
        End Property

        ' A click on the item's control or menu entry.
        Friend Overridable Sub Klick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend ReadOnly Property HatKlickHandler As Boolean
            Get
                Return ClickEvent IsNot Nothing
            End Get
        End Property

        ' Builds the controls that show the item (in a Zeile).
        Friend MustOverride Sub Erzeugen(z As Zeile)

        Friend Function Schrift() As Font
            If Ribbon IsNot Nothing Then Return Ribbon.Font
            Return Control.DefaultFont
        End Function

        Friend Function Breite(s As String) As Integer
            If s = "" Then Return 0
            Return TextRenderer.MeasureText(s, Schrift()).Width
        End Function

        ' Lays out the row again and the panel it is on.
        Friend Sub Nachziehen()
            If Ansicht Is Nothing Then Exit Sub
            Ansicht.Ordnen()
            If Panel IsNot Nothing Then Panel.Nachziehen()
        End Sub

        Friend Function Tipp() As String
            If ToolTipTitle <> "" AndAlso ToolTip <> "" Then Return ToolTipTitle & ": " & ToolTip
            If ToolTipTitle <> "" Then Return ToolTipTitle
            Return ToolTip
        End Function
    End Class

    ''' <summary>A button; its DropDownItems open from a small arrow beside it.</summary>
    Public Class RibbonButton
        Inherits RibbonItem

        Public Property Image As Image
        Public Property SmallImage As Image
        Public Property DropDownArrowDirection As RibbonArrowDirection
        Public ReadOnly Property DropDownItems As RibbonItemCollection = New RibbonItemCollection()

        Private knopf As Button

        Friend Function Bild() As Image
            Return Ribbon.Klein(If(SmallImage, Image))
        End Function

        ' Compact buttons (the quick-access ones) show their image, or else their tool tip.
        Friend Function Beschriftung() As String
            Dim t As String = Text
            If MaxSizeMode = RibbonElementSizeMode.Compact Then
                If If(SmallImage, Image) IsNot Nothing Then Return ""
                If Tipp() <> "" Then t = Tipp()
            End If
            If t = "" AndAlso If(SmallImage, Image) Is Nothing AndAlso Panel IsNot Nothing Then t = Panel.Text
            Return t
        End Function

        Friend Overrides Sub Erzeugen(z As Zeile)
            knopf = New Button With {.FlatStyle = FlatStyle.Flat, .Image = Bild(),
                .ImageAlign = ContentAlignment.MiddleLeft, .TextImageRelation = TextImageRelation.ImageBeforeText}
            AddHandler knopf.Click, Sub() Klick()
            z.Controls.Add(knopf)
            If DropDownItems.Count > 0 Then z.Controls.Add(Ribbon.Pfeil(DropDownItems, Nothing))
            Zeigen()
        End Sub

        Friend Overrides Sub Zeigen()
            If knopf Is Nothing Then Exit Sub
            knopf.Text = Beschriftung()
            knopf.Width = Breite(knopf.Text) + If(knopf.Image Is Nothing, 0, 20) + 12
            Nachziehen()
        End Sub
    End Class

    Public Class RibbonOrbMenuItem
        Inherits RibbonButton
    End Class

    Public Class RibbonOrbRecentItem
        Inherits RibbonButton
    End Class

    ''' <summary>A label that can be clicked (shown as a flat button).</summary>
    Public Class RibbonLabel
        Inherits RibbonItem

        Private knopf As Button

        Friend Overrides Sub Erzeugen(z As Zeile)
            ' (Mono draws the text of a flat button only with a TextImageRelation other than Overlay)
            knopf = New Button With {.FlatStyle = FlatStyle.Flat, .TextImageRelation = TextImageRelation.ImageBeforeText}
            knopf.FlatAppearance.BorderSize = 0
            AddHandler knopf.Click, Sub() Klick()
            z.Controls.Add(knopf)
            Zeigen()
        End Sub

        Friend Overrides Sub Zeigen()
            If knopf Is Nothing Then Exit Sub
            knopf.Text = Text
            knopf.Width = Breite(Text) + 10
            Nachziehen()
        End Sub
    End Class

    Public Class RibbonSeparator
        Inherits RibbonItem

        ' A thin line; on a panel it also starts a new column.
        Friend Overrides Sub Erzeugen(z As Zeile)
            z.Controls.Add(New Label With {.BorderStyle = BorderStyle.Fixed3D, .Width = 2, .Dock = DockStyle.Fill})
        End Sub
    End Class

    ''' <summary>A check box. A click raises Click; where the form handles the Click, its handler
    ''' sets Checked (the viewer's handlers do: one toggles, three act as a group and look at the
    ''' state from before the click); where nobody handles it, the click toggles Checked.</summary>
    Public Class RibbonCheckBox
        Inherits RibbonItem

        Public Enum CheckBoxStyle
            ToggleSwitch
        End Enum

        Public Property Style As CheckBoxStyle

        Private kasten As CheckBox

        Friend Overrides Sub Klick()
            If Not HatKlickHandler Then Checked = Not Checked
            MyBase.Klick()
        End Sub

        Friend Overrides Sub Erzeugen(z As Zeile)
            kasten = New CheckBox With {.AutoCheck = False}
            AddHandler kasten.Click, Sub() Klick()
            z.Controls.Add(kasten)
            Zeigen()
        End Sub

        Friend Overrides Sub Zeigen()
            If kasten Is Nothing Then Exit Sub
            kasten.Text = Text
            kasten.Checked = Checked
            kasten.Width = Breite(Text) + 24
            Nachziehen()
        End Sub
    End Class

    ''' <summary>A label (Text) and an editable text box (TextBoxText).</summary>
    Public Class RibbonTextBox
        Inherits RibbonItem

        Private _textBoxText As String = ""
        Private _labelWidth As Integer
        Private _textBoxWidth As Integer = 100

        Private beschrift As Label
        Private feld As TextBox

        Public Property TextBoxText As String
            Get
                Return _textBoxText
            End Get
            Set(value As String)
                _textBoxText = If(value, "")
                If feld IsNot Nothing AndAlso feld.Text <> _textBoxText Then feld.Text = _textBoxText
            End Set
        End Property

        Public Property LabelWidth As Integer
            Get
                Return _labelWidth
            End Get
            Set(value As Integer)
                _labelWidth = value
                Zeigen()
            End Set
        End Property

        Public Property TextBoxWidth As Integer
            Get
                Return _textBoxWidth
            End Get
            Set(value As Integer)
                _textBoxWidth = value
                Zeigen()
            End Set
        End Property

        Friend Overrides Sub Erzeugen(z As Zeile)
            beschrift = New Label With {.TextAlign = ContentAlignment.MiddleLeft}
            AddHandler beschrift.Click, Sub() Klick()
            feld = New TextBox With {.Text = _textBoxText}
            AddHandler feld.TextChanged, Sub() _textBoxText = feld.Text
            z.Controls.Add(beschrift)
            z.Controls.Add(feld)
            Zeigen()
        End Sub

        Friend Overrides Sub Zeigen()
            If feld Is Nothing Then Exit Sub
            beschrift.Text = Text
            beschrift.Width = If(Text = "", 0, Math.Max(_labelWidth, Breite(Text) + 4))
            feld.Width = _textBoxWidth
            Nachziehen()
        End Sub
    End Class

    ''' <summary>A text box with an arrow that opens DropDownItems; a chosen item shows in the box
    ''' and raises its own Click.</summary>
    Public Class RibbonComboBox
        Inherits RibbonTextBox

        Public ReadOnly Property DropDownItems As RibbonItemCollection = New RibbonItemCollection()

        Friend Overrides Sub Erzeugen(z As Zeile)
            MyBase.Erzeugen(z)
            z.Controls.Add(Ribbon.Pfeil(DropDownItems, Sub(it) TextBoxText = it.Text))
            Nachziehen()
        End Sub
    End Class

    Public Class RibbonPanel
        Inherits RibbonMitText

        Public ReadOnly Property Items As RibbonItemCollection = New RibbonItemCollection()

        Friend Tab As RibbonTab
        Friend Gruppe As Panel
        Friend Titel As Label

        Friend Overrides Sub Zeigen()
            If Titel Is Nothing Then Exit Sub
            Titel.Text = Text
            Nachziehen()
        End Sub

        Friend Sub Nachziehen()
            If Tab IsNot Nothing AndAlso Tab.Ribbon IsNot Nothing Then Tab.Ribbon.Anordnen(Tab)
        End Sub

        ' Places the items in columns of as many rows as fit into the height h, a separator
        ' starting a new column; the title goes underneath. Returns the width.
        Friend Function Anordnen(h As Integer) As Integer
            Const TitelH As Integer = 17
            Dim zeilen As Integer = Math.Max(1, (h - TitelH - 4) \ Ribbon.ZeileH)
            Dim x As Integer = 3, y As Integer = 2, spalte As Integer = 0, n As Integer = 0
            For Each it As RibbonItem In Items
                If it.Ansicht Is Nothing Then Continue For
                If TypeOf it Is RibbonSeparator Then
                    If n > 0 Then x += spalte + 3
                    it.Ansicht.SetBounds(x, 2, 2, h - TitelH - 6)
                    x += 5 : y = 2 : spalte = 0 : n = 0
                    Continue For
                End If
                If n = zeilen Then
                    x += spalte + 4 : y = 2 : spalte = 0 : n = 0
                End If
                it.Ansicht.Location = New Point(x, y)
                spalte = Math.Max(spalte, it.Ansicht.Width)
                y += Ribbon.ZeileH : n += 1
            Next
            Dim breite As Integer = Math.Max(x + spalte + 4, TextRenderer.MeasureText(Text, Gruppe.Font).Width + 12)
            Titel.SetBounds(0, h - TitelH - 2, breite - 2, TitelH)
            Return breite
        End Function
    End Class

    Public Class RibbonTab
        Inherits RibbonMitText

        Public ReadOnly Property Panels As RibbonPanelCollection = New RibbonPanelCollection()

        Friend Ribbon As Ribbon
        Friend Kopf As RadioButton
        Friend Seite As Panel

        Friend Overrides Sub Zeigen()
            If Kopf IsNot Nothing Then Kopf.Text = Text
        End Sub
    End Class

    Public Class RibbonQuickAccessToolbar
        Public ReadOnly Property Items As RibbonItemCollection = New RibbonItemCollection()
    End Class

    ''' <summary>The orb menu: its MenuItems open from the orb button.</summary>
    Public Class RibbonOrbDropDown
        Inherits Control

        Public Property BorderRoundness As Integer
        Public ReadOnly Property MenuItems As RibbonItemCollection = New RibbonItemCollection()
    End Class

    ''' <summary>A row of controls showing one item, laid out left to right.</summary>
    Friend Class Zeile
        Inherits Panel

        Friend Sub Ordnen()
            Dim x As Integer = 0
            For Each c As Control In Controls
                c.SetBounds(x, 0, c.Width, Ribbon.ZeileH - 1)
                x += c.Width
            Next
            Size = New Size(x, Ribbon.ZeileH - 1)
        End Sub
    End Class

    ''' <summary>The ribbon itself, docked at the top of the form.</summary>
    Public Class Ribbon
        Inherits Control

        Friend Const ZeileH As Integer = 23

        Public Property Minimized As Boolean
        Public Property OrbImage As Image
        Public Property TabsMargin As Padding
        Public ReadOnly Property OrbDropDown As RibbonOrbDropDown = New RibbonOrbDropDown()
        Public ReadOnly Property QuickAcessToolbar As RibbonQuickAccessToolbar = New RibbonQuickAccessToolbar()
        Public ReadOnly Property Tabs As RibbonTabCollection = New RibbonTabCollection()

        Private ReadOnly tipps As New ToolTip()
        Private gebaut As Boolean

        Public Sub New()
            Dock = DockStyle.Top
            Size = New Size(600, 132)
            BackColor = Color.FromArgb(223, 232, 245)
        End Sub

        Friend Function Klein(img As Image) As Image
            If img Is Nothing Then Return Nothing
            Return New Bitmap(img, 16, 16)
        End Function

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If gebaut Then Exit Sub
            gebaut = True
            Aufbauen()
        End Sub

        ' Builds the controls from what the form's designer code put into the collections.
        Private Sub Aufbauen()
            Dim leiste As New Panel With {.Dock = DockStyle.Top, .Height = Math.Max(ZeileH + 3, TabsMargin.Top)}
            Dim orb As New Button With {.Text = "Menu", .FlatStyle = FlatStyle.Flat, .Image = Klein(OrbImage),
                .TextImageRelation = TextImageRelation.ImageBeforeText, .BackColor = Color.FromArgb(60, 100, 170),
                .ForeColor = Color.White, .Bounds = New Rectangle(2, 1, 64, ZeileH)}
            orb.Width = TextRenderer.MeasureText(orb.Text, Font).Width + If(orb.Image Is Nothing, 16, 36)
            AddHandler orb.Click, Sub() Aufklappen(orb, OrbDropDown.MenuItems, Nothing)
            leiste.Controls.Add(orb)
            Dim x As Integer = orb.Right + 6
            For Each it As RibbonItem In QuickAcessToolbar.Items
                Dim z As Zeile = Zeigen(it, Nothing)
                z.Location = New Point(x, 2)
                leiste.Controls.Add(z)
                x = z.Right + 2
            Next
            x += 16
            Dim inhalt As New Panel With {.Dock = DockStyle.Fill}
            For Each t As RibbonTab In Tabs
                t.Ribbon = Me
                t.Seite = New Panel With {.Dock = DockStyle.Fill, .Visible = False}
                t.Kopf = New RadioButton With {.Appearance = Appearance.Button, .FlatStyle = FlatStyle.Flat,
                    .Text = t.Text, .TextAlign = ContentAlignment.MiddleCenter}
                t.Kopf.Bounds = New Rectangle(x, 1, TextRenderer.MeasureText(t.Text, Font).Width + 20, ZeileH)
                x = t.Kopf.Right + 2
                Dim tab As RibbonTab = t
                AddHandler t.Kopf.CheckedChanged, Sub() tab.Seite.Visible = tab.Kopf.Checked
                leiste.Controls.Add(t.Kopf)
                For Each p As RibbonPanel In t.Panels
                    p.Tab = t
                    p.Gruppe = New Panel With {.BorderStyle = BorderStyle.FixedSingle, .BackColor = Color.FromArgb(240, 244, 250)}
                    p.Titel = New Label With {.Text = p.Text, .TextAlign = ContentAlignment.MiddleCenter,
                        .BackColor = Color.FromArgb(208, 220, 238)}
                    p.Gruppe.Controls.Add(p.Titel)
                    For Each it As RibbonItem In p.Items
                        p.Gruppe.Controls.Add(Zeigen(it, p))
                    Next
                    t.Seite.Controls.Add(p.Gruppe)
                Next
                AddHandler t.Seite.Resize, Sub() Anordnen(tab)
                inhalt.Controls.Add(t.Seite)
            Next
            Controls.Add(inhalt)
            Controls.Add(leiste)
            For Each t As RibbonTab In Tabs
                Anordnen(t)
            Next
            If Tabs.Count > 0 Then Tabs(0).Kopf.Checked = True
        End Sub

        Private Function Zeigen(it As RibbonItem, p As RibbonPanel) As Zeile
            it.Ribbon = Me
            it.Panel = p
            Dim z As New Zeile()
            it.Erzeugen(z)
            it.Ansicht = z
            z.Ordnen()
            If it.Tipp() <> "" Then
                For Each c As Control In z.Controls
                    tipps.SetToolTip(c, it.Tipp())
                Next
            End If
            Return z
        End Function

        ' Places the panels of a tab side by side.
        Friend Sub Anordnen(t As RibbonTab)
            If t.Seite Is Nothing Then Exit Sub
            Dim h As Integer = t.Seite.ClientSize.Height - 4
            If h < 3 * ZeileH Then h = Height - ZeileH - 8
            Dim x As Integer = 3
            For Each p As RibbonPanel In t.Panels
                If p.Gruppe Is Nothing Then Continue For
                Dim w As Integer = p.Anordnen(h - 2)
                p.Gruppe.SetBounds(x, 2, w, h)
                x += w + 3
            Next
        End Sub

        ' A small arrow button that opens the given items as a menu.
        Friend Function Pfeil(items As RibbonItemCollection, vorher As Action(Of RibbonItem)) As Button
            Dim b As New Button With {.Width = 18, .FlatStyle = FlatStyle.Flat}
            AddHandler b.Paint, Sub(s, e) e.Graphics.FillPolygon(Brushes.Black,
                {New Point(b.Width \ 2 - 4, b.Height \ 2 - 2), New Point(b.Width \ 2 + 4, b.Height \ 2 - 2), New Point(b.Width \ 2, b.Height \ 2 + 2)})
            AddHandler b.Click, Sub() Aufklappen(b, items, vorher)
            Return b
        End Function

        ' Opens items as a menu below the control c; a click on an entry raises the item's Click.
        ' The menu stays in c.ContextMenuStrip.
        Friend Sub Aufklappen(c As Control, items As RibbonItemCollection, vorher As Action(Of RibbonItem))
            If c.ContextMenuStrip Is Nothing Then c.ContextMenuStrip = New ContextMenuStrip()
            c.ContextMenuStrip.Items.Clear()
            Fuellen(c.ContextMenuStrip.Items, items, vorher)
            c.ContextMenuStrip.Show(c, New Point(0, c.Height))
        End Sub

        Private Sub Fuellen(ziel As ToolStripItemCollection, items As RibbonItemCollection, vorher As Action(Of RibbonItem))
            For Each it As RibbonItem In items
                If TypeOf it Is RibbonSeparator Then
                    ziel.Add(New ToolStripSeparator())
                    Continue For
                End If
                it.Ribbon = Me
                Dim m As New ToolStripMenuItem(it.Text) With {.Checked = it.Checked}
                Dim b As RibbonButton = TryCast(it, RibbonButton)
                If b IsNot Nothing Then
                    m.Image = b.Bild()
                    If b.DropDownItems.Count > 0 Then Fuellen(m.DropDownItems, b.DropDownItems, Nothing)
                End If
                Dim x As RibbonItem = it
                AddHandler m.Click, Sub()
                                        If vorher IsNot Nothing Then vorher(x)
                                        x.Klick()
                                    End Sub
                ziel.Add(m)
            Next
        End Sub
    End Class

End Namespace
