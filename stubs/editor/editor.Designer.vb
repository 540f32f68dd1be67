<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class editor
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DateiMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SichernItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.WordWrap = False
        Me.TextBox1.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiMenu})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.TabIndex = 1
        '
        'DateiMenu
        '
        Me.DateiMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SichernItem, Me.BeendenItem})
        Me.DateiMenu.Name = "DateiMenu"
        Me.DateiMenu.Text = "File"
        '
        'SichernItem
        '
        Me.SichernItem.Name = "SichernItem"
        Me.SichernItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SichernItem.Text = "Save"
        '
        'BeendenItem
        '
        Me.BeendenItem.Name = "BeendenItem"
        Me.BeendenItem.Text = "Close"
        '
        'editor
        '
        Me.ClientSize = New System.Drawing.Size(700, 500)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "editor"
        Me.Text = "Editor"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DateiMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SichernItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenItem As System.Windows.Forms.ToolStripMenuItem
End Class
