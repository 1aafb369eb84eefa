<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents ComboBox13 As ComboBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents Column1 As DataGridViewImageColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'Captions come from Language\<language>.ini through Language_Set, except the filter and angle
    'names, which the code compares as they are.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New MenuStrip()
        Me.ToolStripMenuItem1 = New ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New ToolStripMenuItem()
        Me.ToolStrip1 = New ToolStrip()
        Me.ToolStripButton1 = New ToolStripButton()
        Me.ToolStripButton2 = New ToolStripButton()
        Me.ToolStripButton3 = New ToolStripButton()
        Me.ToolStripButton4 = New ToolStripButton()
        Me.ToolStripButton5 = New ToolStripButton()
        Me.ToolStripButton6 = New ToolStripButton()
        Me.ToolStripButton7 = New ToolStripButton()
        Me.ToolStripButton9 = New ToolStripButton()
        Me.ToolStripButton10 = New ToolStripButton()
        Me.ContextMenuStrip1 = New ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem23 = New ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New ToolStripMenuItem()
        Me.ToolStripMenuItem28 = New ToolStripMenuItem()
        Me.StatusStrip1 = New StatusStrip()
        Me.ToolStripStatusLabel1 = New ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New ToolStripProgressBar()
        Me.ToolStripStatusLabel2 = New ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New ToolStripStatusLabel()
        Me.DataGridView1 = New DataGridView()
        Me.Column1 = New DataGridViewImageColumn()
        Me.Column2 = New DataGridViewTextBoxColumn()
        Me.Column3 = New DataGridViewTextBoxColumn()
        Me.Column4 = New DataGridViewTextBoxColumn()
        Me.Column5 = New DataGridViewTextBoxColumn()
        Me.Column6 = New DataGridViewTextBoxColumn()
        Me.Column7 = New DataGridViewTextBoxColumn()
        Me.Column8 = New DataGridViewTextBoxColumn()
        Me.Column9 = New DataGridViewTextBoxColumn()
        Me.Panel3 = New Panel()
        Me.TabControl1 = New TabControl()
        Me.TabPage1 = New TabPage()
        Me.TabPage2 = New TabPage()
        Me.TabPage3 = New TabPage()
        Me.Label1 = New Label()
        Me.Label2 = New Label()
        Me.Label3 = New Label()
        Me.Label4 = New Label()
        Me.Label5 = New Label()
        Me.Label6 = New Label()
        Me.Label8 = New Label()
        Me.Label9 = New Label()
        Me.Label10 = New Label()
        Me.Label11 = New Label()
        Me.Label12 = New Label()
        Me.Label13 = New Label()
        Me.ComboBox3 = New ComboBox()
        Me.ComboBox4 = New ComboBox()
        Me.ComboBox5 = New ComboBox()
        Me.ComboBox6 = New ComboBox()
        Me.ComboBox7 = New ComboBox()
        Me.ComboBox8 = New ComboBox()
        Me.ComboBox9 = New ComboBox()
        Me.ComboBox10 = New ComboBox()
        Me.ComboBox11 = New ComboBox()
        Me.ComboBox12 = New ComboBox()
        Me.ComboBox13 = New ComboBox()
        Me.NumericUpDown1 = New NumericUpDown()
        Me.NumericUpDown2 = New NumericUpDown()
        Me.NumericUpDown3 = New NumericUpDown()
        Me.NumericUpDown4 = New NumericUpDown()
        Me.NumericUpDown5 = New NumericUpDown()
        Me.TrackBar3 = New TrackBar()
        Me.Button9 = New Button()
        Me.CheckBox1 = New CheckBox()
        Me.CheckBox2 = New CheckBox()
        Me.CheckBox3 = New CheckBox()
        Me.CheckBox4 = New CheckBox()
        Me.CheckBox5 = New CheckBox()
        Me.CheckBox6 = New CheckBox()
        Me.CheckBox7 = New CheckBox()
        Me.GroupBox2 = New GroupBox()
        Me.RadioButton1 = New RadioButton()
        Me.RadioButton2 = New RadioButton()
        Me.RadioButton3 = New RadioButton()
        Me.RadioButton4 = New RadioButton()
        Me.RadioButton5 = New RadioButton()
        Me.RadioButton6 = New RadioButton()
        Me.RadioButton7 = New RadioButton()
        Me.RadioButton8 = New RadioButton()
        Me.RadioButton9 = New RadioButton()
        Me.RadioButton10 = New RadioButton()
        Me.Panel1 = New Panel()
        Me.Panel2 = New Panel()
        Me.ListView1 = New ListView()
        Me.ColumnHeader1 = New ColumnHeader()
        Me.ColumnHeader2 = New ColumnHeader()
        Me.PictureBox1 = New PictureBox()
        Me.RichTextBox1 = New RichTextBox()
        Me.ImageList1 = New ImageList(Me.components)
        Me.ImageList4 = New ImageList(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog1 = New OpenFileDialog()
        Me.FolderBrowserDialog1 = New FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'MenuStrip1: File, Edit and Convert. Items with no role of their own stay hidden.
        '
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem4, Me.ToolStripMenuItem6})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem5, Me.ToolStripMenuItem8, Me.ToolStripMenuItem18, Me.ToolStripMenuItem20, Me.ToolStripMenuItem21})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New ToolStripItem() {Me.ToolStripMenuItem11, Me.ToolStripMenuItem12})
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New ToolStripItem() {Me.ToolStripMenuItem9, Me.ToolStripMenuItem10})
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton9, Me.ToolStripButton10})
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton10.Name = "ToolStripButton10"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripMenuItem23, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem29, Me.ToolStripMenuItem24, Me.ToolStripMenuItem25, Me.ToolStripMenuItem26, Me.ToolStripMenuItem27, Me.ToolStripMenuItem28})
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        For Each Hidden_Item As ToolStripItem In New ToolStripItem() {Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton7, Me.ToolStripMenuItem3, Me.ToolStripMenuItem5, Me.ToolStripMenuItem8, Me.ToolStripMenuItem10, Me.ToolStripMenuItem18, Me.ToolStripMenuItem20, Me.ToolStripMenuItem21, Me.ToolStripMenuItem24, Me.ToolStripMenuItem25, Me.ToolStripMenuItem26, Me.ToolStripMenuItem27, Me.ToolStripMenuItem28}
            Hidden_Item.Visible = False
        Next
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3})
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        '
        'DataGridView1: 0 thumbnail, 1 to 3 source, 4 to 6 output, 7 full path, 8 thumbnail state
        '
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Dock = DockStyle.Top
        Me.DataGridView1.Height = 300
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.RowTemplate.Height = 100
        Me.DataGridView1.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.Columns.AddRange(New DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9})
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 140
        Me.Column1.ImageLayout = DataGridViewImageCellLayout.Zoom
        Me.Column2.Name = "Column2"
        Me.Column3.Name = "Column3"
        Me.Column4.Name = "Column4"
        Me.Column5.Name = "Column5"
        Me.Column6.Name = "Column6"
        Me.Column7.Name = "Column7"
        For Each Text_Column As DataGridViewColumn In New DataGridViewColumn() {Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7}
            Text_Column.Width = 230
        Next
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 300
        Me.Column9.Name = "Column9"
        Me.Column9.Visible = False
        '
        'Panel3: everything below the list
        '
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Dock = DockStyle.Fill
        Me.Panel3.Controls.AddRange(New Control() {Me.TabControl1, Me.ListView1, Me.PictureBox1, Me.RichTextBox1, Me.CheckBox4, Me.Panel1, Me.CheckBox5})
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Location = New Point(4, 4)
        Me.TabControl1.Size = New Size(560, 370)
        Me.TabControl1.TabPages.AddRange(New TabPage() {Me.TabPage1, Me.TabPage2, Me.TabPage3})
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage3.Name = "TabPage3"
        '
        'TabPage1: video
        '
        Me.TabPage1.Controls.AddRange(New Control() {Me.Label1, Me.ComboBox4, Me.Label2, Me.ComboBox8, Me.Label3, Me.ComboBox3, Me.Label4, Me.ComboBox6, Me.Label5, Me.ComboBox7, Me.NumericUpDown2, Me.CheckBox3, Me.TrackBar3, Me.NumericUpDown1, Me.Label8, Me.Label6, Me.ComboBox10, Me.NumericUpDown3, Me.Button9})
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New Point(8, 13)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Location = New Point(130, 10)
        Me.ComboBox4.Width = 300
        Me.ComboBox4.Items.AddRange(New Object() {"AV1 (AOMedia Video 1)", "Sorenson Spark", "H.264 (MPEG-4 AVC)", "H.265 (MPEG-H HEVC)", "H.266 VVC (Versatile Video Coding)", "Xvid", "Divx", "MPEG-1", "MPEG-2", "MPEG-4", "WMV", "VP8", "VP9", "Theora", "FFV1"})
        Me.ComboBox4.SelectedIndex = 2
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New Point(8, 45)
        Me.ComboBox8.Name = "ComboBox8"
        Me.ComboBox8.Location = New Point(130, 42)
        Me.ComboBox8.Width = 200
        Me.ComboBox8.Items.AddRange(New Object() {"libaom-av1", "libsvtav1", "flv", "libx264", "libx265", "libvvenc", "libxvid", "mpeg4", "mpeg1video", "mpeg2video", "wmv2", "libvpx", "libvpx-vp9", "libtheora", "ffv1", "copy"})
        Me.ComboBox8.SelectedIndex = 3
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New Point(8, 77)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Location = New Point(130, 74)
        Me.ComboBox3.Width = 200
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New Point(8, 109)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Location = New Point(130, 106)
        Me.ComboBox6.Width = 300
        Me.Label5.Name = "Label5"
        Me.Label5.Location = New Point(8, 141)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Location = New Point(130, 138)
        Me.ComboBox7.Width = 200
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Location = New Point(340, 138)
        Me.NumericUpDown2.Width = 90
        Me.NumericUpDown2.Minimum = 1
        Me.NumericUpDown2.Maximum = 240
        Me.NumericUpDown2.Value = 30
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Location = New Point(8, 176)
        Me.CheckBox3.Width = 120
        Me.TrackBar3.Name = "TrackBar3"
        Me.TrackBar3.Location = New Point(130, 170)
        Me.TrackBar3.Width = 200
        Me.TrackBar3.Minimum = 0
        Me.TrackBar3.Maximum = 63
        Me.TrackBar3.TickFrequency = 4
        Me.TrackBar3.Enabled = False
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Location = New Point(340, 176)
        Me.NumericUpDown1.Width = 90
        Me.NumericUpDown1.Maximum = 63
        Me.NumericUpDown1.Enabled = False
        Me.Label8.Name = "Label8"
        Me.Label8.Location = New Point(436, 179)
        Me.Label8.AutoSize = True
        Me.Label8.Enabled = False
        Me.Label6.Name = "Label6"
        Me.Label6.Location = New Point(8, 229)
        Me.ComboBox10.Name = "ComboBox10"
        Me.ComboBox10.Location = New Point(130, 226)
        Me.ComboBox10.Width = 200
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Location = New Point(340, 226)
        Me.NumericUpDown3.Width = 90
        Me.NumericUpDown3.Minimum = 1
        Me.NumericUpDown3.Maximum = 200000
        Me.NumericUpDown3.Value = 2000
        Me.Button9.Name = "Button9"
        Me.Button9.Location = New Point(436, 225)
        Me.Button9.Width = 60
        '
        'TabPage2: options
        '
        Me.TabPage2.Controls.AddRange(New Control() {Me.CheckBox1, Me.CheckBox2, Me.CheckBox6, Me.GroupBox2, Me.CheckBox7, Me.Panel2})
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Location = New Point(10, 10)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Location = New Point(10, 38)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Location = New Point(10, 66)
        For Each Option_Box As CheckBox In New CheckBox() {Me.CheckBox1, Me.CheckBox2, Me.CheckBox6, Me.CheckBox7}
            Option_Box.Width = 400
        Next
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Location = New Point(10, 98)
        Me.GroupBox2.Size = New Size(530, 56)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Controls.AddRange(New Control() {Me.RadioButton3, Me.RadioButton4, Me.RadioButton5, Me.RadioButton6, Me.RadioButton7})
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Text = "None"
        Me.RadioButton3.Checked = True
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Text = "xBR"
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Text = "hqx"
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Text = "Epx"
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Text = "2xSaI"
        Dim Filter_X As Integer = 10
        For Each Filter_Button As RadioButton In New RadioButton() {Me.RadioButton3, Me.RadioButton4, Me.RadioButton5, Me.RadioButton6, Me.RadioButton7}
            Filter_Button.Location = New Point(Filter_X, 22)
            Filter_Button.Width = 90
            Filter_Button.Enabled = False
            Filter_X += 100
        Next
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Location = New Point(10, 166)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Location = New Point(30, 192)
        Me.Panel2.Size = New Size(300, 28)
        Me.Panel2.Controls.AddRange(New Control() {Me.RadioButton8, Me.RadioButton9, Me.RadioButton10})
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Text = "90"
        Me.RadioButton8.Location = New Point(0, 2)
        Me.RadioButton8.Checked = True
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Text = "180"
        Me.RadioButton9.Location = New Point(90, 2)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Text = "270"
        Me.RadioButton10.Location = New Point(180, 2)
        For Each Angle_Button As RadioButton In New RadioButton() {Me.RadioButton8, Me.RadioButton9, Me.RadioButton10}
            Angle_Button.Width = 80
            Angle_Button.Enabled = False
        Next
        '
        'TabPage3: audio
        '
        Me.TabPage3.Controls.AddRange(New Control() {Me.Label9, Me.ComboBox5, Me.Label10, Me.ComboBox9, Me.Label11, Me.ComboBox13, Me.Label12, Me.ComboBox11, Me.NumericUpDown4, Me.Label13, Me.ComboBox12, Me.NumericUpDown5})
        Me.Label9.Name = "Label9"
        Me.Label9.Location = New Point(8, 13)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Location = New Point(130, 10)
        Me.ComboBox5.Width = 300
        Me.ComboBox5.DrawMode = DrawMode.OwnerDrawFixed
        Me.ComboBox5.Items.AddRange(New Object() {"AAC (Advanced Audio Coding)", "MP3 (MPEG-1 Audio Layer III)", "Opus", "Vorbis", "FLAC", "AC-3", "PCM"})
        For Each Audio_Codec_Name As String In Me.ComboBox5.Items
            Me.ImageList4.Images.Add(Audio_Codec_Name, New Bitmap(16, 16))
        Next
        Me.ComboBox5.SelectedIndex = 0
        Me.Label10.Name = "Label10"
        Me.Label10.Location = New Point(8, 45)
        Me.ComboBox9.Name = "ComboBox9"
        Me.ComboBox9.Location = New Point(130, 42)
        Me.ComboBox9.Width = 200
        Me.ComboBox9.Items.AddRange(New Object() {"aac", "libmp3lame", "libopus", "libvorbis", "flac", "ac3", "pcm_s16le", "copy"})
        Me.ComboBox9.SelectedIndex = 0
        Me.Label11.Name = "Label11"
        Me.Label11.Location = New Point(8, 77)
        Me.ComboBox13.Name = "ComboBox13"
        Me.ComboBox13.Location = New Point(130, 74)
        Me.ComboBox13.Width = 200
        Me.Label12.Name = "Label12"
        Me.Label12.Location = New Point(8, 109)
        Me.ComboBox11.Name = "ComboBox11"
        Me.ComboBox11.Location = New Point(130, 106)
        Me.ComboBox11.Width = 200
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Location = New Point(340, 106)
        Me.NumericUpDown4.Width = 90
        Me.NumericUpDown4.Maximum = 9999
        Me.NumericUpDown4.Value = 128
        Me.Label13.Name = "Label13"
        Me.Label13.Location = New Point(8, 141)
        Me.ComboBox12.Name = "ComboBox12"
        Me.ComboBox12.Location = New Point(130, 138)
        Me.ComboBox12.Width = 200
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Location = New Point(340, 138)
        Me.NumericUpDown5.Width = 90
        Me.NumericUpDown5.Maximum = 384000
        Me.NumericUpDown5.Value = 48000
        For Each Caption As Label In New Label() {Me.Label1, Me.Label2, Me.Label3, Me.Label4, Me.Label5, Me.Label6, Me.Label9, Me.Label10, Me.Label11, Me.Label12, Me.Label13}
            Caption.Width = 120
        Next
        '
        'Source details, preview, log and what happens when done
        '
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Location = New Point(570, 4)
        Me.ListView1.Size = New Size(330, 370)
        Me.ListView1.View = View.Details
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Columns.AddRange(New ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ColumnHeader1.Width = 140
        Me.ColumnHeader2.Width = 180
        Me.ListView1.Groups.AddRange(New ListViewGroup() {New ListViewGroup("General", "General"), New ListViewGroup("Video", "Video"), New ListViewGroup("Audio", "Audio")})
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Location = New Point(906, 4)
        Me.PictureBox1.Size = New Size(270, 152)
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        Me.PictureBox1.BorderStyle = BorderStyle.FixedSingle
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Location = New Point(906, 160)
        Me.RichTextBox1.Size = New Size(270, 130)
        Me.RichTextBox1.ReadOnly = True
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Location = New Point(906, 294)
        Me.CheckBox4.Width = 270
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Location = New Point(926, 318)
        Me.Panel1.Size = New Size(250, 26)
        Me.Panel1.Controls.AddRange(New Control() {Me.RadioButton1, Me.RadioButton2})
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Location = New Point(0, 2)
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Enabled = False
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Location = New Point(120, 2)
        Me.RadioButton2.Enabled = False
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Location = New Point(906, 348)
        Me.CheckBox5.Width = 270
        '
        'ImageList1: the blank placeholder of a row with no thumbnail
        '
        Me.ImageList1.Images.Add(New Bitmap(16, 16))
        '
        'Workers and dialogs
        '
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        Me.BackgroundWorker2.WorkerReportsProgress = True
        Me.OpenFileDialog1.Multiselect = True
        Me.OpenFileDialog1.Filter = "Video (*.mp4;*.mkv;*.avi;*.mov;*.wmv;*.flv;*.webm;*.mpg;*.mpeg;*.ts;*.m2ts;*.3gp;*.ogv)|*.mp4;*.mkv;*.avi;*.mov;*.wmv;*.flv;*.webm;*.mpg;*.mpeg;*.ts;*.m2ts;*.3gp;*.ogv|*.*|*.*"
        '
        'Form1
        '
        Me.Name = "Form1"
        Me.ClientSize = New Size(1184, 760)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        '
        'Handlers
        '
        AddHandler Me.Load, AddressOf Form1_Load
        AddHandler Me.ToolStripButton1.Click, AddressOf ToolStripButton1_Click
        AddHandler Me.ToolStripMenuItem2.Click, AddressOf ToolStripButton1_Click
        AddHandler Me.ToolStripMenuItem23.Click, AddressOf ToolStripButton1_Click
        AddHandler Me.ToolStripButton5.Click, AddressOf ToolStripButton5_Click
        AddHandler Me.ToolStripMenuItem9.Click, AddressOf ToolStripButton5_Click
        AddHandler Me.ToolStripButton6.Click, AddressOf ToolStripButton6_Click
        AddHandler Me.ToolStripMenuItem29.Click, AddressOf ToolStripButton6_Click
        AddHandler Me.ToolStripButton9.Click, AddressOf ToolStripButton9_Click
        AddHandler Me.ToolStripMenuItem11.Click, AddressOf ToolStripButton9_Click
        AddHandler Me.ToolStripMenuItem13.Click, AddressOf ToolStripButton9_Click
        AddHandler Me.ToolStripButton10.Click, AddressOf ToolStripButton10_Click
        AddHandler Me.ToolStripMenuItem12.Click, AddressOf ToolStripButton10_Click
        AddHandler Me.ToolStripMenuItem14.Click, AddressOf ToolStripButton10_Click
        AddHandler Me.DataGridView1.CellMouseClick, AddressOf DataGridView1_CellMouseClick
        AddHandler Me.ComboBox3.TextChanged, AddressOf ComboBox3_TextChanged
        AddHandler Me.ComboBox4.TextChanged, AddressOf ComboBox4_TextChanged
        AddHandler Me.ComboBox5.TextChanged, AddressOf ComboBox5_TextChanged
        AddHandler Me.ComboBox5.DrawItem, AddressOf ComboBox5_DrawItem
        AddHandler Me.ComboBox6.TextChanged, AddressOf ComboBox6_TextChanged
        AddHandler Me.ComboBox7.TextChanged, AddressOf ComboBox7_TextChanged
        AddHandler Me.ComboBox8.TextChanged, AddressOf ComboBox8_TextChanged
        AddHandler Me.ComboBox9.TextChanged, AddressOf ComboBox9_TextChanged
        AddHandler Me.ComboBox10.TextChanged, AddressOf ComboBox10_TextChanged
        AddHandler Me.ComboBox11.TextChanged, AddressOf ComboBox11_TextChanged
        AddHandler Me.ComboBox12.TextChanged, AddressOf ComboBox12_TextChanged
        AddHandler Me.ComboBox13.TextChanged, AddressOf ComboBox13_TextChanged
        AddHandler Me.NumericUpDown1.ValueChanged, AddressOf NumericUpDown1_ValueChanged
        AddHandler Me.NumericUpDown2.ValueChanged, AddressOf NumericUpDown2_ValueChanged
        AddHandler Me.NumericUpDown3.ValueChanged, AddressOf NumericUpDown3_ValueChanged
        AddHandler Me.NumericUpDown4.ValueChanged, AddressOf NumericUpDown4_ValueChanged
        AddHandler Me.NumericUpDown5.ValueChanged, AddressOf NumericUpDown5_ValueChanged
        AddHandler Me.TrackBar3.MouseUp, AddressOf TrackBar3_MouseUp
        AddHandler Me.CheckBox1.CheckedChanged, AddressOf CheckBox1_CheckedChanged
        AddHandler Me.CheckBox2.CheckedChanged, AddressOf CheckBox2_CheckedChanged
        AddHandler Me.CheckBox3.CheckedChanged, AddressOf CheckBox3_CheckedChanged
        AddHandler Me.CheckBox4.CheckedChanged, AddressOf CheckBox4_CheckedChanged
        AddHandler Me.CheckBox6.CheckedChanged, AddressOf CheckBox6_CheckedChanged
        AddHandler Me.CheckBox7.CheckedChanged, AddressOf CheckBox7_CheckedChanged
        AddHandler Me.RadioButton3.CheckedChanged, AddressOf RadioButton3_CheckedChanged
        AddHandler Me.RadioButton4.CheckedChanged, AddressOf RadioButton4_CheckedChanged
        AddHandler Me.RadioButton5.CheckedChanged, AddressOf RadioButton5_CheckedChanged
        AddHandler Me.RadioButton6.CheckedChanged, AddressOf RadioButton6_CheckedChanged
        AddHandler Me.RadioButton7.CheckedChanged, AddressOf RadioButton7_CheckedChanged
        AddHandler Me.RadioButton8.CheckedChanged, AddressOf RadioButton8_CheckedChanged
        AddHandler Me.RadioButton9.CheckedChanged, AddressOf RadioButton9_CheckedChanged
        AddHandler Me.RadioButton10.CheckedChanged, AddressOf RadioButton10_CheckedChanged
        AddHandler Me.BackgroundWorker1.DoWork, AddressOf BackgroundWorker1_DoWork
        AddHandler Me.BackgroundWorker1.RunWorkerCompleted, AddressOf BackgroundWorker1_RunWorkerCompleted
        AddHandler Me.BackgroundWorker2.DoWork, AddressOf BackgroundWorker2_DoWork
        AddHandler Me.BackgroundWorker2.ProgressChanged, AddressOf BackgroundWorker2_ProgressChanged
        AddHandler Me.BackgroundWorker2.RunWorkerCompleted, AddressOf BackgroundWorker2_RunWorkerCompleted
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
