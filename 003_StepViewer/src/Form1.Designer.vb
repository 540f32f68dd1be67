Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.RibbonButton2 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton1 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton3 = New System.Windows.Forms.RibbonButton()
        Me.Ribbon2 = New System.Windows.Forms.Ribbon()
        Me.RibbonSeparator10 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButton7 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton9 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton5 = New System.Windows.Forms.RibbonButton()
        Me.RibbonTab3 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel12 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton12 = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel8 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton14 = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel5 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton6 = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel2 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton8 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton19 = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton18 = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel3 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonComboBox2 = New System.Windows.Forms.RibbonComboBox()
        Me.RibbonLabel5 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel6 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel7 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel8 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel9 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonPanel7 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonLabel2 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonTab1 = New System.Windows.Forms.RibbonTab()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonCheckBox3 = New System.Windows.Forms.RibbonCheckBox()
        Me.RibbonCheckBox4 = New System.Windows.Forms.RibbonCheckBox()
        Me.RibbonCheckBox5 = New System.Windows.Forms.RibbonCheckBox()
        Me.RibbonCheckBox6 = New System.Windows.Forms.RibbonCheckBox()
        Me.RibbonSeparator1 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButton26 = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator3 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButton25 = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator4 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButton24 = New System.Windows.Forms.RibbonButton()
        Me.RibbonLabel35 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonComboBox3 = New System.Windows.Forms.RibbonComboBox()
        Me.RibbonLabel4 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel10 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel11 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel15 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel16 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel17 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel18 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel34 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonSeparator5 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButton23 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton4 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton15 = New System.Windows.Forms.RibbonButton()
        Me.RibbonComboBox1 = New System.Windows.Forms.RibbonComboBox()
        Me.RibbonLabel13 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel14 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel21 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel22 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel23 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel24 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel25 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel26 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel27 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel28 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel29 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel30 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel31 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel32 = New System.Windows.Forms.RibbonLabel()
        Me.Bearbeiten = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel4 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton13 = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator2 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonLabel19 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel20 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonSeparator6 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonLabel36 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonSeparator7 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonSeparator8 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButton21 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton20 = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator9 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonLabel37 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel65 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonPanel9 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton22 = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel10 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonLabel33 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonTab2 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel6 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonLabel73 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel74 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonPanel13 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonLabel12 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel76 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel75 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel77 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonLabel3 = New System.Windows.Forms.RibbonLabel()
        Me.RibbonTextBox3 = New System.Windows.Forms.RibbonTextBox()
        Me.RibbonOrbRecentItem1 = New System.Windows.Forms.RibbonOrbRecentItem()
        Me.RibbonButton11 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton16 = New System.Windows.Forms.RibbonButton()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.RibbonOrbMenuItem1 = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RenderPanel = New System.Windows.Forms.Panel()
        Me.RibbonLabel1 = New System.Windows.Forms.RibbonLabel()
        Me.AboutOrbMenuItem = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RenderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonButton2
        '
        Me.RibbonButton2.Image = CType(resources.GetObject("RibbonButton2.Image"), System.Drawing.Image)
        Me.RibbonButton2.SmallImage = CType(resources.GetObject("RibbonButton2.SmallImage"), System.Drawing.Image)
        Me.RibbonButton2.Text = "RibbonButton2"
        '
        'RibbonButton1
        '
        Me.RibbonButton1.Image = CType(resources.GetObject("RibbonButton1.Image"), System.Drawing.Image)
        Me.RibbonButton1.SmallImage = CType(resources.GetObject("RibbonButton1.SmallImage"), System.Drawing.Image)
        Me.RibbonButton1.Text = "RibbonButton1"
        '
        'RibbonButton3
        '
        Me.RibbonButton3.Image = CType(resources.GetObject("RibbonButton3.Image"), System.Drawing.Image)
        Me.RibbonButton3.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton3.SmallImage = CType(resources.GetObject("RibbonButton3.SmallImage"), System.Drawing.Image)
        Me.RibbonButton3.Text = "RibbonButton3"
        '
        'Ribbon2
        '
        Me.Ribbon2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Ribbon2.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon2.Minimized = False
        Me.Ribbon2.Name = "Ribbon2"
        '
        '
        '
        Me.Ribbon2.OrbDropDown.BorderRoundness = 8
        Me.Ribbon2.OrbDropDown.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon2.OrbDropDown.MenuItems.Add(Me.RibbonSeparator10)
        Me.Ribbon2.OrbDropDown.Name = ""
        Me.Ribbon2.OrbDropDown.Size = New System.Drawing.Size(527, 75)
        Me.Ribbon2.OrbDropDown.TabIndex = 0
        Me.Ribbon2.OrbImage = CType(resources.GetObject("Ribbon2.OrbImage"), System.Drawing.Image)
        '
        '
        '
        Me.Ribbon2.QuickAcessToolbar.Items.Add(Me.RibbonButton7)
        Me.Ribbon2.QuickAcessToolbar.Items.Add(Me.RibbonButton9)
        Me.Ribbon2.QuickAcessToolbar.Items.Add(Me.RibbonButton5)
        Me.Ribbon2.Size = New System.Drawing.Size(1272, 132)
        Me.Ribbon2.TabIndex = 4
        Me.Ribbon2.Tabs.Add(Me.RibbonTab3)
        Me.Ribbon2.Tabs.Add(Me.RibbonTab1)
        Me.Ribbon2.Tabs.Add(Me.Bearbeiten)
        Me.Ribbon2.Tabs.Add(Me.RibbonTab2)
        Me.Ribbon2.TabsMargin = New System.Windows.Forms.Padding(12, 26, 20, 0)
        Me.Ribbon2.Text = "Ribbon2"
        '
        'RibbonButton7
        '
        Me.RibbonButton7.Image = CType(resources.GetObject("RibbonButton7.Image"), System.Drawing.Image)
        Me.RibbonButton7.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton7.SmallImage = CType(resources.GetObject("RibbonButton7.SmallImage"), System.Drawing.Image)
        Me.RibbonButton7.Text = "RibbonButton7"
        Me.RibbonButton7.ToolTipTitle = "FEM/MUP einladen"
        '
        'RibbonButton9
        '
        Me.RibbonButton9.Image = CType(resources.GetObject("RibbonButton9.Image"), System.Drawing.Image)
        Me.RibbonButton9.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton9.SmallImage = CType(resources.GetObject("RibbonButton9.SmallImage"), System.Drawing.Image)
        Me.RibbonButton9.Text = "RibbonButton9"
        Me.RibbonButton9.ToolTip = "FEM sichern"
        '
        'RibbonButton5
        '
        Me.RibbonButton5.Image = CType(resources.GetObject("RibbonButton5.Image"), System.Drawing.Image)
        Me.RibbonButton5.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton5.SmallImage = CType(resources.GetObject("RibbonButton5.SmallImage"), System.Drawing.Image)
        Me.RibbonButton5.Text = "RibbonButton5"
        Me.RibbonButton5.ToolTip = "Beenden"
        '
        'RibbonTab3
        '
        Me.RibbonTab3.Panels.Add(Me.RibbonPanel12)
        Me.RibbonTab3.Panels.Add(Me.RibbonPanel8)
        Me.RibbonTab3.Panels.Add(Me.RibbonPanel5)
        Me.RibbonTab3.Panels.Add(Me.RibbonPanel2)
        Me.RibbonTab3.Panels.Add(Me.RibbonPanel1)
        Me.RibbonTab3.Panels.Add(Me.RibbonPanel3)
        Me.RibbonTab3.Panels.Add(Me.RibbonPanel7)
        Me.RibbonTab3.Text = "File"
        '
        'RibbonPanel12
        '
        Me.RibbonPanel12.Items.Add(Me.RibbonButton12)
        Me.RibbonPanel12.Text = "Load"
        '
        'RibbonButton12
        '
        Me.RibbonButton12.Image = CType(resources.GetObject("RibbonButton12.Image"), System.Drawing.Image)
        Me.RibbonButton12.SmallImage = CType(resources.GetObject("RibbonButton12.SmallImage"), System.Drawing.Image)
        '
        'RibbonPanel8
        '
        Me.RibbonPanel8.Items.Add(Me.RibbonButton14)
        Me.RibbonPanel8.Text = "Save"
        '
        'RibbonButton14
        '
        Me.RibbonButton14.Image = CType(resources.GetObject("RibbonButton14.Image"), System.Drawing.Image)
        Me.RibbonButton14.SmallImage = CType(resources.GetObject("RibbonButton14.SmallImage"), System.Drawing.Image)
        '
        'RibbonPanel5
        '
        Me.RibbonPanel5.Items.Add(Me.RibbonButton6)
        Me.RibbonPanel5.Text = "Import"
        '
        'RibbonButton6
        '
        Me.RibbonButton6.Image = CType(resources.GetObject("RibbonButton6.Image"), System.Drawing.Image)
        Me.RibbonButton6.SmallImage = CType(resources.GetObject("RibbonButton6.SmallImage"), System.Drawing.Image)
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.Items.Add(Me.RibbonButton8)
        Me.RibbonPanel2.Text = "Export"
        '
        'RibbonButton8
        '
        Me.RibbonButton8.DropDownItems.Add(Me.RibbonButton19)
        Me.RibbonButton8.Image = CType(resources.GetObject("RibbonButton8.Image"), System.Drawing.Image)
        Me.RibbonButton8.SmallImage = CType(resources.GetObject("RibbonButton8.SmallImage"), System.Drawing.Image)
        '
        'RibbonButton19
        '
        Me.RibbonButton19.Image = CType(resources.GetObject("RibbonButton19.Image"), System.Drawing.Image)
        Me.RibbonButton19.SmallImage = CType(resources.GetObject("RibbonButton19.SmallImage"), System.Drawing.Image)
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.Items.Add(Me.RibbonButton18)
        Me.RibbonPanel1.Text = "Pathes"
        '
        'RibbonButton18
        '
        Me.RibbonButton18.Image = CType(resources.GetObject("RibbonButton18.Image"), System.Drawing.Image)
        Me.RibbonButton18.SmallImage = CType(resources.GetObject("RibbonButton18.SmallImage"), System.Drawing.Image)
        '
        'RibbonPanel3
        '
        Me.RibbonPanel3.Items.Add(Me.RibbonComboBox2)
        Me.RibbonPanel3.Text = "Last open File"
        '
        'RibbonComboBox2
        '
        Me.RibbonComboBox2.DropDownItems.Add(Me.RibbonLabel5)
        Me.RibbonComboBox2.DropDownItems.Add(Me.RibbonLabel6)
        Me.RibbonComboBox2.DropDownItems.Add(Me.RibbonLabel7)
        Me.RibbonComboBox2.DropDownItems.Add(Me.RibbonLabel8)
        Me.RibbonComboBox2.DropDownItems.Add(Me.RibbonLabel9)
        Me.RibbonComboBox2.TextBoxText = ""
        Me.RibbonComboBox2.TextBoxWidth = 330
        '
        'RibbonPanel7
        '
        Me.RibbonPanel7.Items.Add(Me.RibbonLabel2)
        Me.RibbonPanel7.Text = "Editor"
        '
        'RibbonLabel2
        '
        Me.RibbonLabel2.Text = "Editor"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Panels.Add(Me.ToolStripStatusLabel1)
        Me.RibbonTab1.Text = "View"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonCheckBox3)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonCheckBox4)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonCheckBox5)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonCheckBox6)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonSeparator1)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonButton26)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonSeparator3)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonButton25)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonSeparator4)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonButton24)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonLabel35)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonComboBox3)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonSeparator5)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonButton23)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonButton4)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonButton15)
        Me.ToolStripStatusLabel1.Items.Add(Me.RibbonComboBox1)
        Me.ToolStripStatusLabel1.Text = "Info"
        '
        'RibbonCheckBox3
        '
        Me.RibbonCheckBox3.Checked = True
        Me.RibbonCheckBox3.Style = System.Windows.Forms.RibbonCheckBox.CheckBoxStyle.ToggleSwitch
        Me.RibbonCheckBox3.Text = "Rendering"
        '
        'RibbonCheckBox4
        '
        Me.RibbonCheckBox4.Style = System.Windows.Forms.RibbonCheckBox.CheckBoxStyle.ToggleSwitch
        Me.RibbonCheckBox4.Text = "with Mesh"
        '
        'RibbonCheckBox5
        '
        Me.RibbonCheckBox5.Style = System.Windows.Forms.RibbonCheckBox.CheckBoxStyle.ToggleSwitch
        Me.RibbonCheckBox5.Text = "Wire Mesh"
        '
        'RibbonCheckBox6
        '
        Me.RibbonCheckBox6.Text = "with Edges"
        '
        'RibbonButton26
        '
        Me.RibbonButton26.Image = CType(resources.GetObject("RibbonButton26.Image"), System.Drawing.Image)
        Me.RibbonButton26.SmallImage = CType(resources.GetObject("RibbonButton26.SmallImage"), System.Drawing.Image)
        Me.RibbonButton26.Text = "Part-Modus"
        '
        'RibbonButton25
        '
        Me.RibbonButton25.Image = CType(resources.GetObject("RibbonButton25.Image"), System.Drawing.Image)
        Me.RibbonButton25.SmallImage = CType(resources.GetObject("RibbonButton25.SmallImage"), System.Drawing.Image)
        Me.RibbonButton25.Text = "Edge-Modus"
        '
        'RibbonButton24
        '
        Me.RibbonButton24.Image = CType(resources.GetObject("RibbonButton24.Image"), System.Drawing.Image)
        Me.RibbonButton24.SmallImage = CType(resources.GetObject("RibbonButton24.SmallImage"), System.Drawing.Image)
        Me.RibbonButton24.Text = "Node-Modus"
        '
        'RibbonLabel35
        '
        Me.RibbonLabel35.Text = "Triangle-Modus"
        '
        'RibbonComboBox3
        '
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel4)
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel10)
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel11)
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel15)
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel16)
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel17)
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel18)
        Me.RibbonComboBox3.DropDownItems.Add(Me.RibbonLabel34)
        Me.RibbonComboBox3.Text = "Shading"
        Me.RibbonComboBox3.TextBoxText = "50%"
        Me.RibbonComboBox3.TextBoxWidth = 44
        '
        'RibbonLabel4
        '
        Me.RibbonLabel4.Text = "0%"
        '
        'RibbonLabel10
        '
        Me.RibbonLabel10.Text = "10%"
        '
        'RibbonLabel11
        '
        Me.RibbonLabel11.Text = "20%"
        '
        'RibbonLabel15
        '
        Me.RibbonLabel15.Text = "30%"
        '
        'RibbonLabel16
        '
        Me.RibbonLabel16.Text = "40%"
        '
        'RibbonLabel17
        '
        Me.RibbonLabel17.Text = "50%"
        '
        'RibbonLabel18
        '
        Me.RibbonLabel18.Text = "60%"
        '
        'RibbonLabel34
        '
        Me.RibbonLabel34.Text = "70%"
        '
        'RibbonButton23
        '
        Me.RibbonButton23.Image = CType(resources.GetObject("RibbonButton23.Image"), System.Drawing.Image)
        Me.RibbonButton23.SmallImage = CType(resources.GetObject("RibbonButton23.SmallImage"), System.Drawing.Image)
        Me.RibbonButton23.Text = "Main-View"
        '
        'RibbonButton4
        '
        Me.RibbonButton4.Image = CType(resources.GetObject("RibbonButton4.Image"), System.Drawing.Image)
        Me.RibbonButton4.SmallImage = CType(resources.GetObject("RibbonButton4.SmallImage"), System.Drawing.Image)
        Me.RibbonButton4.Text = "Last-View"
        '
        'RibbonButton15
        '
        Me.RibbonButton15.Image = CType(resources.GetObject("RibbonButton15.Image"), System.Drawing.Image)
        Me.RibbonButton15.SmallImage = CType(resources.GetObject("RibbonButton15.SmallImage"), System.Drawing.Image)
        Me.RibbonButton15.Text = "Zoomen"
        '
        'RibbonComboBox1
        '
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel13)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel14)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel21)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel22)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel23)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel24)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel25)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel26)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel27)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel28)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel29)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel30)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel31)
        Me.RibbonComboBox1.DropDownItems.Add(Me.RibbonLabel32)
        Me.RibbonComboBox1.Text = "Main-View"
        Me.RibbonComboBox1.TextBoxText = " 1.   Main View New"
        Me.RibbonComboBox1.TextBoxWidth = 150
        '
        'RibbonLabel13
        '
        Me.RibbonLabel13.Text = " 1.   Main View New"
        '
        'RibbonLabel14
        '
        Me.RibbonLabel14.Text = " 2.   Last-View New"
        '
        'RibbonLabel21
        '
        Me.RibbonLabel21.Text = " 3.   Bottom"
        '
        'RibbonLabel22
        '
        Me.RibbonLabel22.Text = " 4.   Top"
        '
        'RibbonLabel23
        '
        Me.RibbonLabel23.Text = " 4.   Rear"
        '
        'RibbonLabel24
        '
        Me.RibbonLabel24.Text = " 5.   Backside"
        '
        'RibbonLabel25
        '
        Me.RibbonLabel25.Text = " 6.   Left"
        '
        'RibbonLabel26
        '
        Me.RibbonLabel26.Text = " 8.   Right"
        '
        'RibbonLabel27
        '
        Me.RibbonLabel27.Text = " 9.  South-East-View"
        '
        'RibbonLabel28
        '
        Me.RibbonLabel28.Text = "10.  South-West-View"
        '
        'RibbonLabel29
        '
        Me.RibbonLabel29.Text = "11.  North-West-View"
        '
        'RibbonLabel30
        '
        Me.RibbonLabel30.Text = "12.  North-East-View"
        '
        'RibbonLabel31
        '
        Me.RibbonLabel31.Text = "13.  Right-Handed"
        '
        'RibbonLabel32
        '
        Me.RibbonLabel32.Text = "14.  Left-Handed"
        '
        'Bearbeiten
        '
        Me.Bearbeiten.Panels.Add(Me.RibbonPanel4)
        Me.Bearbeiten.Panels.Add(Me.RibbonPanel9)
        Me.Bearbeiten.Panels.Add(Me.RibbonPanel10)
        Me.Bearbeiten.Text = "Edit"
        '
        'RibbonPanel4
        '
        Me.RibbonPanel4.Items.Add(Me.RibbonButton13)
        Me.RibbonPanel4.Items.Add(Me.RibbonSeparator2)
        Me.RibbonPanel4.Items.Add(Me.RibbonLabel19)
        Me.RibbonPanel4.Items.Add(Me.RibbonLabel20)
        Me.RibbonPanel4.Items.Add(Me.RibbonSeparator6)
        Me.RibbonPanel4.Items.Add(Me.RibbonLabel36)
        Me.RibbonPanel4.Items.Add(Me.RibbonSeparator7)
        Me.RibbonPanel4.Items.Add(Me.RibbonSeparator8)
        Me.RibbonPanel4.Items.Add(Me.RibbonButton21)
        Me.RibbonPanel4.Items.Add(Me.RibbonButton20)
        Me.RibbonPanel4.Items.Add(Me.RibbonSeparator9)
        Me.RibbonPanel4.Items.Add(Me.RibbonLabel37)
        Me.RibbonPanel4.Items.Add(Me.RibbonLabel65)
        Me.RibbonPanel4.Text = "Info"
        '
        'RibbonButton13
        '
        Me.RibbonButton13.Image = CType(resources.GetObject("RibbonButton13.Image"), System.Drawing.Image)
        Me.RibbonButton13.SmallImage = CType(resources.GetObject("RibbonButton13.SmallImage"), System.Drawing.Image)
        Me.RibbonButton13.Text = "Assemblies/Parts/Edges"
        '
        'RibbonLabel19
        '
        Me.RibbonLabel19.Text = "Coordinates"
        '
        'RibbonLabel20
        '
        Me.RibbonLabel20.Text = "Coordinate-Factor"
        '
        'RibbonLabel36
        '
        Me.RibbonLabel36.Text = "Triangles"
        '
        'RibbonButton21
        '
        Me.RibbonButton21.Image = CType(resources.GetObject("RibbonButton21.Image"), System.Drawing.Image)
        Me.RibbonButton21.SmallImage = CType(resources.GetObject("RibbonButton21.SmallImage"), System.Drawing.Image)
        Me.RibbonButton21.Text = "Measure"
        '
        'RibbonButton20
        '
        Me.RibbonButton20.Text = "Text"
        '
        'RibbonLabel37
        '
        Me.RibbonLabel37.Text = "Model-Infos"
        '
        'RibbonLabel65
        '
        Me.RibbonLabel65.Text = "Lenght/Height"
        '
        'RibbonPanel9
        '
        Me.RibbonPanel9.Items.Add(Me.RibbonButton22)
        Me.RibbonPanel9.Text = "Setting"
        '
        'RibbonButton22
        '
        Me.RibbonButton22.Image = CType(resources.GetObject("RibbonButton22.Image"), System.Drawing.Image)
        Me.RibbonButton22.SmallImage = CType(resources.GetObject("RibbonButton22.SmallImage"), System.Drawing.Image)
        '
        'RibbonPanel10
        '
        Me.RibbonPanel10.Items.Add(Me.RibbonLabel33)
        Me.RibbonPanel10.Text = "Face-Reducer"
        '
        'RibbonLabel33
        '
        Me.RibbonLabel33.Text = "MeshSimplify"
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Panels.Add(Me.RibbonPanel6)
        Me.RibbonTab2.Panels.Add(Me.RibbonPanel13)
        Me.RibbonTab2.Text = "Animation"
        '
        'RibbonPanel6
        '
        Me.RibbonPanel6.Items.Add(Me.RibbonLabel73)
        Me.RibbonPanel6.Items.Add(Me.RibbonLabel74)
        Me.RibbonPanel6.Text = "Samples"
        '
        'RibbonLabel73
        '
        Me.RibbonLabel73.Text = "Load Animation"
        '
        'RibbonLabel74
        '
        Me.RibbonLabel74.Text = "Save Animation"
        '
        'RibbonPanel13
        '
        Me.RibbonPanel13.Items.Add(Me.RibbonLabel12)
        Me.RibbonPanel13.Items.Add(Me.RibbonLabel76)
        Me.RibbonPanel13.Items.Add(Me.RibbonLabel75)
        Me.RibbonPanel13.Items.Add(Me.RibbonLabel77)
        Me.RibbonPanel13.Text = "Animations"
        '
        'RibbonLabel12
        '
        Me.RibbonLabel12.Text = "Setting"
        '
        'RibbonLabel76
        '
        Me.RibbonLabel76.Text = "Start"
        '
        'RibbonLabel75
        '
        Me.RibbonLabel75.Text = "Quit"
        '
        'RibbonLabel77
        '
        Me.RibbonLabel77.Text = "Select"
        '
        'RibbonLabel3
        '
        Me.RibbonLabel3.Text = "Netz glätten"
        '
        'RibbonTextBox3
        '
        Me.RibbonTextBox3.Text = "Blue % ="
        Me.RibbonTextBox3.TextBoxText = ""
        '
        'RibbonOrbRecentItem1
        '
        Me.RibbonOrbRecentItem1.Image = CType(resources.GetObject("RibbonOrbRecentItem1.Image"), System.Drawing.Image)
        CType(Me.RibbonOrbRecentItem1, System.Windows.Forms.RibbonButton).SmallImage = CType(resources.GetObject("RibbonOrbRecentItem1.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbRecentItem1.Text = "RibbonOrbRecentItem1"
        '
        'RibbonButton11
        '
        Me.RibbonButton11.Image = CType(resources.GetObject("RibbonButton11.Image"), System.Drawing.Image)
        Me.RibbonButton11.SmallImage = CType(resources.GetObject("RibbonButton11.SmallImage"), System.Drawing.Image)
        Me.RibbonButton11.Text = "Beleuchtung"
        '
        'RibbonButton16
        '
        Me.RibbonButton16.Image = CType(resources.GetObject("RibbonButton16.Image"), System.Drawing.Image)
        Me.RibbonButton16.SmallImage = CType(resources.GetObject("RibbonButton16.SmallImage"), System.Drawing.Image)
        '
        'Timer2
        '
        Me.Timer2.Interval = 1
        '
        'Timer3
        '
        Me.Timer3.Interval = 1
        '
        'Timer4
        '
        Me.Timer4.Interval = 1
        '
        'RibbonOrbMenuItem1
        '
        CType(Me.RibbonOrbMenuItem1, System.Windows.Forms.RibbonButton).DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItem1.Image = CType(resources.GetObject("RibbonOrbMenuItem1.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItem1.SmallImage = CType(resources.GetObject("RibbonOrbMenuItem1.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItem1.Text = "RibbonOrbMenuItem1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 437)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(37, 437)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(57, 437)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'RenderPanel
        '
        Me.RenderPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.RenderPanel.Controls.Add(Me.Label2)
        Me.RenderPanel.Controls.Add(Me.Label3)
        Me.RenderPanel.Controls.Add(Me.Label1)
        Me.RenderPanel.Controls.Add(Me.Label4)
        Me.RenderPanel.Location = New System.Drawing.Point(1, 131)
        Me.RenderPanel.Name = "RenderPanel"
        Me.RenderPanel.Size = New System.Drawing.Size(988, 462)
        Me.RenderPanel.TabIndex = 5
        '
        'RibbonLabel1
        '
        Me.RibbonLabel1.Text = "(C) 2017 by VALDEZO-Software"
        '
        'AboutOrbMenuItem
        '
        CType(Me.AboutOrbMenuItem, System.Windows.Forms.RibbonButton).DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        CType(Me.AboutOrbMenuItem, System.Windows.Forms.RibbonButton).DropDownItems.Add(Me.RibbonLabel1)
        Me.AboutOrbMenuItem.Image = CType(resources.GetObject("a.Image"), System.Drawing.Image)
        Me.AboutOrbMenuItem.SmallImage = CType(resources.GetObject("a.SmallImage"), System.Drawing.Image)
        Me.AboutOrbMenuItem.Text = "RibbonOrbMenuItem1"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1272, 733)
        Me.Controls.Add(Me.RenderPanel)
        Me.Controls.Add(Me.Ribbon2)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CAD-Viewer STEPView"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.RenderPanel.ResumeLayout(False)
        Me.RenderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
