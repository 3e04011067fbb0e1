Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveCopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CSVToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men6ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men7ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Men8ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrashReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CurrentLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeyondATClogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeeAllErrorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GSXMapperToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MapStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenstreetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpencycleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TALTAREXDiscordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.textbox1 = New System.Windows.Forms.RichTextBox()
        Me.AtisList = New System.Windows.Forms.ListView()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TimeLineList = New System.Windows.Forms.ListView()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RouteList = New System.Windows.Forms.ListView()
        Me.ListBox4 = New System.Windows.Forms.ListBox()
        Me.ContactList = New System.Windows.Forms.ListView()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.ItemListView = New System.Windows.Forms.ListView()
        Me.RichTextOutput = New System.Windows.Forms.RichTextBox()
        Me.FlightsList = New System.Windows.Forms.ListView()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ArrivalList = New System.Windows.Forms.ListView()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.DepartureList = New System.Windows.Forms.ListView()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.FlightListView = New System.Windows.Forms.ListView()
        Me.AllFlightsList = New System.Windows.Forms.ListView()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ListBox5 = New System.Windows.Forms.ListBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.GMapControl1 = New GMap.NET.WindowsForms.GMapControl()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.GsxRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.TabPage13.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.menu1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolStripMenuItem4, Me.MapStyleToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1200, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenLogToolStripMenuItem, Me.ToolStripMenuItem17, Me.ToolStripMenuItem7, Me.ToolStripMenuItem2, Me.SaveCopyToolStripMenuItem, Me.CSVToolStripMenuItem1, Me.ToolStripMenuItem3, Me.ToolStripSeparator1, Me.ToolStripMenuItem1, Me.ToolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenLogToolStripMenuItem
        '
        Me.OpenLogToolStripMenuItem.Name = "OpenLogToolStripMenuItem"
        Me.OpenLogToolStripMenuItem.Text = "Open Log..."
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Text = "Load previous log"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Text = "Open archived log..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Text = "Archive log..."
        '
        'SaveCopyToolStripMenuItem
        '
        Me.SaveCopyToolStripMenuItem.Name = "SaveCopyToolStripMenuItem"
        Me.SaveCopyToolStripMenuItem.Text = "Save copy..."
        '
        'CSVToolStripMenuItem1
        '
        Me.CSVToolStripMenuItem1.Name = "CSVToolStripMenuItem1"
        Me.CSVToolStripMenuItem1.Text = "Export CSV..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Text = "Print..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Men1ToolStripMenuItem, Me.Men2ToolStripMenuItem, Me.Men3ToolStripMenuItem, Me.Men4ToolStripMenuItem, Me.Men5ToolStripMenuItem, Me.Men6ToolStripMenuItem, Me.Men7ToolStripMenuItem, Me.Men8ToolStripMenuItem, Me.ToolStripSeparator5, Me.ClearAllToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "Recent files"
        '
        'Men1ToolStripMenuItem
        '
        Me.Men1ToolStripMenuItem.Name = "Men1ToolStripMenuItem"
        '
        'Men2ToolStripMenuItem
        '
        Me.Men2ToolStripMenuItem.Name = "Men2ToolStripMenuItem"
        '
        'Men3ToolStripMenuItem
        '
        Me.Men3ToolStripMenuItem.Name = "Men3ToolStripMenuItem"
        '
        'Men4ToolStripMenuItem
        '
        Me.Men4ToolStripMenuItem.Name = "Men4ToolStripMenuItem"
        '
        'Men5ToolStripMenuItem
        '
        Me.Men5ToolStripMenuItem.Name = "Men5ToolStripMenuItem"
        '
        'Men6ToolStripMenuItem
        '
        Me.Men6ToolStripMenuItem.Name = "Men6ToolStripMenuItem"
        '
        'Men7ToolStripMenuItem
        '
        Me.Men7ToolStripMenuItem.Name = "Men7ToolStripMenuItem"
        '
        'Men8ToolStripMenuItem
        '
        Me.Men8ToolStripMenuItem.Name = "Men8ToolStripMenuItem"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'ClearAllToolStripMenuItem
        '
        Me.ClearAllToolStripMenuItem.Name = "ClearAllToolStripMenuItem"
        Me.ClearAllToolStripMenuItem.Text = "Clear all"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.ToolStripMenuItem5, Me.CrashReportToolStripMenuItem, Me.GSXMapperToolStripMenuItem, Me.ToolStripMenuItem6})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Text = "Tools"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Text = "Options..."
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Text = "Open log as text"
        '
        'CrashReportToolStripMenuItem
        '
        Me.CrashReportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenLogToolStripMenuItem1, Me.CurrentLogToolStripMenuItem, Me.BeyondATClogToolStripMenuItem, Me.SeeAllErrorsToolStripMenuItem})
        Me.CrashReportToolStripMenuItem.Name = "CrashReportToolStripMenuItem"
        Me.CrashReportToolStripMenuItem.Text = "Crash report"
        '
        'OpenLogToolStripMenuItem1
        '
        Me.OpenLogToolStripMenuItem1.Name = "OpenLogToolStripMenuItem1"
        Me.OpenLogToolStripMenuItem1.Text = "Open log..."
        '
        'CurrentLogToolStripMenuItem
        '
        Me.CurrentLogToolStripMenuItem.Name = "CurrentLogToolStripMenuItem"
        Me.CurrentLogToolStripMenuItem.Text = "Current log"
        '
        'BeyondATClogToolStripMenuItem
        '
        Me.BeyondATClogToolStripMenuItem.Name = "BeyondATClogToolStripMenuItem"
        Me.BeyondATClogToolStripMenuItem.Text = "Save ATC add-on log..."
        '
        'SeeAllErrorsToolStripMenuItem
        '
        Me.SeeAllErrorsToolStripMenuItem.Name = "SeeAllErrorsToolStripMenuItem"
        Me.SeeAllErrorsToolStripMenuItem.Text = "See all errors"
        '
        'GSXMapperToolStripMenuItem
        '
        Me.GSXMapperToolStripMenuItem.Name = "GSXMapperToolStripMenuItem"
        Me.GSXMapperToolStripMenuItem.Text = "GSX Mapper"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Text = "Check for updates"
        '
        'MapStyleToolStripMenuItem
        '
        Me.MapStyleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenstreetToolStripMenuItem, Me.OpencycleToolStripMenuItem, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16})
        Me.MapStyleToolStripMenuItem.Name = "MapStyleToolStripMenuItem"
        Me.MapStyleToolStripMenuItem.Text = "Map style"
        '
        'OpenstreetToolStripMenuItem
        '
        Me.OpenstreetToolStripMenuItem.Name = "OpenstreetToolStripMenuItem"
        Me.OpenstreetToolStripMenuItem.Text = "OpenStreetMap"
        '
        'OpencycleToolStripMenuItem
        '
        Me.OpencycleToolStripMenuItem.Name = "OpencycleToolStripMenuItem"
        Me.OpencycleToolStripMenuItem.Text = "OpenCycleMap"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Text = "Bing"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Text = "Bing satellite"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Text = "Bing hybrid"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Text = "Google terrain"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Text = "Google satellite"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Text = "Google hybrid"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Text = "ArcGIS topo"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Text = "ArcGIS street"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Text = "ArcGIS relief"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.WebsiteToolStripMenuItem, Me.TALTAREXDiscordToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'WebsiteToolStripMenuItem
        '
        Me.WebsiteToolStripMenuItem.Name = "WebsiteToolStripMenuItem"
        Me.WebsiteToolStripMenuItem.Text = "Website"
        '
        'TALTAREXDiscordToolStripMenuItem
        '
        Me.TALTAREXDiscordToolStripMenuItem.Name = "TALTAREXDiscordToolStripMenuItem"
        Me.TALTAREXDiscordToolStripMenuItem.Text = "Discord"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 30)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 28)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Scan Player.log"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(145, 34)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(160, 20)
        Me.TextBox2.TabIndex = 2
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(311, 32)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(70, 24)
        Me.Button5.TabIndex = 3
        Me.Button5.Text = "Search"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(387, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Found:0"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(455, 32)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(60, 24)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "Clear"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(525, 33)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(200, 22)
        Me.ProgressBar1.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(735, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = ".../ ..."
        '
        'ComboBox1
        '
        Me.ComboBox1.Enabled = False
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(976, 33)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(100, 21)
        Me.ComboBox1.TabIndex = 8
        '
        'Button8
        '
        Me.Button8.Enabled = False
        Me.Button8.Location = New System.Drawing.Point(1086, 31)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(100, 25)
        Me.Button8.TabIndex = 9
        Me.Button8.Text = "Start Timer"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Controls.Add(Me.TabPage11)
        Me.TabControl1.Controls.Add(Me.TabPage12)
        Me.TabControl1.Controls.Add(Me.TabPage13)
        Me.TabControl1.Location = New System.Drawing.Point(12, 64)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1176, 724)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label29)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.TextBox12)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.textbox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Flight"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.AtisList)
        Me.TabPage2.Controls.Add(Me.TextBox3)
        Me.TabPage2.Controls.Add(Me.TextBox6)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "ATC"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TimeLineList)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Timeline"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PictureBox2)
        Me.TabPage4.Controls.Add(Me.PictureBox3)
        Me.TabPage4.Controls.Add(Me.RouteList)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Route"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ListBox4)
        Me.TabPage5.Controls.Add(Me.ContactList)
        Me.TabPage5.Controls.Add(Me.TextBox4)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Contacts"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.ItemListView)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "CPDLC"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.RichTextOutput)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "ATIS"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.FlightsList)
        Me.TabPage8.Controls.Add(Me.Button2)
        Me.TabPage8.Controls.Add(Me.Button10)
        Me.TabPage8.Controls.Add(Me.Button11)
        Me.TabPage8.Controls.Add(Me.CheckBox5)
        Me.TabPage8.Controls.Add(Me.CheckBox7)
        Me.TabPage8.Controls.Add(Me.Label21)
        Me.TabPage8.Controls.Add(Me.ArrivalList)
        Me.TabPage8.Controls.Add(Me.Label22)
        Me.TabPage8.Controls.Add(Me.DepartureList)
        Me.TabPage8.Controls.Add(Me.PictureBox5)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Traffic"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.FlightListView)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "Messages"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.AllFlightsList)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage10.TabIndex = 9
        Me.TabPage10.Text = "Liveries"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'TabPage11
        '
        Me.TabPage11.Controls.Add(Me.Button12)
        Me.TabPage11.Controls.Add(Me.ListBox2)
        Me.TabPage11.Controls.Add(Me.ListBox5)
        Me.TabPage11.Controls.Add(Me.Button14)
        Me.TabPage11.Controls.Add(Me.Button15)
        Me.TabPage11.Controls.Add(Me.PictureBox7)
        Me.TabPage11.Controls.Add(Me.TextBox8)
        Me.TabPage11.Controls.Add(Me.Button16)
        Me.TabPage11.Controls.Add(Me.Button22)
        Me.TabPage11.Controls.Add(Me.TextBox7)
        Me.TabPage11.Location = New System.Drawing.Point(4, 22)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage11.TabIndex = 10
        Me.TabPage11.Text = "SimBrief"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.PictureBox8)
        Me.TabPage12.Controls.Add(Me.Label26)
        Me.TabPage12.Controls.Add(Me.Label23)
        Me.TabPage12.Controls.Add(Me.Label24)
        Me.TabPage12.Controls.Add(Me.PictureBox10)
        Me.TabPage12.Controls.Add(Me.PictureBox9)
        Me.TabPage12.Controls.Add(Me.GMapControl1)
        Me.TabPage12.Controls.Add(Me.PictureBox1)
        Me.TabPage12.Controls.Add(Me.PictureBox4)
        Me.TabPage12.Controls.Add(Me.RadioButton1)
        Me.TabPage12.Controls.Add(Me.RadioButton2)
        Me.TabPage12.Controls.Add(Me.CheckBox1)
        Me.TabPage12.Controls.Add(Me.CheckBox2)
        Me.TabPage12.Controls.Add(Me.CheckBox3)
        Me.TabPage12.Controls.Add(Me.CheckBox4)
        Me.TabPage12.Controls.Add(Me.CheckBox6)
        Me.TabPage12.Controls.Add(Me.CheckBox9)
        Me.TabPage12.Controls.Add(Me.CheckBox10)
        Me.TabPage12.Controls.Add(Me.CheckBox11)
        Me.TabPage12.Controls.Add(Me.TextBox10)
        Me.TabPage12.Controls.Add(Me.Label28)
        Me.TabPage12.Controls.Add(Me.ComboBox2)
        Me.TabPage12.Controls.Add(Me.Button3)
        Me.TabPage12.Controls.Add(Me.TextBox5)
        Me.TabPage12.Controls.Add(Me.Button6)
        Me.TabPage12.Controls.Add(Me.Label19)
        Me.TabPage12.Controls.Add(Me.PictureBox6)
        Me.TabPage12.Controls.Add(Me.GroupBox1)
        Me.TabPage12.Location = New System.Drawing.Point(4, 22)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage12.TabIndex = 11
        Me.TabPage12.Text = "Map"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.ListBox1)
        Me.TabPage13.Controls.Add(Me.ListBox3)
        Me.TabPage13.Controls.Add(Me.PictureBox11)
        Me.TabPage13.Controls.Add(Me.Label32)
        Me.TabPage13.Controls.Add(Me.Button7)
        Me.TabPage13.Controls.Add(Me.Button9)
        Me.TabPage13.Controls.Add(Me.Label35)
        Me.TabPage13.Controls.Add(Me.GsxRichTextBox)
        Me.TabPage13.Location = New System.Drawing.Point(4, 22)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Size = New System.Drawing.Size(1168, 698)
        Me.TabPage13.TabIndex = 12
        Me.TabPage13.Text = "GSX"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Dep:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Dest:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 54)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(67, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Callsign:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(250, 54)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(8, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = ""
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 76)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(39, 13)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Type:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label29.Location = New System.Drawing.Point(10, 98)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(39, 13)
        Me.Label29.TabIndex = 5
        Me.Label29.Text = "Atis:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(400, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(25, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "P1:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(400, 32)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(25, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "P2:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(400, 54)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(67, 13)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "Approach:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(400, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(8, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = ""
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(400, 98)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(130, 13)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "Available liveries"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(750, 10)
        Me.TextBox12.Multiline = True
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox12.Size = New System.Drawing.Size(400, 105)
        Me.TextBox12.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 122)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Route:"
        '
        'textbox1
        '
        Me.textbox1.Location = New System.Drawing.Point(10, 145)
        Me.textbox1.Name = "textbox1"
        Me.textbox1.Size = New System.Drawing.Size(1140, 520)
        Me.textbox1.TabIndex = 13
        Me.textbox1.Text = ""
        '
        'AtisList
        '
        Me.AtisList.FullRowSelect = True
        Me.AtisList.BackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.AtisList.ForeColor = System.Drawing.Color.White
        Me.AtisList.Location = New System.Drawing.Point(0, 0)
        Me.AtisList.Name = "AtisList"
        Me.AtisList.Size = New System.Drawing.Size(1148, 655)
        Me.AtisList.TabIndex = 0
        Me.AtisList.UseCompatibleStateImageBehavior = False
        Me.AtisList.View = System.Windows.Forms.View.Details
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(0, 655)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(1148, 20)
        Me.TextBox3.TabIndex = 1
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(0, 675)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(1148, 20)
        Me.TextBox6.TabIndex = 2
        '
        'TimeLineList
        '
        Me.TimeLineList.FullRowSelect = True
        Me.TimeLineList.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.TimeLineList.ForeColor = System.Drawing.Color.White
        Me.TimeLineList.Location = New System.Drawing.Point(0, 0)
        Me.TimeLineList.Name = "TimeLineList"
        Me.TimeLineList.Size = New System.Drawing.Size(1148, 668)
        Me.TimeLineList.TabIndex = 0
        Me.TimeLineList.UseCompatibleStateImageBehavior = False
        Me.TimeLineList.View = System.Windows.Forms.View.Details
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.Location = New System.Drawing.Point(5, 5)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(700, 150)
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.White
        Me.PictureBox3.Location = New System.Drawing.Point(710, 5)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(300, 150)
        Me.PictureBox3.TabIndex = 1
        Me.PictureBox3.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton4)
        Me.GroupBox1.Controls.Add(Me.RadioButton5)
        Me.GroupBox1.Location = New System.Drawing.Point(870, 487)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 36)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.Text = "Chart"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(10, 14)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(108, 17)
        Me.RadioButton3.TabIndex = 0
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Whole flight"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(120, 14)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(73, 17)
        Me.RadioButton4.TabIndex = 1
        Me.RadioButton4.Text = "Descent"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(200, 14)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(60, 17)
        Me.RadioButton5.TabIndex = 2
        Me.RadioButton5.Text = "Climb"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RouteList
        '
        Me.RouteList.FullRowSelect = True
        Me.RouteList.BackColor = System.Drawing.Color.White
        Me.RouteList.ForeColor = System.Drawing.Color.Black
        Me.RouteList.Location = New System.Drawing.Point(0, 160)
        Me.RouteList.Name = "RouteList"
        Me.RouteList.Size = New System.Drawing.Size(1148, 508)
        Me.RouteList.TabIndex = 3
        Me.RouteList.UseCompatibleStateImageBehavior = False
        Me.RouteList.View = System.Windows.Forms.View.Details
        '
        'ListBox4
        '
        Me.ListBox4.FormattingEnabled = True
        Me.ListBox4.Location = New System.Drawing.Point(0, 0)
        Me.ListBox4.Name = "ListBox4"
        Me.ListBox4.Size = New System.Drawing.Size(120, 655)
        Me.ListBox4.TabIndex = 0
        '
        'ContactList
        '
        Me.ContactList.FullRowSelect = True
        Me.ContactList.BackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.ContactList.ForeColor = System.Drawing.Color.White
        Me.ContactList.Location = New System.Drawing.Point(125, 0)
        Me.ContactList.Name = "ContactList"
        Me.ContactList.Size = New System.Drawing.Size(1023, 655)
        Me.ContactList.TabIndex = 1
        Me.ContactList.UseCompatibleStateImageBehavior = False
        Me.ContactList.View = System.Windows.Forms.View.Details
        '
        'TextBox4
        '
        Me.TextBox4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TextBox4.Location = New System.Drawing.Point(0, 658)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox4.Size = New System.Drawing.Size(1168, 40)
        Me.TextBox4.TabIndex = 2
        '
        'ItemListView
        '
        Me.ItemListView.FullRowSelect = True
        Me.ItemListView.Location = New System.Drawing.Point(0, 0)
        Me.ItemListView.Name = "ItemListView"
        Me.ItemListView.Size = New System.Drawing.Size(1148, 625)
        Me.ItemListView.TabIndex = 0
        Me.ItemListView.UseCompatibleStateImageBehavior = False
        Me.ItemListView.View = System.Windows.Forms.View.Details
        '
        'RichTextOutput
        '
        Me.RichTextOutput.Location = New System.Drawing.Point(0, 0)
        Me.RichTextOutput.Name = "RichTextOutput"
        Me.RichTextOutput.Size = New System.Drawing.Size(1148, 665)
        Me.RichTextOutput.TabIndex = 0
        Me.RichTextOutput.Text = ""
        '
        'FlightsList
        '
        Me.FlightsList.FullRowSelect = True
        Me.FlightsList.Location = New System.Drawing.Point(0, 0)
        Me.FlightsList.Name = "FlightsList"
        Me.FlightsList.Size = New System.Drawing.Size(700, 620)
        Me.FlightsList.TabIndex = 0
        Me.FlightsList.UseCompatibleStateImageBehavior = False
        Me.FlightsList.View = System.Windows.Forms.View.Details
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(0, 630)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 25)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Departure"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(105, 630)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(100, 25)
        Me.Button10.TabIndex = 2
        Me.Button10.Text = "Destination"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(210, 630)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(70, 25)
        Me.Button11.TabIndex = 3
        Me.Button11.Text = "Here"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(295, 634)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(101, 17)
        Me.CheckBox5.TabIndex = 4
        Me.CheckBox5.Text = "Dep. runway"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(400, 634)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(108, 17)
        Me.CheckBox7.TabIndex = 5
        Me.CheckBox7.Text = "Dest. runway"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(710, 275)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(60, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Arrivals"
        '
        'ArrivalList
        '
        Me.ArrivalList.FullRowSelect = True
        Me.ArrivalList.Location = New System.Drawing.Point(710, 18)
        Me.ArrivalList.Name = "ArrivalList"
        Me.ArrivalList.Size = New System.Drawing.Size(448, 250)
        Me.ArrivalList.TabIndex = 7
        Me.ArrivalList.UseCompatibleStateImageBehavior = False
        Me.ArrivalList.View = System.Windows.Forms.View.Details
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(710, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(74, 13)
        Me.Label22.TabIndex = 8
        Me.Label22.Text = "Departures"
        '
        'DepartureList
        '
        Me.DepartureList.FullRowSelect = True
        Me.DepartureList.Location = New System.Drawing.Point(710, 293)
        Me.DepartureList.Name = "DepartureList"
        Me.DepartureList.Size = New System.Drawing.Size(448, 250)
        Me.DepartureList.TabIndex = 9
        Me.DepartureList.UseCompatibleStateImageBehavior = False
        Me.DepartureList.View = System.Windows.Forms.View.Details
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(710, 550)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(300, 110)
        Me.PictureBox5.TabIndex = 10
        Me.PictureBox5.TabStop = False
        '
        'FlightListView
        '
        Me.FlightListView.FullRowSelect = True
        Me.FlightListView.Location = New System.Drawing.Point(0, 0)
        Me.FlightListView.Name = "FlightListView"
        Me.FlightListView.Size = New System.Drawing.Size(1148, 668)
        Me.FlightListView.TabIndex = 0
        Me.FlightListView.UseCompatibleStateImageBehavior = False
        Me.FlightListView.View = System.Windows.Forms.View.Details
        '
        'AllFlightsList
        '
        Me.AllFlightsList.FullRowSelect = True
        Me.AllFlightsList.Location = New System.Drawing.Point(0, 0)
        Me.AllFlightsList.Name = "AllFlightsList"
        Me.AllFlightsList.Size = New System.Drawing.Size(1148, 668)
        Me.AllFlightsList.TabIndex = 0
        Me.AllFlightsList.UseCompatibleStateImageBehavior = False
        Me.AllFlightsList.View = System.Windows.Forms.View.Details
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(5, 5)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(120, 25)
        Me.Button12.TabIndex = 0
        Me.Button12.Text = "Load SimBrief"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(5, 35)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(250, 200)
        Me.ListBox2.TabIndex = 1
        '
        'ListBox5
        '
        Me.ListBox5.FormattingEnabled = True
        Me.ListBox5.Location = New System.Drawing.Point(5, 240)
        Me.ListBox5.Name = "ListBox5"
        Me.ListBox5.Size = New System.Drawing.Size(250, 150)
        Me.ListBox5.TabIndex = 2
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(5, 395)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(40, 25)
        Me.Button14.TabIndex = 3
        Me.Button14.Text = "<"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(50, 395)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(40, 25)
        Me.Button15.TabIndex = 4
        Me.Button15.Text = ">"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(260, 35)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(450, 450)
        Me.PictureBox7.TabIndex = 5
        Me.PictureBox7.TabStop = False
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(720, 7)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(200, 20)
        Me.TextBox8.TabIndex = 6
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(925, 5)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(60, 23)
        Me.Button16.TabIndex = 7
        Me.Button16.Text = "Find"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(990, 5)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(80, 23)
        Me.Button22.TabIndex = 8
        Me.Button22.Text = "ATC FPL"
        Me.Button22.UseVisualStyleBackColor = True
        '
        'TextBox7
        '
        Me.TextBox7.HideSelection = False
        Me.TextBox7.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.TextBox7.Location = New System.Drawing.Point(720, 35)
        Me.TextBox7.Multiline = True
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.ReadOnly = True
        Me.TextBox7.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox7.Size = New System.Drawing.Size(430, 630)
        Me.TextBox7.TabIndex = 9
        Me.TextBox7.WordWrap = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox8.Location = New System.Drawing.Point(300, 525)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(400, 150)
        Me.PictureBox8.TabIndex = 0
        Me.PictureBox8.TabStop = False
        Me.PictureBox8.Visible = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.LightYellow
        Me.Label26.Location = New System.Drawing.Point(100, 100)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(8, 13)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = ""
        Me.Label26.Visible = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(5, 5)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(8, 13)
        Me.Label23.TabIndex = 2
        Me.Label23.Text = ""
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(5, 25)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(25, 13)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "---"
        '
        'PictureBox10
        '
        Me.PictureBox10.BackColor = System.Drawing.Color.Red
        Me.PictureBox10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox10.Location = New System.Drawing.Point(830, 5)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox10.TabIndex = 4
        Me.PictureBox10.TabStop = False
        Me.PictureBox10.Visible = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(860, 520)
        Me.PictureBox9.TabIndex = 5
        Me.PictureBox9.TabStop = False
        Me.PictureBox9.Visible = False
        '
        'GMapControl1
        '
        Me.GMapControl1.Location = New System.Drawing.Point(0, 0)
        Me.GMapControl1.Name = "GMapControl1"
        Me.GMapControl1.Size = New System.Drawing.Size(860, 520)
        Me.GMapControl1.TabIndex = 6
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(0, 525)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1148, 140)
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(870, 5)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(120, 200)
        Me.PictureBox4.TabIndex = 8
        Me.PictureBox4.TabStop = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(1000, 5)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(80, 17)
        Me.RadioButton1.TabIndex = 9
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Altitude"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(1000, 27)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(60, 17)
        Me.RadioButton2.TabIndex = 10
        Me.RadioButton2.Text = "Speed"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(1000, 50)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(94, 17)
        Me.CheckBox1.TabIndex = 11
        Me.CheckBox1.Text = "Call signs"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(1000, 72)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(108, 17)
        Me.CheckBox2.TabIndex = 12
        Me.CheckBox2.Text = "Instructions"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(1000, 94)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(66, 17)
        Me.CheckBox3.TabIndex = 13
        Me.CheckBox3.Text = "Labels"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(1000, 116)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(122, 17)
        Me.CheckBox4.TabIndex = 14
        Me.CheckBox4.Text = "SimBrief route"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(1000, 138)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(87, 17)
        Me.CheckBox6.TabIndex = 15
        Me.CheckBox6.Text = "Alternate"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(1000, 160)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(108, 17)
        Me.CheckBox9.TabIndex = 16
        Me.CheckBox9.Text = "Live traffic"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(1000, 182)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(60, 17)
        Me.CheckBox10.TabIndex = 17
        Me.CheckBox10.Text = "Logos"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(1000, 204)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(73, 17)
        Me.CheckBox11.TabIndex = 18
        Me.CheckBox11.Text = "9 miles"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(1085, 202)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(35, 20)
        Me.TextBox10.TabIndex = 19
        Me.TextBox10.Text = "9"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(1000, 228)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(8, 13)
        Me.Label28.TabIndex = 20
        Me.Label28.Text = ""
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(870, 250)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(140, 21)
        Me.ComboBox2.TabIndex = 21
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(1015, 249)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(100, 23)
        Me.Button3.TabIndex = 22
        Me.Button3.Text = "Departure"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(870, 280)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(140, 20)
        Me.TextBox5.TabIndex = 23
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(1015, 278)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(100, 23)
        Me.Button6.TabIndex = 24
        Me.Button6.Text = "Find call sign"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label19.Location = New System.Drawing.Point(870, 310)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(130, 13)
        Me.Label19.TabIndex = 25
        Me.Label19.Text = "Missing Liveries:0"
        '
        'PictureBox6
        '
        Me.PictureBox6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox6.Location = New System.Drawing.Point(870, 335)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(280, 150)
        Me.PictureBox6.TabIndex = 26
        Me.PictureBox6.TabStop = False
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(0, 0)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(200, 660)
        Me.ListBox1.TabIndex = 0
        '
        'ListBox3
        '
        Me.ListBox3.FormattingEnabled = True
        Me.ListBox3.Location = New System.Drawing.Point(205, 0)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.Size = New System.Drawing.Size(150, 660)
        Me.ListBox3.TabIndex = 1
        '
        'PictureBox11
        '
        Me.PictureBox11.BackColor = System.Drawing.Color.LightGreen
        Me.PictureBox11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox11.Location = New System.Drawing.Point(360, 5)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox11.TabIndex = 2
        Me.PictureBox11.TabStop = False
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(390, 10)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(8, 13)
        Me.Label32.TabIndex = 3
        Me.Label32.Text = ""
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(600, 5)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(200, 25)
        Me.Button7.TabIndex = 4
        Me.Button7.Text = "Chk Web GSX"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(805, 5)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(200, 25)
        Me.Button9.TabIndex = 5
        Me.Button9.Text = "Chk Web GSX"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(360, 35)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(788, 120)
        Me.Label35.TabIndex = 6
        Me.Label35.Text = ""
        '
        'GsxRichTextBox
        '
        Me.GsxRichTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.GsxRichTextBox.ForeColor = System.Drawing.Color.White
        Me.GsxRichTextBox.Location = New System.Drawing.Point(360, 160)
        Me.GsxRichTextBox.Name = "GsxRichTextBox"
        Me.GsxRichTextBox.Size = New System.Drawing.Size(788, 500)
        Me.GsxRichTextBox.TabIndex = 7
        Me.GsxRichTextBox.Text = ""
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'menu1
        '
        Me.menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Copy})
        Me.menu1.Name = "menu1"
        Me.menu1.Size = New System.Drawing.Size(103, 26)
        '
        'Copy
        '
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(102, 22)
        Me.Copy.Text = "Copy"
        '
        'Form1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1200, 800)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(1000, 700)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.TabPage11.ResumeLayout(False)
        Me.TabPage11.PerformLayout()
        Me.TabPage12.ResumeLayout(False)
        Me.TabPage12.PerformLayout()
        Me.TabPage13.ResumeLayout(False)
        Me.TabPage13.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.menu1.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenLogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents SaveCopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WebsiteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents Men1ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Men2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Men3ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Men4ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Men5ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Men6ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Men7ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Men8ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents AtisList As ListView
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents Button5 As Button
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Label9 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents ContactList As ListView
    Friend WithEvents ListBox4 As ListBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Label1 As Label
    Friend WithEvents menu1 As ContextMenuStrip
    Friend WithEvents Copy As ToolStripMenuItem
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents Button3 As Button
    Friend WithEvents FlightListView As ListView
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents TimeLineList As ListView
    Friend WithEvents Button4 As Button
    Friend WithEvents TabPage7 As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Button8 As Button
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Label15 As Label
    Friend WithEvents TabPage8 As TabPage
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents RouteList As ListView
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ClearAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents CrashReportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenLogToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents CurrentLogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BeyondATClogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabPage10 As TabPage
    Friend WithEvents Label5 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents TALTAREXDiscordToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label20 As Label
    Friend WithEvents TextBox12 As TextBox
    Friend WithEvents TabPage9 As TabPage
    Friend WithEvents Label4 As Label
    Friend WithEvents FlightsList As ListView
    Friend WithEvents Label21 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Button10 As Button
End Class
