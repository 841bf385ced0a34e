<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JK_Import_KiP2
    Inherits JK_Bibliotekax_4.Form_Pusta

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JK_Import_KiP2))
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button_Zapisz = New System.Windows.Forms.Button()
        Me.Button_Plik = New System.Windows.Forms.Button()
        Me.Label_Strefa = New System.Windows.Forms.Label()
        Me.ComboBox_Listy = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Ostatnio = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RB_Laczona = New System.Windows.Forms.RadioButton()
        Me.RB_PESEL = New System.Windows.Forms.RadioButton()
        Me.RB_Imie = New System.Windows.Forms.RadioButton()
        Me.RB_Nazwisko = New System.Windows.Forms.RadioButton()
        Me.RB_Akronim = New System.Windows.Forms.RadioButton()
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty = New System.Windows.Forms.CheckBox()
        Me.Button_WczytajArkusz = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox_Arkusz = New System.Windows.Forms.ComboBox()
        Me.RadioButton_OsobneArkusze = New System.Windows.Forms.RadioButton()
        Me.RadioButton_JakoKolumny = New System.Windows.Forms.RadioButton()
        Me.Button_OdswiezLP = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox_Dodatek = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.Location = New System.Drawing.Point(132, 174)
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Location = New System.Drawing.Point(98, 120)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(410, 20)
        Me.TextBox1.TabIndex = 86
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "*.xls"
        Me.OpenFileDialog1.Filter = "Excel 2007|*.xlsx|Excel 97-2003|*.xls"
        '
        'Button_Zapisz
        '
        Me.Button_Zapisz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Zapisz.BackgroundImage = CType(resources.GetObject("Button_Zapisz.BackgroundImage"), System.Drawing.Image)
        Me.Button_Zapisz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Zapisz.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Zapisz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Zapisz.Image = CType(resources.GetObject("Button_Zapisz.Image"), System.Drawing.Image)
        Me.Button_Zapisz.Location = New System.Drawing.Point(573, 550)
        Me.Button_Zapisz.Name = "Button_Zapisz"
        Me.Button_Zapisz.Size = New System.Drawing.Size(131, 42)
        Me.Button_Zapisz.TabIndex = 83
        Me.Button_Zapisz.Text = "Rozpocznij import"
        Me.Button_Zapisz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Zapisz.UseVisualStyleBackColor = True
        '
        'Button_Plik
        '
        Me.Button_Plik.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Plik.BackgroundImage = CType(resources.GetObject("Button_Plik.BackgroundImage"), System.Drawing.Image)
        Me.Button_Plik.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Plik.Enabled = False
        Me.Button_Plik.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Plik.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Plik.Image = CType(resources.GetObject("Button_Plik.Image"), System.Drawing.Image)
        Me.Button_Plik.Location = New System.Drawing.Point(527, 111)
        Me.Button_Plik.Name = "Button_Plik"
        Me.Button_Plik.Size = New System.Drawing.Size(146, 42)
        Me.Button_Plik.TabIndex = 2
        Me.Button_Plik.Text = "Wskaż plik"
        Me.Button_Plik.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Plik.UseVisualStyleBackColor = True
        '
        'Label_Strefa
        '
        Me.Label_Strefa.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Strefa.AutoSize = True
        Me.Label_Strefa.Location = New System.Drawing.Point(385, 6)
        Me.Label_Strefa.Name = "Label_Strefa"
        Me.Label_Strefa.Size = New System.Drawing.Size(107, 13)
        Me.Label_Strefa.TabIndex = 93
        Me.Label_Strefa.Text = "Importuj do listy płac:"
        '
        'ComboBox_Listy
        '
        Me.ComboBox_Listy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Listy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Listy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Listy.FormattingEnabled = True
        Me.ComboBox_Listy.Location = New System.Drawing.Point(388, 22)
        Me.ComboBox_Listy.Name = "ComboBox_Listy"
        Me.ComboBox_Listy.Size = New System.Drawing.Size(249, 21)
        Me.ComboBox_Listy.TabIndex = 92
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 123)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 91
        Me.Label1.Text = "Plik do importu : "
        '
        'Label_Ostatnio
        '
        Me.Label_Ostatnio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Ostatnio.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ostatnio.Location = New System.Drawing.Point(9, 552)
        Me.Label_Ostatnio.Name = "Label_Ostatnio"
        Me.Label_Ostatnio.Size = New System.Drawing.Size(558, 37)
        Me.Label_Ostatnio.TabIndex = 93
        Me.Label_Ostatnio.Text = "brak błędów"
        Me.Label_Ostatnio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGridView1
        '
        Me.DataGridView1.AccessibleName = ""
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle17
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.Color.Orange
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.EnableHeadersVisualStyles = False
        Me.DataGridView1.GridColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridView1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowTemplate.Height = 18
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(685, 213)
        Me.DataGridView1.TabIndex = 87
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 321)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(695, 225)
        Me.TableLayoutPanel1.TabIndex = 95
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DataGridView1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(5, 7)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 6, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(685, 213)
        Me.Panel1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(20, 313)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 96
        Me.Label2.Text = "Wynik importu danych"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(9, 37)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(695, 273)
        Me.TableLayoutPanel2.TabIndex = 97
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox6)
        Me.Panel2.Controls.Add(Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty)
        Me.Panel2.Controls.Add(Me.Button_WczytajArkusz)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.ComboBox_Arkusz)
        Me.Panel2.Controls.Add(Me.RadioButton_OsobneArkusze)
        Me.Panel2.Controls.Add(Me.RadioButton_JakoKolumny)
        Me.Panel2.Controls.Add(Me.Button_OdswiezLP)
        Me.Panel2.Controls.Add(Me.Label_Strefa)
        Me.Panel2.Controls.Add(Me.Button_Plik)
        Me.Panel2.Controls.Add(Me.ComboBox_Listy)
        Me.Panel2.Controls.Add(Me.TextBox1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(5, 7)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 6, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(685, 261)
        Me.Panel2.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.RB_Laczona)
        Me.GroupBox6.Controls.Add(Me.RB_PESEL)
        Me.GroupBox6.Controls.Add(Me.RB_Imie)
        Me.GroupBox6.Controls.Add(Me.RB_Nazwisko)
        Me.GroupBox6.Controls.Add(Me.RB_Akronim)
        Me.GroupBox6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox6.Location = New System.Drawing.Point(10, 202)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(663, 42)
        Me.GroupBox6.TabIndex = 105
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Identyfikacja na podstawie:"
        '
        'RB_Laczona
        '
        Me.RB_Laczona.AutoSize = True
        Me.RB_Laczona.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RB_Laczona.Location = New System.Drawing.Point(492, 19)
        Me.RB_Laczona.Name = "RB_Laczona"
        Me.RB_Laczona.Size = New System.Drawing.Size(106, 17)
        Me.RB_Laczona.TabIndex = 4
        Me.RB_Laczona.Text = "kolumna łączona"
        Me.RB_Laczona.UseVisualStyleBackColor = True
        '
        'RB_PESEL
        '
        Me.RB_PESEL.AutoSize = True
        Me.RB_PESEL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RB_PESEL.Location = New System.Drawing.Point(294, 19)
        Me.RB_PESEL.Name = "RB_PESEL"
        Me.RB_PESEL.Size = New System.Drawing.Size(58, 17)
        Me.RB_PESEL.TabIndex = 3
        Me.RB_PESEL.Text = "pesel-u"
        Me.RB_PESEL.UseVisualStyleBackColor = True
        '
        'RB_Imie
        '
        Me.RB_Imie.AutoSize = True
        Me.RB_Imie.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RB_Imie.Location = New System.Drawing.Point(156, 19)
        Me.RB_Imie.Name = "RB_Imie"
        Me.RB_Imie.Size = New System.Drawing.Size(108, 17)
        Me.RB_Imie.TabIndex = 2
        Me.RB_Imie.Text = "imienia i nazwiska"
        Me.RB_Imie.UseVisualStyleBackColor = True
        '
        'RB_Nazwisko
        '
        Me.RB_Nazwisko.AutoSize = True
        Me.RB_Nazwisko.Checked = True
        Me.RB_Nazwisko.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RB_Nazwisko.Location = New System.Drawing.Point(25, 19)
        Me.RB_Nazwisko.Name = "RB_Nazwisko"
        Me.RB_Nazwisko.Size = New System.Drawing.Size(108, 17)
        Me.RB_Nazwisko.TabIndex = 0
        Me.RB_Nazwisko.TabStop = True
        Me.RB_Nazwisko.Text = "nazwiska i imienia"
        Me.RB_Nazwisko.UseVisualStyleBackColor = True
        '
        'RB_Akronim
        '
        Me.RB_Akronim.AutoSize = True
        Me.RB_Akronim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RB_Akronim.Location = New System.Drawing.Point(390, 19)
        Me.RB_Akronim.Name = "RB_Akronim"
        Me.RB_Akronim.Size = New System.Drawing.Size(67, 17)
        Me.RB_Akronim.TabIndex = 1
        Me.RB_Akronim.Text = "akronimu"
        Me.RB_Akronim.UseVisualStyleBackColor = True
        '
        'CheckBox_Czy_Aktualizuj_Elementy_Wyplaty
        '
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.AutoSize = True
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.Location = New System.Drawing.Point(391, 53)
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.Name = "CheckBox_Czy_Aktualizuj_Elementy_Wyplaty"
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.Size = New System.Drawing.Size(188, 17)
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.TabIndex = 106
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.Text = "Czy aktualizować elementy wyplaty" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CheckBox_Czy_Aktualizuj_Elementy_Wyplaty.UseVisualStyleBackColor = True
        '
        'Button_WczytajArkusz
        '
        Me.Button_WczytajArkusz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_WczytajArkusz.BackgroundImage = CType(resources.GetObject("Button_WczytajArkusz.BackgroundImage"), System.Drawing.Image)
        Me.Button_WczytajArkusz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_WczytajArkusz.Enabled = False
        Me.Button_WczytajArkusz.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_WczytajArkusz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_WczytajArkusz.Image = CType(resources.GetObject("Button_WczytajArkusz.Image"), System.Drawing.Image)
        Me.Button_WczytajArkusz.Location = New System.Drawing.Point(527, 154)
        Me.Button_WczytajArkusz.Name = "Button_WczytajArkusz"
        Me.Button_WczytajArkusz.Size = New System.Drawing.Size(146, 42)
        Me.Button_WczytajArkusz.TabIndex = 105
        Me.Button_WczytajArkusz.Text = "Wczytaj dane"
        Me.Button_WczytajArkusz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_WczytajArkusz.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 166)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 104
        Me.Label6.Text = "Nazwa arkusza:"
        '
        'ComboBox_Arkusz
        '
        Me.ComboBox_Arkusz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_Arkusz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Arkusz.Enabled = False
        Me.ComboBox_Arkusz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Arkusz.FormattingEnabled = True
        Me.ComboBox_Arkusz.Location = New System.Drawing.Point(98, 163)
        Me.ComboBox_Arkusz.Name = "ComboBox_Arkusz"
        Me.ComboBox_Arkusz.Size = New System.Drawing.Size(410, 21)
        Me.ComboBox_Arkusz.TabIndex = 103
        '
        'RadioButton_OsobneArkusze
        '
        Me.RadioButton_OsobneArkusze.AutoSize = True
        Me.RadioButton_OsobneArkusze.Checked = True
        Me.RadioButton_OsobneArkusze.Location = New System.Drawing.Point(21, 27)
        Me.RadioButton_OsobneArkusze.Name = "RadioButton_OsobneArkusze"
        Me.RadioButton_OsobneArkusze.Size = New System.Drawing.Size(172, 17)
        Me.RadioButton_OsobneArkusze.TabIndex = 101
        Me.RadioButton_OsobneArkusze.TabStop = True
        Me.RadioButton_OsobneArkusze.Text = "dodatki w osobnych arkuszach"
        Me.RadioButton_OsobneArkusze.UseVisualStyleBackColor = True
        '
        'RadioButton_JakoKolumny
        '
        Me.RadioButton_JakoKolumny.AutoSize = True
        Me.RadioButton_JakoKolumny.Location = New System.Drawing.Point(21, 10)
        Me.RadioButton_JakoKolumny.Name = "RadioButton_JakoKolumny"
        Me.RadioButton_JakoKolumny.Size = New System.Drawing.Size(161, 17)
        Me.RadioButton_JakoKolumny.TabIndex = 100
        Me.RadioButton_JakoKolumny.Text = "dodatki jako kolumny w pliku"
        Me.RadioButton_JakoKolumny.UseVisualStyleBackColor = True
        '
        'Button_OdswiezLP
        '
        Me.Button_OdswiezLP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OdswiezLP.BackgroundImage = CType(resources.GetObject("Button_OdswiezLP.BackgroundImage"), System.Drawing.Image)
        Me.Button_OdswiezLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_OdswiezLP.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_OdswiezLP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OdswiezLP.Image = CType(resources.GetObject("Button_OdswiezLP.Image"), System.Drawing.Image)
        Me.Button_OdswiezLP.Location = New System.Drawing.Point(643, 16)
        Me.Button_OdswiezLP.Name = "Button_OdswiezLP"
        Me.Button_OdswiezLP.Size = New System.Drawing.Size(30, 30)
        Me.Button_OdswiezLP.TabIndex = 99
        Me.Button_OdswiezLP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_OdswiezLP.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Dodatek)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(311, 52)
        Me.GroupBox1.TabIndex = 102
        Me.GroupBox1.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 95
        Me.Label4.Text = "Dodatek:"
        '
        'ComboBox_Dodatek
        '
        Me.ComboBox_Dodatek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Dodatek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Dodatek.FormattingEnabled = True
        Me.ComboBox_Dodatek.Items.AddRange(New Object() {"Premia uznaniowa", "Delegacja", "Dyżur", "Premia_za_dyspozycyjność"})
        Me.ComboBox_Dodatek.Location = New System.Drawing.Point(91, 20)
        Me.ComboBox_Dodatek.Name = "ComboBox_Dodatek"
        Me.ComboBox_Dodatek.Size = New System.Drawing.Size(210, 21)
        Me.ComboBox_Dodatek.TabIndex = 94
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label3.Location = New System.Drawing.Point(41, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 13)
        Me.Label3.TabIndex = 98
        Me.Label3.Text = "Wskaż co będzie importowane"
        '
        'JK_Import_KiP2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(716, 630)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label_Ostatnio)
        Me.Controls.Add(Me.Button_Zapisz)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(716, 519)
        Me.Name = "JK_Import_KiP2"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Import KiP2"
        Me.Controls.SetChildIndex(Me.Button_Zapisz, 0)
        Me.Controls.SetChildIndex(Me.Label_Ostatnio, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button_Plik As System.Windows.Forms.Button
    Public WithEvents Button_Zapisz As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ComboBox_Listy As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_Strefa As System.Windows.Forms.Label
    Friend WithEvents Label_Ostatnio As System.Windows.Forms.Label
    Public WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Dodatek As System.Windows.Forms.ComboBox
    Public WithEvents Button_OdswiezLP As System.Windows.Forms.Button
    Friend WithEvents RadioButton_OsobneArkusze As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_JakoKolumny As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button_WczytajArkusz As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Arkusz As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_Czy_Aktualizuj_Elementy_Wyplaty As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_PESEL As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Imie As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Nazwisko As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Akronim As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Laczona As System.Windows.Forms.RadioButton
End Class
