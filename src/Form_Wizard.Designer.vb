Partial Class Form_Wizard
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Wizard))
        Me.a1_Pan = New System.Windows.Forms.Panel()
        Me.a1_LV = New syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx()
        Me.But_fore = New System.Windows.Forms.Button()
        Me.But_cancel = New System.Windows.Forms.Button()
        Me.But_back = New System.Windows.Forms.Button()
        Me.But_help = New System.Windows.Forms.Button()
        Me.But_Fokus = New System.Windows.Forms.TextBox()
        Me.Adr1 = New System.Windows.Forms.Label()
        Me.Adr2 = New System.Windows.Forms.Label()
        Me.Adr3 = New System.Windows.Forms.Label()
        Me.Adr4 = New System.Windows.Forms.Label()
        Me.Adr11 = New System.Windows.Forms.Label()
        Me.Adr12 = New System.Windows.Forms.Label()
        Me.Adr31 = New System.Windows.Forms.Label()
        Me.a2_Pan = New System.Windows.Forms.Panel()
        Me.a2_Linie = New System.Windows.Forms.PictureBox()
        Me.a2_LV = New syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx()
        Me.a2_LicTrue = New System.Windows.Forms.RadioButton()
        Me.a2_LicFalse = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.a3_Pan = New System.Windows.Forms.Panel()
        Me.a3_LGweb = New System.Windows.Forms.Button()
        Me.a3_FC_HG = New System.Windows.Forms.Panel()
        Me.PWDview = New System.Windows.Forms.PictureBox()
        Me.a3_FC = New System.Windows.Forms.TextBox()
        Me.a3_SN_HG = New System.Windows.Forms.Panel()
        Me.a3_SN = New System.Windows.Forms.TextBox()
        Me.a3_LV = New syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.FormHeader = New System.Windows.Forms.Label()
        Me.a4_Pan = New System.Windows.Forms.Panel()
        Me.A4_PBgesamt = New ProgressBarEX()
        Me.a4_Summe = New System.Windows.Forms.Label()
        Me.a4_Download = New System.Windows.Forms.Button()
        Me.a4_Linie = New System.Windows.Forms.PictureBox()
        Me.a4_LV = New syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx()
        Me.A4_Changer = New System.Windows.Forms.PictureBox()
        Me.FTPBackground = New System.ComponentModel.BackgroundWorker()
        Me.a5_Pan = New System.Windows.Forms.Panel()
        Me.A5_Stoppen = New System.Windows.Forms.Button()
        Me.A5_error = New syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx()
        Me.A5_SubLabel = New System.Windows.Forms.Label()
        Me.A5_MainLabel = New System.Windows.Forms.Label()
        Me.A5_Kopieren = New System.Windows.Forms.Button()
        Me.a5_Sub = New ProgressBarEX()
        Me.a5_Main = New ProgressBarEX()
        Me.a6_Pan = New System.Windows.Forms.Panel()
        Me.a6_LV = New syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx()
        Me.UninstallFiles = New System.Windows.Forms.ListBox()
        Me.But_Proxy = New System.Windows.Forms.Button()
        Me.Adr21 = New System.Windows.Forms.Label()
        Me.LabelSize = New System.Windows.Forms.Label()
        Me.FormClose = New System.Windows.Forms.PictureBox()
        Me.Info = New System.Windows.Forms.Label()
        Me.TextSize = New System.Windows.Forms.Label()
        Me.a4_PBrow = New ProgressBarEX()
        Me.a1_Pan.SuspendLayout()
        Me.a2_Pan.SuspendLayout()
        CType(Me.a2_Linie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.a3_Pan.SuspendLayout()
        Me.a3_FC_HG.SuspendLayout()
        CType(Me.PWDview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.a3_SN_HG.SuspendLayout()
        Me.a4_Pan.SuspendLayout()
        CType(Me.a4_Linie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.A4_Changer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.a5_Pan.SuspendLayout()
        Me.a6_Pan.SuspendLayout()
        CType(Me.FormClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'a1_Pan
        '
        Me.a1_Pan.BackColor = System.Drawing.Color.WhiteSmoke
        Me.a1_Pan.Controls.Add(Me.a1_LV)
        Me.a1_Pan.Location = New System.Drawing.Point(0, 63)
        Me.a1_Pan.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.a1_Pan.Name = "a1_Pan"
        Me.a1_Pan.Size = New System.Drawing.Size(200, 200)
        Me.a1_Pan.TabIndex = 43
        '
        'a1_LV
        '
        Me.a1_LV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.a1_LV.BackColor = System.Drawing.Color.White
        Me.a1_LV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.a1_LV.ForeColor = System.Drawing.Color.Black
        Me.a1_LV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.a1_LV.Location = New System.Drawing.Point(0, 0)
        Me.a1_LV.MultiSelect = False
        Me.a1_LV.Name = "a1_LV"
        Me.a1_LV.Size = New System.Drawing.Size(200, 90)
        Me.a1_LV.TabIndex = 3
        Me.a1_LV.TabStop = False
        Me.a1_LV.UseCompatibleStateImageBehavior = False
        Me.a1_LV.View = System.Windows.Forms.View.Details
        '
        'But_fore
        '
        Me.But_fore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.But_fore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.But_fore.Location = New System.Drawing.Point(503, 444)
        Me.But_fore.Name = "But_fore"
        Me.But_fore.Size = New System.Drawing.Size(100, 25)
        Me.But_fore.TabIndex = 12
        Me.But_fore.Text = "weiter >"
        Me.But_fore.UseVisualStyleBackColor = True
        '
        'But_cancel
        '
        Me.But_cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.But_cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.But_cancel.Location = New System.Drawing.Point(609, 444)
        Me.But_cancel.Name = "But_cancel"
        Me.But_cancel.Size = New System.Drawing.Size(100, 25)
        Me.But_cancel.TabIndex = 13
        Me.But_cancel.Text = "Abbruch"
        Me.But_cancel.UseVisualStyleBackColor = True
        '
        'But_back
        '
        Me.But_back.Enabled = False
        Me.But_back.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.But_back.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.But_back.Location = New System.Drawing.Point(397, 445)
        Me.But_back.Name = "But_back"
        Me.But_back.Size = New System.Drawing.Size(100, 24)
        Me.But_back.TabIndex = 11
        Me.But_back.Text = "< zurück"
        Me.But_back.UseVisualStyleBackColor = True
        '
        'But_help
        '
        Me.But_help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.But_help.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.But_help.Location = New System.Drawing.Point(291, 445)
        Me.But_help.Name = "But_help"
        Me.But_help.Size = New System.Drawing.Size(100, 25)
        Me.But_help.TabIndex = 10
        Me.But_help.Text = "Hilfe"
        Me.But_help.UseVisualStyleBackColor = True
        '
        'But_Fokus
        '
        Me.But_Fokus.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.But_Fokus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.But_Fokus.ForeColor = System.Drawing.Color.Blue
        Me.But_Fokus.Location = New System.Drawing.Point(522, 12)
        Me.But_Fokus.Name = "But_Fokus"
        Me.But_Fokus.Size = New System.Drawing.Size(57, 20)
        Me.But_Fokus.TabIndex = 1
        Me.But_Fokus.Text = "---"
        '
        'Adr1
        '
        Me.Adr1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Adr1.AutoSize = True
        Me.Adr1.BackColor = System.Drawing.Color.Transparent
        Me.Adr1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr1.ForeColor = System.Drawing.Color.Black
        Me.Adr1.Location = New System.Drawing.Point(10, 314)
        Me.Adr1.Name = "Adr1"
        Me.Adr1.Size = New System.Drawing.Size(79, 15)
        Me.Adr1.TabIndex = 57
        Me.Adr1.Text = "GalmeFen"
        '
        'Adr2
        '
        Me.Adr2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Adr2.AutoSize = True
        Me.Adr2.BackColor = System.Drawing.Color.Transparent
        Me.Adr2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr2.ForeColor = System.Drawing.Color.Black
        Me.Adr2.Location = New System.Drawing.Point(10, 340)
        Me.Adr2.Name = "Adr2"
        Me.Adr2.Size = New System.Drawing.Size(133, 13)
        Me.Adr2.TabIndex = 59
        Me.Adr2.Text = "Musterstraße 1"
        '
        'Adr3
        '
        Me.Adr3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Adr3.AutoSize = True
        Me.Adr3.BackColor = System.Drawing.Color.Transparent
        Me.Adr3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr3.ForeColor = System.Drawing.Color.Black
        Me.Adr3.Location = New System.Drawing.Point(10, 353)
        Me.Adr3.Name = "Adr3"
        Me.Adr3.Size = New System.Drawing.Size(87, 13)
        Me.Adr3.TabIndex = 60
        Me.Adr3.Text = "D-12345 Musterstadt"
        '
        'Adr4
        '
        Me.Adr4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Adr4.AutoSize = True
        Me.Adr4.BackColor = System.Drawing.Color.Transparent
        Me.Adr4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr4.ForeColor = System.Drawing.Color.Black
        Me.Adr4.Location = New System.Drawing.Point(10, 366)
        Me.Adr4.Name = "Adr4"
        Me.Adr4.Size = New System.Drawing.Size(113, 13)
        Me.Adr4.TabIndex = 61
        Me.Adr4.Text = "+49(0)000/000000–00"
        '
        'Adr11
        '
        Me.Adr11.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Adr11.AutoSize = True
        Me.Adr11.BackColor = System.Drawing.Color.Transparent
        Me.Adr11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Adr11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr11.ForeColor = System.Drawing.Color.Black
        Me.Adr11.Location = New System.Drawing.Point(10, 392)
        Me.Adr11.Name = "Adr11"
        Me.Adr11.Size = New System.Drawing.Size(104, 13)
        Me.Adr11.TabIndex = 63
        Me.Adr11.Text = "mail@firma.example"
        '
        'Adr12
        '
        Me.Adr12.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Adr12.AutoSize = True
        Me.Adr12.BackColor = System.Drawing.Color.Transparent
        Me.Adr12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Adr12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr12.ForeColor = System.Drawing.Color.Black
        Me.Adr12.Location = New System.Drawing.Point(10, 405)
        Me.Adr12.Name = "Adr12"
        Me.Adr12.Size = New System.Drawing.Size(102, 13)
        Me.Adr12.TabIndex = 64
        Me.Adr12.Text = "www.firma.example"
        '
        'Adr31
        '
        Me.Adr31.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Adr31.BackColor = System.Drawing.Color.Transparent
        Me.Adr31.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Adr31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr31.ForeColor = System.Drawing.Color.Gray
        Me.Adr31.Location = New System.Drawing.Point(12, 451)
        Me.Adr31.Name = "Adr31"
        Me.Adr31.Size = New System.Drawing.Size(134, 13)
        Me.Adr31.TabIndex = 65
        Me.Adr31.Text = "developed by syrora GmbH"
        Me.Adr31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'a2_Pan
        '
        Me.a2_Pan.BackColor = System.Drawing.Color.WhiteSmoke
        Me.a2_Pan.Controls.Add(Me.a2_Linie)
        Me.a2_Pan.Controls.Add(Me.a2_LV)
        Me.a2_Pan.Controls.Add(Me.a2_LicTrue)
        Me.a2_Pan.Controls.Add(Me.a2_LicFalse)
        Me.a2_Pan.Location = New System.Drawing.Point(205, 63)
        Me.a2_Pan.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.a2_Pan.Name = "a2_Pan"
        Me.a2_Pan.Size = New System.Drawing.Size(200, 200)
        Me.a2_Pan.TabIndex = 66
        '
        'a2_Linie
        '
        Me.a2_Linie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.a2_Linie.BackColor = System.Drawing.Color.Silver
        Me.a2_Linie.Location = New System.Drawing.Point(0, 120)
        Me.a2_Linie.Name = "a2_Linie"
        Me.a2_Linie.Size = New System.Drawing.Size(200, 1)
        Me.a2_Linie.TabIndex = 6
        Me.a2_Linie.TabStop = False
        '
        'a2_LV
        '
        Me.a2_LV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.a2_LV.BackColor = System.Drawing.Color.White
        Me.a2_LV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.a2_LV.ForeColor = System.Drawing.Color.Black
        Me.a2_LV.FullRowSelect = True
        Me.a2_LV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.a2_LV.Location = New System.Drawing.Point(0, 0)
        Me.a2_LV.MultiSelect = False
        Me.a2_LV.Name = "a2_LV"
        Me.a2_LV.Size = New System.Drawing.Size(200, 100)
        Me.a2_LV.TabIndex = 5
        Me.a2_LV.TabStop = False
        Me.a2_LV.UseCompatibleStateImageBehavior = False
        Me.a2_LV.View = System.Windows.Forms.View.Details
        '
        'a2_LicTrue
        '
        Me.a2_LicTrue.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.a2_LicTrue.AutoSize = True
        Me.a2_LicTrue.BackColor = System.Drawing.Color.White
        Me.a2_LicTrue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.a2_LicTrue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.a2_LicTrue.Location = New System.Drawing.Point(0, 169)
        Me.a2_LicTrue.Name = "a2_LicTrue"
        Me.a2_LicTrue.Size = New System.Drawing.Size(200, 19)
        Me.a2_LicTrue.TabIndex = 15
        Me.a2_LicTrue.TabStop = True
        Me.a2_LicTrue.Text = "Lizenzbedingungen akzeptieren"
        Me.a2_LicTrue.UseVisualStyleBackColor = False
        '
        'a2_LicFalse
        '
        Me.a2_LicFalse.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.a2_LicFalse.AutoSize = True
        Me.a2_LicFalse.BackColor = System.Drawing.Color.White
        Me.a2_LicFalse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.a2_LicFalse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.a2_LicFalse.Location = New System.Drawing.Point(0, 146)
        Me.a2_LicFalse.Name = "a2_LicFalse"
        Me.a2_LicFalse.Size = New System.Drawing.Size(188, 19)
        Me.a2_LicFalse.TabIndex = 14
        Me.a2_LicFalse.TabStop = True
        Me.a2_LicFalse.Text = "Lizenzbedingungen ablehnen"
        Me.a2_LicFalse.UseVisualStyleBackColor = False
        '
        'a3_Pan
        '
        Me.a3_Pan.BackColor = System.Drawing.Color.WhiteSmoke
        Me.a3_Pan.Controls.Add(Me.a3_LGweb)
        Me.a3_Pan.Controls.Add(Me.a3_FC_HG)
        Me.a3_Pan.Controls.Add(Me.a3_SN_HG)
        Me.a3_Pan.Controls.Add(Me.a3_LV)
        Me.a3_Pan.Location = New System.Drawing.Point(410, 63)
        Me.a3_Pan.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.a3_Pan.Name = "a3_Pan"
        Me.a3_Pan.Size = New System.Drawing.Size(200, 200)
        Me.a3_Pan.TabIndex = 68
        '
        'a3_LGweb
        '
        Me.a3_LGweb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.a3_LGweb.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.a3_LGweb.FlatAppearance.BorderSize = 0
        Me.a3_LGweb.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.a3_LGweb.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.a3_LGweb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.a3_LGweb.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.a3_LGweb.ForeColor = System.Drawing.Color.Gray
        Me.a3_LGweb.Location = New System.Drawing.Point(33, 110)
        Me.a3_LGweb.Name = "a3_LGweb"
        Me.a3_LGweb.Size = New System.Drawing.Size(132, 45)
        Me.a3_LGweb.TabIndex = 87
        Me.a3_LGweb.Text = "Download starten ..."
        Me.a3_LGweb.UseVisualStyleBackColor = True
        Me.a3_LGweb.Visible = False
        '
        'a3_FC_HG
        '
        Me.a3_FC_HG.BackColor = System.Drawing.Color.Silver
        Me.a3_FC_HG.Controls.Add(Me.PWDview)
        Me.a3_FC_HG.Controls.Add(Me.a3_FC)
        Me.a3_FC_HG.Location = New System.Drawing.Point(47, 172)
        Me.a3_FC_HG.Name = "a3_FC_HG"
        Me.a3_FC_HG.Size = New System.Drawing.Size(105, 18)
        Me.a3_FC_HG.TabIndex = 86
        '
        'PWDview
        '
        Me.PWDview.BackColor = System.Drawing.Color.White
        Me.PWDview.BackgroundImage = My.Resources.Res_Icons.PWDview
        Me.PWDview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PWDview.Location = New System.Drawing.Point(86, 0)
        Me.PWDview.Name = "PWDview"
        Me.PWDview.Size = New System.Drawing.Size(16, 16)
        Me.PWDview.TabIndex = 85
        Me.PWDview.TabStop = False
        '
        'a3_FC
        '
        Me.a3_FC.BackColor = System.Drawing.Color.White
        Me.a3_FC.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.a3_FC.ForeColor = System.Drawing.Color.Black
        Me.a3_FC.Location = New System.Drawing.Point(0, 0)
        Me.a3_FC.Multiline = True
        Me.a3_FC.Name = "a3_FC"
        Me.a3_FC.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.a3_FC.Size = New System.Drawing.Size(80, 16)
        Me.a3_FC.TabIndex = 84
        '
        'a3_SN_HG
        '
        Me.a3_SN_HG.BackColor = System.Drawing.Color.Silver
        Me.a3_SN_HG.Controls.Add(Me.a3_SN)
        Me.a3_SN_HG.Location = New System.Drawing.Point(33, 153)
        Me.a3_SN_HG.Name = "a3_SN_HG"
        Me.a3_SN_HG.Size = New System.Drawing.Size(105, 18)
        Me.a3_SN_HG.TabIndex = 84
        '
        'a3_SN
        '
        Me.a3_SN.BackColor = System.Drawing.Color.White
        Me.a3_SN.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.a3_SN.ForeColor = System.Drawing.Color.Black
        Me.a3_SN.Location = New System.Drawing.Point(0, 0)
        Me.a3_SN.Multiline = True
        Me.a3_SN.Name = "a3_SN"
        Me.a3_SN.Size = New System.Drawing.Size(119, 16)
        Me.a3_SN.TabIndex = 84
        '
        'a3_LV
        '
        Me.a3_LV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.a3_LV.BackColor = System.Drawing.Color.White
        Me.a3_LV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.a3_LV.ForeColor = System.Drawing.Color.Black
        Me.a3_LV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.a3_LV.Location = New System.Drawing.Point(0, 0)
        Me.a3_LV.MultiSelect = False
        Me.a3_LV.Name = "a3_LV"
        Me.a3_LV.ShowItemToolTips = True
        Me.a3_LV.Size = New System.Drawing.Size(200, 100)
        Me.a3_LV.TabIndex = 1
        Me.a3_LV.TabStop = False
        Me.a3_LV.UseCompatibleStateImageBehavior = False
        Me.a3_LV.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Folder2.ico")
        Me.ImageList1.Images.SetKeyName(1, "Folder1.ico")
        '
        'FormHeader
        '
        Me.FormHeader.BackColor = System.Drawing.Color.Transparent
        Me.FormHeader.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.FormHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.Black
        Me.FormHeader.Location = New System.Drawing.Point(58, 2)
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(151, 20)
        Me.FormHeader.TabIndex = 69
        Me.FormHeader.Text = "BIM-EASY"
        '
        'a4_Pan
        '
        Me.a4_Pan.BackColor = System.Drawing.Color.WhiteSmoke
        Me.a4_Pan.Controls.Add(Me.A4_PBgesamt)
        Me.a4_Pan.Controls.Add(Me.a4_Summe)
        Me.a4_Pan.Controls.Add(Me.a4_Download)
        Me.a4_Pan.Controls.Add(Me.a4_Linie)
        Me.a4_Pan.Controls.Add(Me.a4_LV)
        Me.a4_Pan.Controls.Add(Me.A4_Changer)
        Me.a4_Pan.Location = New System.Drawing.Point(615, 63)
        Me.a4_Pan.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.a4_Pan.Name = "a4_Pan"
        Me.a4_Pan.Size = New System.Drawing.Size(200, 200)
        Me.a4_Pan.TabIndex = 70
        '
        'A4_PBgesamt
        '
        Me.A4_PBgesamt.BackColor = System.Drawing.Color.White
        Me.A4_PBgesamt.colorAverage = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.A4_PBgesamt.colorBorder = System.Drawing.Color.Silver
        Me.A4_PBgesamt.colorValue = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.A4_PBgesamt.drawAverageRectangle = True
        Me.A4_PBgesamt.drawBorder = True
        Me.A4_PBgesamt.drawKantenglaettung = System.Drawing.Drawing2D.SmoothingMode.None
        Me.A4_PBgesamt.drawMarginRectangle = 2
        Me.A4_PBgesamt.drawValueFilled = True
        Me.A4_PBgesamt.drawVertical = False
        Me.A4_PBgesamt.Location = New System.Drawing.Point(13, 176)
        Me.A4_PBgesamt.maximumValue = 100.0!
        Me.A4_PBgesamt.Name = "A4_PBgesamt"
        Me.A4_PBgesamt.Size = New System.Drawing.Size(170, 21)
        Me.A4_PBgesamt.TabIndex = 79
        Me.A4_PBgesamt.Visible = False
        '
        'a4_Summe
        '
        Me.a4_Summe.BackColor = System.Drawing.Color.White
        Me.a4_Summe.Location = New System.Drawing.Point(124, 148)
        Me.a4_Summe.Name = "a4_Summe"
        Me.a4_Summe.Size = New System.Drawing.Size(59, 20)
        Me.a4_Summe.TabIndex = 78
        Me.a4_Summe.Text = "Summe"
        Me.a4_Summe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.a4_Summe.Visible = False
        '
        'a4_Download
        '
        Me.a4_Download.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.a4_Download.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.a4_Download.Location = New System.Drawing.Point(13, 146)
        Me.a4_Download.Name = "a4_Download"
        Me.a4_Download.Size = New System.Drawing.Size(100, 25)
        Me.a4_Download.TabIndex = 16
        Me.a4_Download.Text = "Download starten ..."
        Me.a4_Download.UseVisualStyleBackColor = True
        Me.a4_Download.Visible = False
        '
        'a4_Linie
        '
        Me.a4_Linie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.a4_Linie.BackColor = System.Drawing.Color.Silver
        Me.a4_Linie.Location = New System.Drawing.Point(0, 120)
        Me.a4_Linie.Name = "a4_Linie"
        Me.a4_Linie.Size = New System.Drawing.Size(200, 1)
        Me.a4_Linie.TabIndex = 76
        Me.a4_Linie.TabStop = False
        '
        'a4_LV
        '
        Me.a4_LV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.a4_LV.BackColor = System.Drawing.Color.White
        Me.a4_LV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.a4_LV.ForeColor = System.Drawing.Color.Black
        Me.a4_LV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.a4_LV.Location = New System.Drawing.Point(0, 0)
        Me.a4_LV.MultiSelect = False
        Me.a4_LV.Name = "a4_LV"
        Me.a4_LV.ShowItemToolTips = True
        Me.a4_LV.Size = New System.Drawing.Size(200, 100)
        Me.a4_LV.TabIndex = 1
        Me.a4_LV.TabStop = False
        Me.a4_LV.UseCompatibleStateImageBehavior = False
        Me.a4_LV.View = System.Windows.Forms.View.Details
        '
        'A4_Changer
        '
        Me.A4_Changer.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.A4_Changer.BackColor = System.Drawing.Color.Red
        Me.A4_Changer.Location = New System.Drawing.Point(172, 169)
        Me.A4_Changer.Name = "A4_Changer"
        Me.A4_Changer.Size = New System.Drawing.Size(25, 21)
        Me.A4_Changer.TabIndex = 83
        Me.A4_Changer.TabStop = False
        Me.A4_Changer.Visible = False
        '
        'FTPBackground
        '
        Me.FTPBackground.WorkerReportsProgress = True
        Me.FTPBackground.WorkerSupportsCancellation = True
        '
        'a5_Pan
        '
        Me.a5_Pan.BackColor = System.Drawing.Color.WhiteSmoke
        Me.a5_Pan.Controls.Add(Me.A5_Stoppen)
        Me.a5_Pan.Controls.Add(Me.A5_error)
        Me.a5_Pan.Controls.Add(Me.A5_SubLabel)
        Me.a5_Pan.Controls.Add(Me.A5_MainLabel)
        Me.a5_Pan.Controls.Add(Me.A5_Kopieren)
        Me.a5_Pan.Controls.Add(Me.a5_Sub)
        Me.a5_Pan.Controls.Add(Me.a5_Main)
        Me.a5_Pan.Location = New System.Drawing.Point(820, 63)
        Me.a5_Pan.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.a5_Pan.Name = "a5_Pan"
        Me.a5_Pan.Size = New System.Drawing.Size(200, 200)
        Me.a5_Pan.TabIndex = 71
        '
        'A5_Stoppen
        '
        Me.A5_Stoppen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.A5_Stoppen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.A5_Stoppen.Location = New System.Drawing.Point(6, 120)
        Me.A5_Stoppen.Name = "A5_Stoppen"
        Me.A5_Stoppen.Size = New System.Drawing.Size(156, 25)
        Me.A5_Stoppen.TabIndex = 89
        Me.A5_Stoppen.Text = "Kopiervorgang abbrechen ..."
        Me.A5_Stoppen.UseVisualStyleBackColor = True
        '
        'A5_error
        '
        Me.A5_error.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.A5_error.BackColor = System.Drawing.Color.White
        Me.A5_error.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.A5_error.ForeColor = System.Drawing.Color.Black
        Me.A5_error.FullRowSelect = True
        Me.A5_error.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.A5_error.Location = New System.Drawing.Point(6, 120)
        Me.A5_error.MultiSelect = False
        Me.A5_error.Name = "A5_error"
        Me.A5_error.Size = New System.Drawing.Size(181, 70)
        Me.A5_error.TabIndex = 88
        Me.A5_error.TabStop = False
        Me.A5_error.UseCompatibleStateImageBehavior = False
        Me.A5_error.View = System.Windows.Forms.View.Details
        '
        'A5_SubLabel
        '
        Me.A5_SubLabel.BackColor = System.Drawing.Color.White
        Me.A5_SubLabel.Location = New System.Drawing.Point(3, 42)
        Me.A5_SubLabel.Name = "A5_SubLabel"
        Me.A5_SubLabel.Size = New System.Drawing.Size(60, 20)
        Me.A5_SubLabel.TabIndex = 87
        Me.A5_SubLabel.Text = "Sub"
        '
        'A5_MainLabel
        '
        Me.A5_MainLabel.BackColor = System.Drawing.Color.White
        Me.A5_MainLabel.Location = New System.Drawing.Point(3, 0)
        Me.A5_MainLabel.Name = "A5_MainLabel"
        Me.A5_MainLabel.Size = New System.Drawing.Size(60, 20)
        Me.A5_MainLabel.TabIndex = 86
        Me.A5_MainLabel.Text = "Main"
        '
        'A5_Kopieren
        '
        Me.A5_Kopieren.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.A5_Kopieren.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.A5_Kopieren.Location = New System.Drawing.Point(6, 87)
        Me.A5_Kopieren.Name = "A5_Kopieren"
        Me.A5_Kopieren.Size = New System.Drawing.Size(156, 25)
        Me.A5_Kopieren.TabIndex = 85
        Me.A5_Kopieren.Text = "Kopiervorgang starten ..."
        Me.A5_Kopieren.UseVisualStyleBackColor = True
        '
        'a5_Sub
        '
        Me.a5_Sub.BackColor = System.Drawing.Color.White
        Me.a5_Sub.colorAverage = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.a5_Sub.colorBorder = System.Drawing.Color.Silver
        Me.a5_Sub.colorValue = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.a5_Sub.drawAverageRectangle = True
        Me.a5_Sub.drawBorder = True
        Me.a5_Sub.drawKantenglaettung = System.Drawing.Drawing2D.SmoothingMode.None
        Me.a5_Sub.drawMarginRectangle = 0
        Me.a5_Sub.drawValueFilled = True
        Me.a5_Sub.drawVertical = False
        Me.a5_Sub.Location = New System.Drawing.Point(6, 65)
        Me.a5_Sub.maximumValue = 100.0!
        Me.a5_Sub.Name = "a5_Sub"
        Me.a5_Sub.Size = New System.Drawing.Size(80, 16)
        Me.a5_Sub.TabIndex = 82
        '
        'a5_Main
        '
        Me.a5_Main.BackColor = System.Drawing.Color.White
        Me.a5_Main.colorAverage = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.a5_Main.colorBorder = System.Drawing.Color.Silver
        Me.a5_Main.colorValue = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.a5_Main.drawAverageRectangle = True
        Me.a5_Main.drawBorder = True
        Me.a5_Main.drawKantenglaettung = System.Drawing.Drawing2D.SmoothingMode.None
        Me.a5_Main.drawMarginRectangle = 0
        Me.a5_Main.drawValueFilled = True
        Me.a5_Main.drawVertical = False
        Me.a5_Main.Location = New System.Drawing.Point(6, 23)
        Me.a5_Main.maximumValue = 100.0!
        Me.a5_Main.Name = "a5_Main"
        Me.a5_Main.Size = New System.Drawing.Size(80, 16)
        Me.a5_Main.TabIndex = 81
        '
        'a6_Pan
        '
        Me.a6_Pan.BackColor = System.Drawing.Color.WhiteSmoke
        Me.a6_Pan.Controls.Add(Me.a6_LV)
        Me.a6_Pan.Location = New System.Drawing.Point(820, 269)
        Me.a6_Pan.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.a6_Pan.Name = "a6_Pan"
        Me.a6_Pan.Size = New System.Drawing.Size(200, 200)
        Me.a6_Pan.TabIndex = 81
        '
        'a6_LV
        '
        Me.a6_LV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.a6_LV.BackColor = System.Drawing.Color.White
        Me.a6_LV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.a6_LV.ForeColor = System.Drawing.Color.Black
        Me.a6_LV.FullRowSelect = True
        Me.a6_LV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.a6_LV.Location = New System.Drawing.Point(0, 0)
        Me.a6_LV.MultiSelect = False
        Me.a6_LV.Name = "a6_LV"
        Me.a6_LV.Size = New System.Drawing.Size(200, 100)
        Me.a6_LV.TabIndex = 6
        Me.a6_LV.TabStop = False
        Me.a6_LV.UseCompatibleStateImageBehavior = False
        Me.a6_LV.View = System.Windows.Forms.View.Details
        '
        'UninstallFiles
        '
        Me.UninstallFiles.FormattingEnabled = True
        Me.UninstallFiles.ItemHeight = 15
        Me.UninstallFiles.Location = New System.Drawing.Point(651, 12)
        Me.UninstallFiles.Name = "UninstallFiles"
        Me.UninstallFiles.Size = New System.Drawing.Size(147, 34)
        Me.UninstallFiles.Sorted = True
        Me.UninstallFiles.TabIndex = 83
        Me.UninstallFiles.Visible = False
        '
        'But_Proxy
        '
        Me.But_Proxy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.But_Proxy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.But_Proxy.Location = New System.Drawing.Point(185, 445)
        Me.But_Proxy.Name = "But_Proxy"
        Me.But_Proxy.Size = New System.Drawing.Size(100, 25)
        Me.But_Proxy.TabIndex = 13
        Me.But_Proxy.Text = "Proxy"
        Me.But_Proxy.UseVisualStyleBackColor = True
        '
        'Adr21
        '
        Me.Adr21.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Adr21.AutoSize = True
        Me.Adr21.BackColor = System.Drawing.Color.Transparent
        Me.Adr21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Adr21.ForeColor = System.Drawing.Color.Gray
        Me.Adr21.Location = New System.Drawing.Point(12, 428)
        Me.Adr21.Name = "Adr21"
        Me.Adr21.Size = New System.Drawing.Size(42, 13)
        Me.Adr21.TabIndex = 84
        Me.Adr21.Text = "Version"
        Me.Adr21.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LabelSize
        '
        Me.LabelSize.AutoSize = True
        Me.LabelSize.BackColor = System.Drawing.Color.White
        Me.LabelSize.Location = New System.Drawing.Point(817, 12)
        Me.LabelSize.Name = "LabelSize"
        Me.LabelSize.Size = New System.Drawing.Size(31, 15)
        Me.LabelSize.TabIndex = 87
        Me.LabelSize.Text = "XXX"
        Me.LabelSize.Visible = False
        '
        'FormClose
        '
        Me.FormClose.BackColor = System.Drawing.Color.Transparent
        Me.FormClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.FormClose.ErrorImage = CType(resources.GetObject("FormClose.ErrorImage"), System.Drawing.Image)
        Me.FormClose.Image = CType(resources.GetObject("FormClose.Image"), System.Drawing.Image)
        Me.FormClose.InitialImage = CType(resources.GetObject("FormClose.InitialImage"), System.Drawing.Image)
        Me.FormClose.Location = New System.Drawing.Point(585, 12)
        Me.FormClose.Name = "FormClose"
        Me.FormClose.Size = New System.Drawing.Size(47, 19)
        Me.FormClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.FormClose.TabIndex = 48
        Me.FormClose.TabStop = False
        '
        'Info
        '
        Me.Info.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Info.BackColor = System.Drawing.Color.Transparent
        Me.Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.ForeColor = System.Drawing.Color.Black
        Me.Info.Location = New System.Drawing.Point(285, 340)
        Me.Info.Name = "Info"
        Me.Info.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.Info.Size = New System.Drawing.Size(212, 57)
        Me.Info.TabIndex = 88
        Me.Info.Text = "Info"
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Info.Visible = False
        '
        'TextSize
        '
        Me.TextSize.AutoSize = True
        Me.TextSize.BackColor = System.Drawing.Color.White
        Me.TextSize.Location = New System.Drawing.Point(875, 13)
        Me.TextSize.Name = "TextSize"
        Me.TextSize.Size = New System.Drawing.Size(31, 15)
        Me.TextSize.TabIndex = 89
        Me.TextSize.Text = "XXX"
        Me.TextSize.Visible = False
        '
        'a4_PBrow
        '
        Me.a4_PBrow.BackColor = System.Drawing.Color.White
        Me.a4_PBrow.colorAverage = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.a4_PBrow.colorBorder = System.Drawing.Color.Silver
        Me.a4_PBrow.colorValue = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.a4_PBrow.drawAverageRectangle = True
        Me.a4_PBrow.drawBorder = True
        Me.a4_PBrow.drawKantenglaettung = System.Drawing.Drawing2D.SmoothingMode.None
        Me.a4_PBrow.drawMarginRectangle = 2
        Me.a4_PBrow.drawValueFilled = True
        Me.a4_PBrow.drawVertical = False
        Me.a4_PBrow.Location = New System.Drawing.Point(430, 12)
        Me.a4_PBrow.maximumValue = 100.0!
        Me.a4_PBrow.Name = "a4_PBrow"
        Me.a4_PBrow.Size = New System.Drawing.Size(79, 21)
        Me.a4_PBrow.TabIndex = 80
        Me.a4_PBrow.Visible = False
        '
        'Form_Wizard
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(1114, 480)
        Me.Controls.Add(Me.TextSize)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.LabelSize)
        Me.Controls.Add(Me.Adr21)
        Me.Controls.Add(Me.UninstallFiles)
        Me.Controls.Add(Me.a6_Pan)
        Me.Controls.Add(Me.a4_PBrow)
        Me.Controls.Add(Me.a5_Pan)
        Me.Controls.Add(Me.a4_Pan)
        Me.Controls.Add(Me.FormHeader)
        Me.Controls.Add(Me.a3_Pan)
        Me.Controls.Add(Me.a2_Pan)
        Me.Controls.Add(Me.Adr31)
        Me.Controls.Add(Me.Adr12)
        Me.Controls.Add(Me.Adr11)
        Me.Controls.Add(Me.Adr4)
        Me.Controls.Add(Me.Adr3)
        Me.Controls.Add(Me.Adr2)
        Me.Controls.Add(Me.Adr1)
        Me.Controls.Add(Me.But_help)
        Me.Controls.Add(Me.But_back)
        Me.Controls.Add(Me.But_fore)
        Me.Controls.Add(Me.But_Proxy)
        Me.Controls.Add(Me.But_cancel)
        Me.Controls.Add(Me.But_Fokus)
        Me.Controls.Add(Me.FormClose)
        Me.Controls.Add(Me.a1_Pan)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(2000, 1000)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "Form_Wizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GalmeFen"
        Me.a1_Pan.ResumeLayout(False)
        Me.a2_Pan.ResumeLayout(False)
        Me.a2_Pan.PerformLayout()
        CType(Me.a2_Linie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.a3_Pan.ResumeLayout(False)
        Me.a3_FC_HG.ResumeLayout(False)
        Me.a3_FC_HG.PerformLayout()
        CType(Me.PWDview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.a3_SN_HG.ResumeLayout(False)
        Me.a3_SN_HG.PerformLayout()
        Me.a4_Pan.ResumeLayout(False)
        CType(Me.a4_Linie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.A4_Changer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.a5_Pan.ResumeLayout(False)
        Me.a6_Pan.ResumeLayout(False)
        CType(Me.FormClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
