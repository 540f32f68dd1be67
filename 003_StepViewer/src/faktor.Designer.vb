<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class faktor
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.o8 = New System.Windows.Forms.CheckBox()
        Me.o9 = New System.Windows.Forms.CheckBox()
        Me.o10 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.o1 = New System.Windows.Forms.RadioButton()
        Me.o3 = New System.Windows.Forms.RadioButton()
        Me.o2 = New System.Windows.Forms.RadioButton()
        Me.o4 = New System.Windows.Forms.RadioButton()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.o5 = New System.Windows.Forms.RadioButton()
        Me.o6 = New System.Windows.Forms.RadioButton()
        Me.o7 = New System.Windows.Forms.RadioButton()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.o11 = New System.Windows.Forms.TextBox()
        Me.o12 = New System.Windows.Forms.TextBox()
        Me.o13 = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'o8
        '
        Me.o8.BackColor = System.Drawing.SystemColors.Control
        Me.o8.Checked = True
        Me.o8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.o8.Cursor = System.Windows.Forms.Cursors.Default
        Me.o8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o8.Location = New System.Drawing.Point(16, 24)
        Me.o8.Name = "o8"
        Me.o8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o8.Size = New System.Drawing.Size(103, 23)
        Me.o8.TabIndex = 10
        Me.o8.Text = "X-Koordinaten"
        Me.o8.UseVisualStyleBackColor = False
        '
        'o9
        '
        Me.o9.BackColor = System.Drawing.SystemColors.Control
        Me.o9.Checked = True
        Me.o9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.o9.Cursor = System.Windows.Forms.Cursors.Default
        Me.o9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o9.Location = New System.Drawing.Point(125, 25)
        Me.o9.Name = "o9"
        Me.o9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o9.Size = New System.Drawing.Size(98, 22)
        Me.o9.TabIndex = 9
        Me.o9.Text = "Y-Koordinaten"
        Me.o9.UseVisualStyleBackColor = False
        '
        'o10
        '
        Me.o10.BackColor = System.Drawing.SystemColors.Control
        Me.o10.Checked = True
        Me.o10.CheckState = System.Windows.Forms.CheckState.Checked
        Me.o10.Cursor = System.Windows.Forms.Cursors.Default
        Me.o10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o10.Location = New System.Drawing.Point(229, 25)
        Me.o10.Name = "o10"
        Me.o10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o10.Size = New System.Drawing.Size(107, 22)
        Me.o10.TabIndex = 8
        Me.o10.Text = "Z-Koordinaten"
        Me.o10.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1.Location = New System.Drawing.Point(277, 410)
        Me.TextBox1.MaxLength = 0
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1.Size = New System.Drawing.Size(49, 20)
        Me.TextBox1.TabIndex = 88
        Me.TextBox1.Text = "1"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(25, 412)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(237, 17)
        Me.CheckBox2.TabIndex = 87
        Me.CheckBox2.Text = "Nullpunktsverschiebung durch Knotenpunkt:"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(28, 279)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(293, 17)
        Me.CheckBox1.TabIndex = 86
        Me.CheckBox1.Text = "nur die angezeigten Knoten im Knotenmodus verwenden"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(155, 521)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(74, 25)
        Me.Button1.TabIndex = 85
        Me.Button1.Text = "CANCEL"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.o1)
        Me.Frame1.Controls.Add(Me.o3)
        Me.Frame1.Controls.Add(Me.o2)
        Me.Frame1.Controls.Add(Me.o4)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(12, 11)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(345, 81)
        Me.Frame1.TabIndex = 81
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Faktor setzen :"
        '
        'o1
        '
        Me.o1.BackColor = System.Drawing.SystemColors.Control
        Me.o1.Checked = True
        Me.o1.Cursor = System.Windows.Forms.Cursors.Default
        Me.o1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o1.Location = New System.Drawing.Point(16, 24)
        Me.o1.Name = "o1"
        Me.o1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o1.Size = New System.Drawing.Size(105, 18)
        Me.o1.TabIndex = 19
        Me.o1.TabStop = True
        Me.o1.Text = "multiplizieren"
        Me.o1.UseVisualStyleBackColor = False
        '
        'o3
        '
        Me.o3.BackColor = System.Drawing.SystemColors.Control
        Me.o3.Cursor = System.Windows.Forms.Cursors.Default
        Me.o3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o3.Location = New System.Drawing.Point(16, 48)
        Me.o3.Name = "o3"
        Me.o3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o3.Size = New System.Drawing.Size(73, 18)
        Me.o3.TabIndex = 18
        Me.o3.TabStop = True
        Me.o3.Text = "addieren"
        Me.o3.UseVisualStyleBackColor = False
        '
        'o2
        '
        Me.o2.BackColor = System.Drawing.SystemColors.Control
        Me.o2.Cursor = System.Windows.Forms.Cursors.Default
        Me.o2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o2.Location = New System.Drawing.Point(160, 24)
        Me.o2.Name = "o2"
        Me.o2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o2.Size = New System.Drawing.Size(73, 18)
        Me.o2.TabIndex = 17
        Me.o2.TabStop = True
        Me.o2.Text = "dividieren"
        Me.o2.UseVisualStyleBackColor = False
        '
        'o4
        '
        Me.o4.BackColor = System.Drawing.SystemColors.Control
        Me.o4.Cursor = System.Windows.Forms.Cursors.Default
        Me.o4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o4.Location = New System.Drawing.Point(160, 48)
        Me.o4.Name = "o4"
        Me.o4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o4.Size = New System.Drawing.Size(73, 18)
        Me.o4.TabIndex = 16
        Me.o4.TabStop = True
        Me.o4.Text = "ersetzen"
        Me.o4.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.o5)
        Me.Frame2.Controls.Add(Me.o6)
        Me.Frame2.Controls.Add(Me.o7)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 99)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(345, 97)
        Me.Frame2.TabIndex = 80
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Achsen vertauschen"
        '
        'o5
        '
        Me.o5.BackColor = System.Drawing.SystemColors.Control
        Me.o5.Cursor = System.Windows.Forms.Cursors.Default
        Me.o5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o5.Location = New System.Drawing.Point(16, 21)
        Me.o5.Name = "o5"
        Me.o5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o5.Size = New System.Drawing.Size(257, 18)
        Me.o5.TabIndex = 14
        Me.o5.TabStop = True
        Me.o5.Text = "X-Werte mit Y-Werte vertauschen"
        Me.o5.UseVisualStyleBackColor = False
        '
        'o6
        '
        Me.o6.BackColor = System.Drawing.SystemColors.Control
        Me.o6.Cursor = System.Windows.Forms.Cursors.Default
        Me.o6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o6.Location = New System.Drawing.Point(16, 45)
        Me.o6.Name = "o6"
        Me.o6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o6.Size = New System.Drawing.Size(201, 18)
        Me.o6.TabIndex = 13
        Me.o6.TabStop = True
        Me.o6.Text = "X-Werte mit Z-Werte vertauschen"
        Me.o6.UseVisualStyleBackColor = False
        '
        'o7
        '
        Me.o7.BackColor = System.Drawing.SystemColors.Control
        Me.o7.Cursor = System.Windows.Forms.Cursors.Default
        Me.o7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.o7.Location = New System.Drawing.Point(16, 69)
        Me.o7.Name = "o7"
        Me.o7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o7.Size = New System.Drawing.Size(201, 22)
        Me.o7.TabIndex = 12
        Me.o7.TabStop = True
        Me.o7.Text = "Y-Werte mit Z-Werte vertauschen"
        Me.o7.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.o8)
        Me.Frame3.Controls.Add(Me.o9)
        Me.Frame3.Controls.Add(Me.o10)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(12, 209)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(345, 59)
        Me.Frame3.TabIndex = 79
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Koordinaten mit Faktor verändern"
        '
        'o11
        '
        Me.o11.AcceptsReturn = True
        Me.o11.BackColor = System.Drawing.SystemColors.Window
        Me.o11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.o11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.o11.Location = New System.Drawing.Point(132, 309)
        Me.o11.MaxLength = 0
        Me.o11.Name = "o11"
        Me.o11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o11.Size = New System.Drawing.Size(49, 20)
        Me.o11.TabIndex = 78
        '
        'o12
        '
        Me.o12.AcceptsReturn = True
        Me.o12.BackColor = System.Drawing.SystemColors.Window
        Me.o12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.o12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.o12.Location = New System.Drawing.Point(132, 341)
        Me.o12.MaxLength = 0
        Me.o12.Name = "o12"
        Me.o12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o12.Size = New System.Drawing.Size(49, 20)
        Me.o12.TabIndex = 77
        '
        'o13
        '
        Me.o13.AcceptsReturn = True
        Me.o13.BackColor = System.Drawing.SystemColors.Window
        Me.o13.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.o13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.o13.Location = New System.Drawing.Point(132, 372)
        Me.o13.MaxLength = 0
        Me.o13.Name = "o13"
        Me.o13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.o13.Size = New System.Drawing.Size(97, 20)
        Me.o13.TabIndex = 76
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(30, 448)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(313, 25)
        Me.Command1.TabIndex = 75
        Me.Command1.Text = "Koordinaten mit Faktor verändern"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(20, 309)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(97, 17)
        Me.Label1.TabIndex = 84
        Me.Label1.Text = "von Knotenpunkt:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(20, 341)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(89, 17)
        Me.Label2.TabIndex = 83
        Me.Label2.Text = "bis Knotenpunkt:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(20, 373)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 17)
        Me.Label3.TabIndex = 82
        Me.Label3.Text = "Koordinatenfaktor:"
        '
        'faktor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(374, 566)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.o11)
        Me.Controls.Add(Me.o12)
        Me.Controls.Add(Me.o13)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Name = "faktor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Koordinaten-Faktor"
        Me.Frame1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents o8 As System.Windows.Forms.CheckBox
    Public WithEvents o9 As System.Windows.Forms.CheckBox
    Public WithEvents o10 As System.Windows.Forms.CheckBox
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents o1 As System.Windows.Forms.RadioButton
    Public WithEvents o3 As System.Windows.Forms.RadioButton
    Public WithEvents o2 As System.Windows.Forms.RadioButton
    Public WithEvents o4 As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents o5 As System.Windows.Forms.RadioButton
    Public WithEvents o6 As System.Windows.Forms.RadioButton
    Public WithEvents o7 As System.Windows.Forms.RadioButton
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents o11 As System.Windows.Forms.TextBox
    Public WithEvents o12 As System.Windows.Forms.TextBox
    Public WithEvents o13 As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
End Class
