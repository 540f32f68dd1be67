<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class _3ds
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
        Me.components = New System.ComponentModel.Container()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox_Selection = New System.Windows.Forms.CheckBox()
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBox_Cull = New System.Windows.Forms.CheckBox()
        Me.CheckBox_PointView = New System.Windows.Forms.CheckBox()
        Me.CheckBox_AntiAlias = New System.Windows.Forms.CheckBox()
        Me.Label_File = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RadioButton_Move = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Rot = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown_Scale = New System.Windows.Forms.NumericUpDown()
        Me.OpenFileDialog_3DS = New System.Windows.Forms.OpenFileDialog()
        Me.Timer_Render = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label_TotalTriangles = New System.Windows.Forms.Label()
        Me.Label_TotalVertices = New System.Windows.Forms.Label()
        Me.ListBox_Triangle = New System.Windows.Forms.ListBox()
        Me.ListBox_Vertex = New System.Windows.Forms.ListBox()
        Me.ComboBox_SubObjects = New System.Windows.Forms.ComboBox()
        Me.PictureBox_Render = New System.Windows.Forms.PictureBox()
        Me.RenderTab = New System.Windows.Forms.TabPage()
        Me.WebBrowser_FileInfo = New System.Windows.Forms.WebBrowser()
        Me.FileInfoTab = New System.Windows.Forms.TabPage()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Button_Browse = New System.Windows.Forms.Button()
        Me.MainTabView = New System.Windows.Forms.TabControl()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.NumericUpDown_Scale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox_Render, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RenderTab.SuspendLayout()
        Me.FileInfoTab.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.MainTabView.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(833, 46)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "Sichern"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckBox_Selection
        '
        Me.CheckBox_Selection.AutoSize = True
        Me.CheckBox_Selection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_Selection.Location = New System.Drawing.Point(988, 162)
        Me.CheckBox_Selection.Name = "CheckBox_Selection"
        Me.CheckBox_Selection.Size = New System.Drawing.Size(104, 17)
        Me.CheckBox_Selection.TabIndex = 22
        Me.CheckBox_Selection.Text = "Object Selection"
        Me.CheckBox_Selection.UseVisualStyleBackColor = True
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BeendenToolStripMenuItem})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.DateiToolStripMenuItem.Text = "Datei"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'CheckBox_Cull
        '
        Me.CheckBox_Cull.AutoSize = True
        Me.CheckBox_Cull.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_Cull.Location = New System.Drawing.Point(864, 162)
        Me.CheckBox_Cull.Name = "CheckBox_Cull"
        Me.CheckBox_Cull.Size = New System.Drawing.Size(108, 17)
        Me.CheckBox_Cull.TabIndex = 21
        Me.CheckBox_Cull.Text = "Back Face Culling"
        Me.CheckBox_Cull.UseVisualStyleBackColor = True
        '
        'CheckBox_PointView
        '
        Me.CheckBox_PointView.AutoSize = True
        Me.CheckBox_PointView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_PointView.Location = New System.Drawing.Point(467, 46)
        Me.CheckBox_PointView.Name = "CheckBox_PointView"
        Me.CheckBox_PointView.Size = New System.Drawing.Size(75, 17)
        Me.CheckBox_PointView.TabIndex = 20
        Me.CheckBox_PointView.Text = "Point View"
        Me.CheckBox_PointView.UseVisualStyleBackColor = True
        '
        'CheckBox_AntiAlias
        '
        Me.CheckBox_AntiAlias.AutoSize = True
        Me.CheckBox_AntiAlias.Checked = True
        Me.CheckBox_AntiAlias.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_AntiAlias.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_AntiAlias.Location = New System.Drawing.Point(880, 202)
        Me.CheckBox_AntiAlias.Name = "CheckBox_AntiAlias"
        Me.CheckBox_AntiAlias.Size = New System.Drawing.Size(120, 17)
        Me.CheckBox_AntiAlias.TabIndex = 19
        Me.CheckBox_AntiAlias.Text = "Anti-aliased Render"
        Me.CheckBox_AntiAlias.UseVisualStyleBackColor = True
        '
        'Label_File
        '
        Me.Label_File.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_File.Location = New System.Drawing.Point(17, 44)
        Me.Label_File.Name = "Label_File"
        Me.Label_File.Size = New System.Drawing.Size(161, 20)
        Me.Label_File.TabIndex = 18
        Me.Label_File.Text = "File: Linkable"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(195, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Scale:"
        '
        'RadioButton_Move
        '
        Me.RadioButton_Move.AutoSize = True
        Me.RadioButton_Move.Checked = True
        Me.RadioButton_Move.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton_Move.Location = New System.Drawing.Point(332, 42)
        Me.RadioButton_Move.Name = "RadioButton_Move"
        Me.RadioButton_Move.Size = New System.Drawing.Size(51, 17)
        Me.RadioButton_Move.TabIndex = 16
        Me.RadioButton_Move.TabStop = True
        Me.RadioButton_Move.Text = "Move"
        Me.RadioButton_Move.UseVisualStyleBackColor = True
        '
        'RadioButton_Rot
        '
        Me.RadioButton_Rot.AutoSize = True
        Me.RadioButton_Rot.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton_Rot.Location = New System.Drawing.Point(387, 43)
        Me.RadioButton_Rot.Name = "RadioButton_Rot"
        Me.RadioButton_Rot.Size = New System.Drawing.Size(58, 17)
        Me.RadioButton_Rot.TabIndex = 13
        Me.RadioButton_Rot.Text = "Rotate"
        Me.RadioButton_Rot.UseVisualStyleBackColor = True
        '
        'NumericUpDown_Scale
        '
        Me.NumericUpDown_Scale.DecimalPlaces = 2
        Me.NumericUpDown_Scale.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_Scale.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown_Scale.Location = New System.Drawing.Point(234, 42)
        Me.NumericUpDown_Scale.Name = "NumericUpDown_Scale"
        Me.NumericUpDown_Scale.Size = New System.Drawing.Size(84, 21)
        Me.NumericUpDown_Scale.TabIndex = 15
        Me.NumericUpDown_Scale.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'OpenFileDialog_3DS
        '
        Me.OpenFileDialog_3DS.Filter = "3ds [*.3ds]|*.3ds"
        '
        'Timer_Render
        '
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.PictureBox_Render)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(828, 425)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label_TotalTriangles)
        Me.Panel2.Controls.Add(Me.Label_TotalVertices)
        Me.Panel2.Controls.Add(Me.ListBox_Triangle)
        Me.Panel2.Controls.Add(Me.ListBox_Vertex)
        Me.Panel2.Controls.Add(Me.ComboBox_SubObjects)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(561, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(267, 425)
        Me.Panel2.TabIndex = 4
        '
        'Label_TotalTriangles
        '
        Me.Label_TotalTriangles.Location = New System.Drawing.Point(3, 202)
        Me.Label_TotalTriangles.Name = "Label_TotalTriangles"
        Me.Label_TotalTriangles.Size = New System.Drawing.Size(261, 20)
        Me.Label_TotalTriangles.TabIndex = 9
        Me.Label_TotalTriangles.Text = "Total Triangles:"
        '
        'Label_TotalVertices
        '
        Me.Label_TotalVertices.Location = New System.Drawing.Point(3, 2)
        Me.Label_TotalVertices.Name = "Label_TotalVertices"
        Me.Label_TotalVertices.Size = New System.Drawing.Size(261, 20)
        Me.Label_TotalVertices.TabIndex = 8
        Me.Label_TotalVertices.Text = "Total Vertices:"
        '
        'ListBox_Triangle
        '
        Me.ListBox_Triangle.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox_Triangle.FormattingEnabled = True
        Me.ListBox_Triangle.ItemHeight = 14
        Me.ListBox_Triangle.Location = New System.Drawing.Point(0, 225)
        Me.ListBox_Triangle.Name = "ListBox_Triangle"
        Me.ListBox_Triangle.Size = New System.Drawing.Size(264, 158)
        Me.ListBox_Triangle.TabIndex = 5
        '
        'ListBox_Vertex
        '
        Me.ListBox_Vertex.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox_Vertex.FormattingEnabled = True
        Me.ListBox_Vertex.ItemHeight = 14
        Me.ListBox_Vertex.Location = New System.Drawing.Point(0, 25)
        Me.ListBox_Vertex.Name = "ListBox_Vertex"
        Me.ListBox_Vertex.Size = New System.Drawing.Size(264, 144)
        Me.ListBox_Vertex.TabIndex = 4
        '
        'ComboBox_SubObjects
        '
        Me.ComboBox_SubObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_SubObjects.FormattingEnabled = True
        Me.ComboBox_SubObjects.Location = New System.Drawing.Point(3, -33)
        Me.ComboBox_SubObjects.Name = "ComboBox_SubObjects"
        Me.ComboBox_SubObjects.Size = New System.Drawing.Size(190, 21)
        Me.ComboBox_SubObjects.TabIndex = 3
        '
        'PictureBox_Render
        '
        Me.PictureBox_Render.BackColor = System.Drawing.Color.Black
        Me.PictureBox_Render.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox_Render.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Render.Name = "PictureBox_Render"
        Me.PictureBox_Render.Size = New System.Drawing.Size(555, 425)
        Me.PictureBox_Render.TabIndex = 2
        Me.PictureBox_Render.TabStop = False
        '
        'RenderTab
        '
        Me.RenderTab.Controls.Add(Me.Panel1)
        Me.RenderTab.Location = New System.Drawing.Point(4, 22)
        Me.RenderTab.Margin = New System.Windows.Forms.Padding(4)
        Me.RenderTab.Name = "RenderTab"
        Me.RenderTab.Padding = New System.Windows.Forms.Padding(4)
        Me.RenderTab.Size = New System.Drawing.Size(836, 433)
        Me.RenderTab.TabIndex = 1
        Me.RenderTab.Text = "Render View"
        Me.RenderTab.UseVisualStyleBackColor = True
        '
        'WebBrowser_FileInfo
        '
        Me.WebBrowser_FileInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser_FileInfo.Location = New System.Drawing.Point(4, 4)
        Me.WebBrowser_FileInfo.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_FileInfo.Name = "WebBrowser_FileInfo"
        Me.WebBrowser_FileInfo.Size = New System.Drawing.Size(828, 425)
        Me.WebBrowser_FileInfo.TabIndex = 0
        '
        'FileInfoTab
        '
        Me.FileInfoTab.Controls.Add(Me.WebBrowser_FileInfo)
        Me.FileInfoTab.Location = New System.Drawing.Point(4, 22)
        Me.FileInfoTab.Margin = New System.Windows.Forms.Padding(4)
        Me.FileInfoTab.Name = "FileInfoTab"
        Me.FileInfoTab.Padding = New System.Windows.Forms.Padding(4)
        Me.FileInfoTab.Size = New System.Drawing.Size(836, 433)
        Me.FileInfoTab.TabIndex = 0
        Me.FileInfoTab.Text = "File Information"
        Me.FileInfoTab.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1146, 24)
        Me.MenuStrip1.TabIndex = 24
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'Button_Browse
        '
        Me.Button_Browse.Location = New System.Drawing.Point(730, 46)
        Me.Button_Browse.Name = "Button_Browse"
        Me.Button_Browse.Size = New System.Drawing.Size(75, 23)
        Me.Button_Browse.TabIndex = 14
        Me.Button_Browse.Text = "Einladen"
        Me.Button_Browse.UseVisualStyleBackColor = True
        '
        'MainTabView
        '
        Me.MainTabView.Controls.Add(Me.FileInfoTab)
        Me.MainTabView.Controls.Add(Me.RenderTab)
        Me.MainTabView.Location = New System.Drawing.Point(13, 75)
        Me.MainTabView.Margin = New System.Windows.Forms.Padding(4)
        Me.MainTabView.Name = "MainTabView"
        Me.MainTabView.SelectedIndex = 0
        Me.MainTabView.Size = New System.Drawing.Size(844, 459)
        Me.MainTabView.TabIndex = 12
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "3ds [*.3ds]|*.3ds"
        '
        'Timer1
        '
        '
        '_3ds
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1146, 618)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBox_Selection)
        Me.Controls.Add(Me.CheckBox_Cull)
        Me.Controls.Add(Me.CheckBox_PointView)
        Me.Controls.Add(Me.CheckBox_AntiAlias)
        Me.Controls.Add(Me.Label_File)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RadioButton_Move)
        Me.Controls.Add(Me.RadioButton_Rot)
        Me.Controls.Add(Me.NumericUpDown_Scale)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Button_Browse)
        Me.Controls.Add(Me.MainTabView)
        Me.Name = "_3ds"
        Me.Text = "_3ds"
        CType(Me.NumericUpDown_Scale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.PictureBox_Render, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RenderTab.ResumeLayout(False)
        Me.FileInfoTab.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.MainTabView.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBox_Selection As System.Windows.Forms.CheckBox
    Friend WithEvents DateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox_Cull As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_PointView As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_AntiAlias As System.Windows.Forms.CheckBox
    Friend WithEvents Label_File As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton_Move As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Rot As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown_Scale As System.Windows.Forms.NumericUpDown
    Friend WithEvents OpenFileDialog_3DS As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer_Render As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label_TotalTriangles As System.Windows.Forms.Label
    Friend WithEvents Label_TotalVertices As System.Windows.Forms.Label
    Friend WithEvents ListBox_Triangle As System.Windows.Forms.ListBox
    Friend WithEvents ListBox_Vertex As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox_SubObjects As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox_Render As System.Windows.Forms.PictureBox
    Friend WithEvents RenderTab As System.Windows.Forms.TabPage
    Friend WithEvents WebBrowser_FileInfo As System.Windows.Forms.WebBrowser
    Friend WithEvents FileInfoTab As System.Windows.Forms.TabPage
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Button_Browse As System.Windows.Forms.Button
    Friend WithEvents MainTabView As System.Windows.Forms.TabControl
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
