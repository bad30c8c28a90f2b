Partial Class Form2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.Tel2Box = New System.Windows.Forms.TextBox
        Me.Tel3Box = New System.Windows.Forms.TextBox
        Me.Tel1Box = New System.Windows.Forms.TextBox
        Me.Tel4Box = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.MyIPLabel = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripReadButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSendButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.ИзпратиСамоВременатаToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ИзпратиСамоТелефонитеToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ИзпратиВсичкоToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.RSSIBar = New System.Windows.Forms.ToolStripProgressBar
        Me.ULabel = New System.Windows.Forms.ToolStripLabel
        Me.ZCButton1 = New System.Windows.Forms.ToolStripButton
        Me.NewCodeLabel = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripCloseConnection = New System.Windows.Forms.ToolStripButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.NCycBox = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.TZ1Box = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.OT1CheckBox = New System.Windows.Forms.CheckBox
        Me.TEBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TBBox = New System.Windows.Forms.TextBox
        Me.BATTCheckBox = New System.Windows.Forms.CheckBox
        Me.ACCheckBox = New System.Windows.Forms.CheckBox
        Me.TUsedBox = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TPBox = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ProgressLabel = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label25 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label24 = New System.Windows.Forms.Label
        Me.CoutBox1 = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Tel9A = New System.Windows.Forms.CheckBox
        Me.Tel8A = New System.Windows.Forms.CheckBox
        Me.Tel7A = New System.Windows.Forms.CheckBox
        Me.Tel6A = New System.Windows.Forms.CheckBox
        Me.Tel5A = New System.Windows.Forms.CheckBox
        Me.Tel4A = New System.Windows.Forms.CheckBox
        Me.Tel3A = New System.Windows.Forms.CheckBox
        Me.Tel2A = New System.Windows.Forms.CheckBox
        Me.Tel1A = New System.Windows.Forms.CheckBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.EButton = New System.Windows.Forms.Button
        Me.Tel9D = New System.Windows.Forms.CheckBox
        Me.Tel9E = New System.Windows.Forms.CheckBox
        Me.Tel8D = New System.Windows.Forms.CheckBox
        Me.Tel8E = New System.Windows.Forms.CheckBox
        Me.Tel7D = New System.Windows.Forms.CheckBox
        Me.Tel7E = New System.Windows.Forms.CheckBox
        Me.Tel6D = New System.Windows.Forms.CheckBox
        Me.Tel6E = New System.Windows.Forms.CheckBox
        Me.Tel5D = New System.Windows.Forms.CheckBox
        Me.Tel5E = New System.Windows.Forms.CheckBox
        Me.Tel4D = New System.Windows.Forms.CheckBox
        Me.Tel4E = New System.Windows.Forms.CheckBox
        Me.Tel3D = New System.Windows.Forms.CheckBox
        Me.Tel3E = New System.Windows.Forms.CheckBox
        Me.Tel2D = New System.Windows.Forms.CheckBox
        Me.Tel2E = New System.Windows.Forms.CheckBox
        Me.Tel1D = New System.Windows.Forms.CheckBox
        Me.Tel1E = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Tel9Box = New System.Windows.Forms.TextBox
        Me.Tel8Box = New System.Windows.Forms.TextBox
        Me.Tel7Box = New System.Windows.Forms.TextBox
        Me.Tel6Box = New System.Windows.Forms.TextBox
        Me.AppBox = New System.Windows.Forms.TextBox
        Me.Tel5Box = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.DialogBox = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.myList = New System.Windows.Forms.ListBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.ToolStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tel2Box
        '
        Me.Tel2Box.Enabled = False
        Me.Tel2Box.Location = New System.Drawing.Point(48, 106)
        Me.Tel2Box.Name = "Tel2Box"
        Me.Tel2Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel2Box.TabIndex = 7
        Me.Tel2Box.Tag = "2"
        '
        'Tel3Box
        '
        Me.Tel3Box.Enabled = False
        Me.Tel3Box.Location = New System.Drawing.Point(48, 132)
        Me.Tel3Box.Name = "Tel3Box"
        Me.Tel3Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel3Box.TabIndex = 8
        Me.Tel3Box.Tag = "3"
        '
        'Tel1Box
        '
        Me.Tel1Box.Enabled = False
        Me.Tel1Box.Location = New System.Drawing.Point(48, 80)
        Me.Tel1Box.Name = "Tel1Box"
        Me.Tel1Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel1Box.TabIndex = 9
        Me.Tel1Box.Tag = "1"
        '
        'Tel4Box
        '
        Me.Tel4Box.Enabled = False
        Me.Tel4Box.Location = New System.Drawing.Point(48, 158)
        Me.Tel4Box.Name = "Tel4Box"
        Me.Tel4Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel4Box.TabIndex = 10
        Me.Tel4Box.Tag = "4"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 236)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Тестов SMS /ч"
        '
        'MyIPLabel
        '
        Me.MyIPLabel.AutoSize = True
        Me.MyIPLabel.Location = New System.Drawing.Point(4, 58)
        Me.MyIPLabel.Name = "MyIPLabel"
        Me.MyIPLabel.Size = New System.Drawing.Size(90, 13)
        Me.MyIPLabel.TabIndex = 14
        Me.MyIPLabel.Text = "Общо Телефони"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.SaveToolStripButton, Me.toolStripSeparator, Me.ToolStripReadButton, Me.ToolStripSendButton, Me.ToolStripSeparator1, Me.RSSIBar, Me.ULabel, Me.ZCButton1, Me.NewCodeLabel, Me.ToolStripCloseConnection})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(580, 25)
        Me.ToolStrip1.TabIndex = 20
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolStripButton.Image = CType(resources.GetObject("NewToolStripButton.Image"), System.Drawing.Image)
        Me.NewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripButton.Name = "NewToolStripButton"
        Me.NewToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NewToolStripButton.Text = "&New"
        Me.NewToolStripButton.ToolTipText = "Нов файл"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = CType(resources.GetObject("OpenToolStripButton.Image"), System.Drawing.Image)
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenToolStripButton.Text = "&Open"
        Me.OpenToolStripButton.ToolTipText = "Прочети локален файл"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = CType(resources.GetObject("SaveToolStripButton.Image"), System.Drawing.Image)
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveToolStripButton.Text = "&Save"
        Me.SaveToolStripButton.ToolTipText = "Запиши в локален файл"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripReadButton
        '
        Me.ToolStripReadButton.AutoSize = False
        Me.ToolStripReadButton.BackColor = System.Drawing.Color.Aqua
        Me.ToolStripReadButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripReadButton.Image = CType(resources.GetObject("ToolStripReadButton.Image"), System.Drawing.Image)
        Me.ToolStripReadButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripReadButton.Name = "ToolStripReadButton"
        Me.ToolStripReadButton.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripReadButton.Text = "ToolStripButton1"
        Me.ToolStripReadButton.ToolTipText = "Изтегли настройките"
        '
        'ToolStripSendButton
        '
        Me.ToolStripSendButton.BackColor = System.Drawing.Color.Red
        Me.ToolStripSendButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSendButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ИзпратиСамоВременатаToolStripMenuItem, Me.ИзпратиСамоТелефонитеToolStripMenuItem, Me.ИзпратиВсичкоToolStripMenuItem})
        Me.ToolStripSendButton.Image = CType(resources.GetObject("ToolStripSendButton.Image"), System.Drawing.Image)
        Me.ToolStripSendButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSendButton.Name = "ToolStripSendButton"
        Me.ToolStripSendButton.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripSendButton.ToolTipText = "Изпрати настройките"
        '
        'ИзпратиСамоВременатаToolStripMenuItem
        '
        Me.ИзпратиСамоВременатаToolStripMenuItem.Name = "ИзпратиСамоВременатаToolStripMenuItem"
        Me.ИзпратиСамоВременатаToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ИзпратиСамоВременатаToolStripMenuItem.Text = "Изпрати само времената"
        '
        'ИзпратиСамоТелефонитеToolStripMenuItem
        '
        Me.ИзпратиСамоТелефонитеToolStripMenuItem.Name = "ИзпратиСамоТелефонитеToolStripMenuItem"
        Me.ИзпратиСамоТелефонитеToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ИзпратиСамоТелефонитеToolStripMenuItem.Text = "Изпрати само телефоните"
        '
        'ИзпратиВсичкоToolStripMenuItem
        '
        Me.ИзпратиВсичкоToolStripMenuItem.Name = "ИзпратиВсичкоToolStripMenuItem"
        Me.ИзпратиВсичкоToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ИзпратиВсичкоToolStripMenuItem.Text = "Изпрати всичко"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'RSSIBar
        '
        Me.RSSIBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RSSIBar.Maximum = 33
        Me.RSSIBar.Name = "RSSIBar"
        Me.RSSIBar.Size = New System.Drawing.Size(100, 22)
        Me.RSSIBar.ToolTipText = "GSM"
        '
        'ULabel
        '
        Me.ULabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ULabel.Name = "ULabel"
        Me.ULabel.Size = New System.Drawing.Size(23, 22)
        Me.ULabel.Text = "U="
        '
        'ZCButton1
        '
        Me.ZCButton1.AutoSize = False
        Me.ZCButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZCButton1.Image = CType(resources.GetObject("ZCButton1.Image"), System.Drawing.Image)
        Me.ZCButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZCButton1.Name = "ZCButton1"
        Me.ZCButton1.Size = New System.Drawing.Size(29, 22)
        Me.ZCButton1.Text = "Нулиране Броячи"
        Me.ZCButton1.ToolTipText = "Нулирай всички броячи"
        '
        'NewCodeLabel
        '
        Me.NewCodeLabel.BackColor = System.Drawing.Color.Gold
        Me.NewCodeLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.NewCodeLabel.ForeColor = System.Drawing.Color.Red
        Me.NewCodeLabel.Name = "NewCodeLabel"
        Me.NewCodeLabel.Size = New System.Drawing.Size(0, 22)
        '
        'ToolStripCloseConnection
        '
        Me.ToolStripCloseConnection.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripCloseConnection.AutoSize = False
        Me.ToolStripCloseConnection.BackColor = System.Drawing.Color.Red
        Me.ToolStripCloseConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripCloseConnection.Image = CType(resources.GetObject("ToolStripCloseConnection.Image"), System.Drawing.Image)
        Me.ToolStripCloseConnection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripCloseConnection.Name = "ToolStripCloseConnection"
        Me.ToolStripCloseConnection.Size = New System.Drawing.Size(50, 22)
        Me.ToolStripCloseConnection.Text = "Затвори"
        Me.ToolStripCloseConnection.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.ToolStripCloseConnection.ToolTipText = "Затвори връзката"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.Panel2.Controls.Add(Me.NCycBox)
        Me.Panel2.Controls.Add(Me.Label19)
        Me.Panel2.Controls.Add(Me.TZ1Box)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.OT1CheckBox)
        Me.Panel2.Controls.Add(Me.TEBox)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.TBBox)
        Me.Panel2.Controls.Add(Me.BATTCheckBox)
        Me.Panel2.Controls.Add(Me.ACCheckBox)
        Me.Panel2.Controls.Add(Me.TUsedBox)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.TPBox)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.MyIPLabel)
        Me.Panel2.Location = New System.Drawing.Point(4, 39)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(156, 262)
        Me.Panel2.TabIndex = 21
        '
        'NCycBox
        '
        Me.NCycBox.Location = New System.Drawing.Point(121, 80)
        Me.NCycBox.Name = "NCycBox"
        Me.NCycBox.Size = New System.Drawing.Size(31, 20)
        Me.NCycBox.TabIndex = 64
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(4, 83)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(111, 13)
        Me.Label19.TabIndex = 63
        Me.Label19.Text = "Брой цикли звънене"
        '
        'TZ1Box
        '
        Me.TZ1Box.Location = New System.Drawing.Point(108, 154)
        Me.TZ1Box.Name = "TZ1Box"
        Me.TZ1Box.Size = New System.Drawing.Size(44, 20)
        Me.TZ1Box.TabIndex = 31
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 157)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 13)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "От етаж до етаж /с"
        '
        'OT1CheckBox
        '
        Me.OT1CheckBox.AutoSize = True
        Me.OT1CheckBox.Location = New System.Drawing.Point(137, 184)
        Me.OT1CheckBox.Name = "OT1CheckBox"
        Me.OT1CheckBox.Size = New System.Drawing.Size(15, 14)
        Me.OT1CheckBox.TabIndex = 29
        Me.OT1CheckBox.UseVisualStyleBackColor = True
        '
        'TEBox
        '
        Me.TEBox.Location = New System.Drawing.Point(108, 204)
        Me.TEBox.Name = "TEBox"
        Me.TEBox.Size = New System.Drawing.Size(44, 20)
        Me.TEBox.TabIndex = 22
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 184)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Реле в режим ИМПУЛС"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 209)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Време Реле /с"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 132)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Задръжка Бутон/с"
        '
        'TBBox
        '
        Me.TBBox.Location = New System.Drawing.Point(108, 128)
        Me.TBBox.Name = "TBBox"
        Me.TBBox.Size = New System.Drawing.Size(44, 20)
        Me.TBBox.TabIndex = 19
        '
        'BATTCheckBox
        '
        Me.BATTCheckBox.AutoSize = True
        Me.BATTCheckBox.Location = New System.Drawing.Point(115, 105)
        Me.BATTCheckBox.Name = "BATTCheckBox"
        Me.BATTCheckBox.Size = New System.Drawing.Size(44, 17)
        Me.BATTCheckBox.TabIndex = 18
        Me.BATTCheckBox.Text = "Бат"
        Me.BATTCheckBox.UseVisualStyleBackColor = True
        '
        'ACCheckBox
        '
        Me.ACCheckBox.AutoSize = True
        Me.ACCheckBox.Location = New System.Drawing.Point(53, 105)
        Me.ACCheckBox.Name = "ACCheckBox"
        Me.ACCheckBox.Size = New System.Drawing.Size(58, 17)
        Me.ACCheckBox.TabIndex = 17
        Me.ACCheckBox.Text = "~220V"
        Me.ACCheckBox.UseVisualStyleBackColor = True
        '
        'TUsedBox
        '
        Me.TUsedBox.Location = New System.Drawing.Point(108, 54)
        Me.TUsedBox.Name = "TUsedBox"
        Me.TUsedBox.ReadOnly = True
        Me.TUsedBox.Size = New System.Drawing.Size(44, 20)
        Me.TUsedBox.TabIndex = 16
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "SMS за"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(147, 15)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Системни настройки"
        '
        'TPBox
        '
        Me.TPBox.Location = New System.Drawing.Point(108, 230)
        Me.TPBox.Name = "TPBox"
        Me.TPBox.Size = New System.Drawing.Size(44, 20)
        Me.TPBox.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gold
        Me.Panel1.Controls.Add(Me.ProgressBar1)
        Me.Panel1.Controls.Add(Me.ProgressLabel)
        Me.Panel1.Location = New System.Drawing.Point(135, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(313, 52)
        Me.Panel1.TabIndex = 62
        Me.Panel1.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 7)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(286, 23)
        Me.ProgressBar1.TabIndex = 33
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(17, 33)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(45, 13)
        Me.ProgressLabel.TabIndex = 35
        Me.ProgressLabel.Text = "Процес"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.Panel3.Controls.Add(Me.Label25)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.Label23)
        Me.Panel3.Controls.Add(Me.Tel9A)
        Me.Panel3.Controls.Add(Me.Tel8A)
        Me.Panel3.Controls.Add(Me.Tel7A)
        Me.Panel3.Controls.Add(Me.Tel6A)
        Me.Panel3.Controls.Add(Me.Tel5A)
        Me.Panel3.Controls.Add(Me.Tel4A)
        Me.Panel3.Controls.Add(Me.Tel3A)
        Me.Panel3.Controls.Add(Me.Tel2A)
        Me.Panel3.Controls.Add(Me.Tel1A)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.Label20)
        Me.Panel3.Controls.Add(Me.EButton)
        Me.Panel3.Controls.Add(Me.Tel9D)
        Me.Panel3.Controls.Add(Me.Tel9E)
        Me.Panel3.Controls.Add(Me.Tel8D)
        Me.Panel3.Controls.Add(Me.Tel8E)
        Me.Panel3.Controls.Add(Me.Tel7D)
        Me.Panel3.Controls.Add(Me.Tel7E)
        Me.Panel3.Controls.Add(Me.Tel6D)
        Me.Panel3.Controls.Add(Me.Tel6E)
        Me.Panel3.Controls.Add(Me.Tel5D)
        Me.Panel3.Controls.Add(Me.Tel5E)
        Me.Panel3.Controls.Add(Me.Tel4D)
        Me.Panel3.Controls.Add(Me.Tel4E)
        Me.Panel3.Controls.Add(Me.Tel3D)
        Me.Panel3.Controls.Add(Me.Tel3E)
        Me.Panel3.Controls.Add(Me.Tel2D)
        Me.Panel3.Controls.Add(Me.Tel2E)
        Me.Panel3.Controls.Add(Me.Tel1D)
        Me.Panel3.Controls.Add(Me.Tel1E)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.Label17)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.Tel9Box)
        Me.Panel3.Controls.Add(Me.Tel8Box)
        Me.Panel3.Controls.Add(Me.Tel7Box)
        Me.Panel3.Controls.Add(Me.Tel6Box)
        Me.Panel3.Controls.Add(Me.AppBox)
        Me.Panel3.Controls.Add(Me.Tel5Box)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Controls.Add(Me.Label15)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.Tel2Box)
        Me.Panel3.Controls.Add(Me.Tel3Box)
        Me.Panel3.Controls.Add(Me.Tel1Box)
        Me.Panel3.Controls.Add(Me.Tel4Box)
        Me.Panel3.Location = New System.Drawing.Point(166, 39)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(247, 316)
        Me.Panel3.TabIndex = 0
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(11, 58)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 13)
        Me.Label25.TabIndex = 65
        Me.Label25.Text = "№"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Gold
        Me.Panel4.Controls.Add(Me.Label24)
        Me.Panel4.Controls.Add(Me.CoutBox1)
        Me.Panel4.Location = New System.Drawing.Point(92, 40)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(63, 39)
        Me.Panel4.TabIndex = 64
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(15, 1)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(37, 13)
        Me.Label24.TabIndex = 63
        Me.Label24.Text = "Брояч"
        '
        'CoutBox1
        '
        Me.CoutBox1.Location = New System.Drawing.Point(6, 15)
        Me.CoutBox1.Name = "CoutBox1"
        Me.CoutBox1.Size = New System.Drawing.Size(52, 20)
        Me.CoutBox1.TabIndex = 62
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(161, 66)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(26, 13)
        Me.Label23.TabIndex = 61
        Me.Label23.Text = "Прг"
        '
        'Tel9A
        '
        Me.Tel9A.AutoSize = True
        Me.Tel9A.Location = New System.Drawing.Point(165, 291)
        Me.Tel9A.Name = "Tel9A"
        Me.Tel9A.Size = New System.Drawing.Size(15, 14)
        Me.Tel9A.TabIndex = 60
        Me.Tel9A.Tag = "9"
        Me.Tel9A.UseVisualStyleBackColor = True
        '
        'Tel8A
        '
        Me.Tel8A.AutoSize = True
        Me.Tel8A.Location = New System.Drawing.Point(165, 265)
        Me.Tel8A.Name = "Tel8A"
        Me.Tel8A.Size = New System.Drawing.Size(15, 14)
        Me.Tel8A.TabIndex = 59
        Me.Tel8A.Tag = "8"
        Me.Tel8A.UseVisualStyleBackColor = True
        '
        'Tel7A
        '
        Me.Tel7A.AutoSize = True
        Me.Tel7A.Location = New System.Drawing.Point(165, 239)
        Me.Tel7A.Name = "Tel7A"
        Me.Tel7A.Size = New System.Drawing.Size(15, 14)
        Me.Tel7A.TabIndex = 58
        Me.Tel7A.Tag = "7"
        Me.Tel7A.UseVisualStyleBackColor = True
        '
        'Tel6A
        '
        Me.Tel6A.AutoSize = True
        Me.Tel6A.Location = New System.Drawing.Point(165, 212)
        Me.Tel6A.Name = "Tel6A"
        Me.Tel6A.Size = New System.Drawing.Size(15, 14)
        Me.Tel6A.TabIndex = 57
        Me.Tel6A.Tag = "6"
        Me.Tel6A.UseVisualStyleBackColor = True
        '
        'Tel5A
        '
        Me.Tel5A.AutoSize = True
        Me.Tel5A.Location = New System.Drawing.Point(165, 187)
        Me.Tel5A.Name = "Tel5A"
        Me.Tel5A.Size = New System.Drawing.Size(15, 14)
        Me.Tel5A.TabIndex = 56
        Me.Tel5A.Tag = "5"
        Me.Tel5A.UseVisualStyleBackColor = True
        '
        'Tel4A
        '
        Me.Tel4A.AutoSize = True
        Me.Tel4A.Location = New System.Drawing.Point(165, 161)
        Me.Tel4A.Name = "Tel4A"
        Me.Tel4A.Size = New System.Drawing.Size(15, 14)
        Me.Tel4A.TabIndex = 55
        Me.Tel4A.Tag = "4"
        Me.Tel4A.UseVisualStyleBackColor = True
        '
        'Tel3A
        '
        Me.Tel3A.AutoSize = True
        Me.Tel3A.Location = New System.Drawing.Point(165, 135)
        Me.Tel3A.Name = "Tel3A"
        Me.Tel3A.Size = New System.Drawing.Size(15, 14)
        Me.Tel3A.TabIndex = 54
        Me.Tel3A.Tag = "3"
        Me.Tel3A.UseVisualStyleBackColor = True
        '
        'Tel2A
        '
        Me.Tel2A.AutoSize = True
        Me.Tel2A.Location = New System.Drawing.Point(165, 109)
        Me.Tel2A.Name = "Tel2A"
        Me.Tel2A.Size = New System.Drawing.Size(15, 14)
        Me.Tel2A.TabIndex = 53
        Me.Tel2A.Tag = "2"
        Me.Tel2A.UseVisualStyleBackColor = True
        '
        'Tel1A
        '
        Me.Tel1A.AutoSize = True
        Me.Tel1A.Location = New System.Drawing.Point(165, 86)
        Me.Tel1A.Name = "Tel1A"
        Me.Tel1A.Size = New System.Drawing.Size(15, 14)
        Me.Tel1A.TabIndex = 52
        Me.Tel1A.Tag = "1"
        Me.Tel1A.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(213, 66)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(33, 13)
        Me.Label21.TabIndex = 51
        Me.Label21.Text = "Звън"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(183, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(32, 13)
        Me.Label20.TabIndex = 50
        Me.Label20.Text = "Разр"
        '
        'EButton
        '
        Me.EButton.Location = New System.Drawing.Point(171, 40)
        Me.EButton.Name = "EButton"
        Me.EButton.Size = New System.Drawing.Size(63, 23)
        Me.EButton.TabIndex = 49
        Me.EButton.Text = "Разреши"
        Me.EButton.UseVisualStyleBackColor = True
        '
        'Tel9D
        '
        Me.Tel9D.AutoSize = True
        Me.Tel9D.Location = New System.Drawing.Point(219, 291)
        Me.Tel9D.Name = "Tel9D"
        Me.Tel9D.Size = New System.Drawing.Size(15, 14)
        Me.Tel9D.TabIndex = 48
        Me.Tel9D.Tag = "19"
        Me.Tel9D.UseVisualStyleBackColor = True
        '
        'Tel9E
        '
        Me.Tel9E.AutoSize = True
        Me.Tel9E.Location = New System.Drawing.Point(192, 291)
        Me.Tel9E.Name = "Tel9E"
        Me.Tel9E.Size = New System.Drawing.Size(15, 14)
        Me.Tel9E.TabIndex = 47
        Me.Tel9E.Tag = "9"
        Me.Tel9E.UseVisualStyleBackColor = True
        '
        'Tel8D
        '
        Me.Tel8D.AutoSize = True
        Me.Tel8D.Location = New System.Drawing.Point(219, 265)
        Me.Tel8D.Name = "Tel8D"
        Me.Tel8D.Size = New System.Drawing.Size(15, 14)
        Me.Tel8D.TabIndex = 46
        Me.Tel8D.Tag = "18"
        Me.Tel8D.UseVisualStyleBackColor = True
        '
        'Tel8E
        '
        Me.Tel8E.AutoSize = True
        Me.Tel8E.Location = New System.Drawing.Point(192, 265)
        Me.Tel8E.Name = "Tel8E"
        Me.Tel8E.Size = New System.Drawing.Size(15, 14)
        Me.Tel8E.TabIndex = 45
        Me.Tel8E.Tag = "8"
        Me.Tel8E.UseVisualStyleBackColor = True
        '
        'Tel7D
        '
        Me.Tel7D.AutoSize = True
        Me.Tel7D.Location = New System.Drawing.Point(219, 239)
        Me.Tel7D.Name = "Tel7D"
        Me.Tel7D.Size = New System.Drawing.Size(15, 14)
        Me.Tel7D.TabIndex = 44
        Me.Tel7D.Tag = "17"
        Me.Tel7D.UseVisualStyleBackColor = True
        '
        'Tel7E
        '
        Me.Tel7E.AutoSize = True
        Me.Tel7E.Location = New System.Drawing.Point(192, 239)
        Me.Tel7E.Name = "Tel7E"
        Me.Tel7E.Size = New System.Drawing.Size(15, 14)
        Me.Tel7E.TabIndex = 43
        Me.Tel7E.Tag = "7"
        Me.Tel7E.UseVisualStyleBackColor = True
        '
        'Tel6D
        '
        Me.Tel6D.AutoSize = True
        Me.Tel6D.Location = New System.Drawing.Point(219, 211)
        Me.Tel6D.Name = "Tel6D"
        Me.Tel6D.Size = New System.Drawing.Size(15, 14)
        Me.Tel6D.TabIndex = 42
        Me.Tel6D.Tag = "16"
        Me.Tel6D.UseVisualStyleBackColor = True
        '
        'Tel6E
        '
        Me.Tel6E.AutoSize = True
        Me.Tel6E.Location = New System.Drawing.Point(192, 211)
        Me.Tel6E.Name = "Tel6E"
        Me.Tel6E.Size = New System.Drawing.Size(15, 14)
        Me.Tel6E.TabIndex = 41
        Me.Tel6E.Tag = "6"
        Me.Tel6E.UseVisualStyleBackColor = True
        '
        'Tel5D
        '
        Me.Tel5D.AutoSize = True
        Me.Tel5D.Location = New System.Drawing.Point(219, 187)
        Me.Tel5D.Name = "Tel5D"
        Me.Tel5D.Size = New System.Drawing.Size(15, 14)
        Me.Tel5D.TabIndex = 40
        Me.Tel5D.Tag = "15"
        Me.Tel5D.UseVisualStyleBackColor = True
        '
        'Tel5E
        '
        Me.Tel5E.AutoSize = True
        Me.Tel5E.Location = New System.Drawing.Point(192, 187)
        Me.Tel5E.Name = "Tel5E"
        Me.Tel5E.Size = New System.Drawing.Size(15, 14)
        Me.Tel5E.TabIndex = 39
        Me.Tel5E.Tag = "5"
        Me.Tel5E.UseVisualStyleBackColor = True
        '
        'Tel4D
        '
        Me.Tel4D.AutoSize = True
        Me.Tel4D.Location = New System.Drawing.Point(219, 161)
        Me.Tel4D.Name = "Tel4D"
        Me.Tel4D.Size = New System.Drawing.Size(15, 14)
        Me.Tel4D.TabIndex = 38
        Me.Tel4D.Tag = "14"
        Me.Tel4D.UseVisualStyleBackColor = True
        '
        'Tel4E
        '
        Me.Tel4E.AutoSize = True
        Me.Tel4E.Location = New System.Drawing.Point(192, 161)
        Me.Tel4E.Name = "Tel4E"
        Me.Tel4E.Size = New System.Drawing.Size(15, 14)
        Me.Tel4E.TabIndex = 37
        Me.Tel4E.Tag = "4"
        Me.Tel4E.UseVisualStyleBackColor = True
        '
        'Tel3D
        '
        Me.Tel3D.AutoSize = True
        Me.Tel3D.Location = New System.Drawing.Point(219, 135)
        Me.Tel3D.Name = "Tel3D"
        Me.Tel3D.Size = New System.Drawing.Size(15, 14)
        Me.Tel3D.TabIndex = 36
        Me.Tel3D.Tag = "13"
        Me.Tel3D.UseVisualStyleBackColor = True
        '
        'Tel3E
        '
        Me.Tel3E.AutoSize = True
        Me.Tel3E.Location = New System.Drawing.Point(192, 135)
        Me.Tel3E.Name = "Tel3E"
        Me.Tel3E.Size = New System.Drawing.Size(15, 14)
        Me.Tel3E.TabIndex = 35
        Me.Tel3E.Tag = "3"
        Me.Tel3E.UseVisualStyleBackColor = True
        '
        'Tel2D
        '
        Me.Tel2D.AutoSize = True
        Me.Tel2D.Location = New System.Drawing.Point(219, 109)
        Me.Tel2D.Name = "Tel2D"
        Me.Tel2D.Size = New System.Drawing.Size(15, 14)
        Me.Tel2D.TabIndex = 34
        Me.Tel2D.Tag = "12"
        Me.Tel2D.UseVisualStyleBackColor = True
        '
        'Tel2E
        '
        Me.Tel2E.AutoSize = True
        Me.Tel2E.Location = New System.Drawing.Point(192, 109)
        Me.Tel2E.Name = "Tel2E"
        Me.Tel2E.Size = New System.Drawing.Size(15, 14)
        Me.Tel2E.TabIndex = 33
        Me.Tel2E.Tag = "2"
        Me.Tel2E.UseVisualStyleBackColor = True
        '
        'Tel1D
        '
        Me.Tel1D.AutoSize = True
        Me.Tel1D.Location = New System.Drawing.Point(219, 86)
        Me.Tel1D.Name = "Tel1D"
        Me.Tel1D.Size = New System.Drawing.Size(15, 14)
        Me.Tel1D.TabIndex = 32
        Me.Tel1D.Tag = "11"
        Me.Tel1D.UseVisualStyleBackColor = True
        '
        'Tel1E
        '
        Me.Tel1E.AutoSize = True
        Me.Tel1E.Location = New System.Drawing.Point(192, 86)
        Me.Tel1E.Name = "Tel1E"
        Me.Tel1E.Size = New System.Drawing.Size(15, 14)
        Me.Tel1E.TabIndex = 31
        Me.Tel1E.Tag = "1"
        Me.Tel1E.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(3, 291)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(38, 13)
        Me.Label18.TabIndex = 30
        Me.Label18.Text = "Тел 9:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 265)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(38, 13)
        Me.Label17.TabIndex = 29
        Me.Label17.Text = "Тел 8:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 239)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Тел 7:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 213)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Тел 6:"
        '
        'Tel9Box
        '
        Me.Tel9Box.Enabled = False
        Me.Tel9Box.Location = New System.Drawing.Point(48, 288)
        Me.Tel9Box.Name = "Tel9Box"
        Me.Tel9Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel9Box.TabIndex = 26
        Me.Tel9Box.Tag = "9"
        '
        'Tel8Box
        '
        Me.Tel8Box.Enabled = False
        Me.Tel8Box.Location = New System.Drawing.Point(48, 262)
        Me.Tel8Box.Name = "Tel8Box"
        Me.Tel8Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel8Box.TabIndex = 25
        Me.Tel8Box.Tag = "8"
        '
        'Tel7Box
        '
        Me.Tel7Box.Enabled = False
        Me.Tel7Box.Location = New System.Drawing.Point(48, 236)
        Me.Tel7Box.Name = "Tel7Box"
        Me.Tel7Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel7Box.TabIndex = 24
        Me.Tel7Box.Tag = "7"
        '
        'Tel6Box
        '
        Me.Tel6Box.Enabled = False
        Me.Tel6Box.Location = New System.Drawing.Point(48, 210)
        Me.Tel6Box.Name = "Tel6Box"
        Me.Tel6Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel6Box.TabIndex = 23
        Me.Tel6Box.Tag = "6"
        '
        'AppBox
        '
        Me.AppBox.AcceptsReturn = True
        Me.AppBox.Location = New System.Drawing.Point(48, 54)
        Me.AppBox.Name = "AppBox"
        Me.AppBox.Size = New System.Drawing.Size(38, 20)
        Me.AppBox.TabIndex = 22
        Me.AppBox.UseWaitCursor = True
        Me.AppBox.WordWrap = False
        '
        'Tel5Box
        '
        Me.Tel5Box.Enabled = False
        Me.Tel5Box.Location = New System.Drawing.Point(48, 184)
        Me.Tel5Box.Name = "Tel5Box"
        Me.Tel5Box.Size = New System.Drawing.Size(107, 20)
        Me.Tel5Box.TabIndex = 17
        Me.Tel5Box.Tag = "5"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 187)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(38, 13)
        Me.Label16.TabIndex = 16
        Me.Label16.Text = "Тел 5:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 161)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(38, 13)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "Тел 4:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 135)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(38, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Тел 3:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 109)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 13)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Тел 2:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 83)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(38, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Тел 1:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label10.Location = New System.Drawing.Point(22, 17)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 15)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Апартамент"
        '
        'DialogBox
        '
        Me.DialogBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.DialogBox.BackColor = System.Drawing.Color.Gold
        Me.DialogBox.ForeColor = System.Drawing.Color.Blue
        Me.DialogBox.Location = New System.Drawing.Point(3, 307)
        Me.DialogBox.Multiline = True
        Me.DialogBox.Name = "DialogBox"
        Me.DialogBox.ReadOnly = True
        Me.DialogBox.Size = New System.Drawing.Size(156, 48)
        Me.DialogBox.TabIndex = 23
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.AutoUpgradeEnabled = False
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "set"
        Me.SaveFileDialog1.Filter = "Set files|*.set|Text files|*.txt|All files|*.*"
        Me.SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        '
        'myList
        '
        Me.myList.ColumnWidth = 20
        Me.myList.FormattingEnabled = True
        Me.myList.Location = New System.Drawing.Point(420, 41)
        Me.myList.Name = "myList"
        Me.myList.Size = New System.Drawing.Size(157, 316)
        Me.myList.TabIndex = 33
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(428, 25)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(90, 13)
        Me.Label22.TabIndex = 53
        Me.Label22.Text = "Телефонен лист"
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(580, 360)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.myList)
        Me.Controls.Add(Me.DialogBox)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Panel3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
