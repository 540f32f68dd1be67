<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Farben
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Farben))
        Me.RibbonTextBox4 = New System.Windows.Forms.RibbonTextBox()
        Me.RibbonTextBox2 = New System.Windows.Forms.RibbonTextBox()
        Me.RibbonTextBox1 = New System.Windows.Forms.RibbonTextBox()
        Me.RibbonTextBox3 = New System.Windows.Forms.RibbonTextBox()
        Me.RibbonTextBox5 = New System.Windows.Forms.RibbonTextBox()
        Me.RibbonTextBox6 = New System.Windows.Forms.RibbonTextBox()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'RibbonTextBox4
        '
        Me.RibbonTextBox4.LabelWidth = 15
        Me.RibbonTextBox4.Text = "B"
        Me.RibbonTextBox4.TextBoxText = "1"
        Me.RibbonTextBox4.TextBoxWidth = 45
        Me.RibbonTextBox4.Value = "1"
        '
        'RibbonTextBox2
        '
        Me.RibbonTextBox2.LabelWidth = 15
        Me.RibbonTextBox2.Text = "G"
        Me.RibbonTextBox2.TextBoxText = "0"
        Me.RibbonTextBox2.TextBoxWidth = 45
        '
        'RibbonTextBox1
        '
        Me.RibbonTextBox1.LabelWidth = 15
        Me.RibbonTextBox1.Text = "R "
        Me.RibbonTextBox1.TextBoxText = "0"
        Me.RibbonTextBox1.TextBoxWidth = 45
        Me.RibbonTextBox1.Value = "0"
        '
        'RibbonTextBox3
        '
        Me.RibbonTextBox3.LabelWidth = 15
        Me.RibbonTextBox3.Text = "B"
        Me.RibbonTextBox3.TextBoxText = "1"
        Me.RibbonTextBox3.TextBoxWidth = 45
        Me.RibbonTextBox3.Value = "1"
        '
        'RibbonTextBox5
        '
        Me.RibbonTextBox5.LabelWidth = 15
        Me.RibbonTextBox5.Text = "G"
        Me.RibbonTextBox5.TextBoxText = "0"
        Me.RibbonTextBox5.TextBoxWidth = 45
        '
        'RibbonTextBox6
        '
        Me.RibbonTextBox6.LabelWidth = 15
        Me.RibbonTextBox6.Text = "R "
        Me.RibbonTextBox6.TextBoxText = "0"
        Me.RibbonTextBox6.TextBoxWidth = 45
        Me.RibbonTextBox6.Value = "0"
        '
        'ColorDialog1
        '
        Me.ColorDialog1.AnyColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(44, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Hintergrund-Farbe"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(168, 440)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(71, 23)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "OK"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(204, 111)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(121, 50)
        Me.Button3.TabIndex = 6
        Me.Button3.Tag = "hier klicken"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button1.Location = New System.Drawing.Point(204, 38)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(121, 50)
        Me.Button1.TabIndex = 7
        Me.Button1.Tag = "hier klicken"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(44, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Modell-Farbe"
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(204, 186)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(121, 50)
        Me.Button4.TabIndex = 12
        Me.Button4.Tag = "hier klicken"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(44, 195)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Hintergrund-Farbverlauf"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(204, 262)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(121, 50)
        Me.Button5.TabIndex = 14
        Me.Button5.Tag = "hier klicken"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(44, 270)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(118, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Hintergrund-Farbverlauf"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(204, 339)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(121, 50)
        Me.Button6.TabIndex = 16
        Me.Button6.Tag = "hier klicken"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(44, 348)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(118, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Hintergrund-Farbverlauf"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(68, 214)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Blue-White"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(68, 290)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Gray-White"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(68, 368)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Green-White"
        '
        'Farben
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(408, 490)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Farben"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Farben"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonTextBox4 As RibbonTextBox
    Friend WithEvents RibbonTextBox2 As RibbonTextBox
    Friend WithEvents RibbonTextBox1 As RibbonTextBox
    Friend WithEvents RibbonTextBox3 As RibbonTextBox
    Friend WithEvents RibbonTextBox5 As RibbonTextBox
    Friend WithEvents RibbonTextBox6 As RibbonTextBox
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents Label1 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Button5 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
End Class
