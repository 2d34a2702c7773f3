<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Scan
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox主摄像头 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox主头分辨率 = New System.Windows.Forms.ComboBox()
        Me.Button主图像设置 = New System.Windows.Forms.Button()
        Me.CheckBox自动纠偏 = New System.Windows.Forms.CheckBox()
        Me.RadioButton单图 = New System.Windows.Forms.RadioButton()
        Me.RadioButton多图 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label亮度 = New System.Windows.Forms.Label()
        Me.TrackBar亮度 = New System.Windows.Forms.TrackBar()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label曝光 = New System.Windows.Forms.Label()
        Me.TrackBar曝光 = New System.Windows.Forms.TrackBar()
        Me.CheckBox自动曝光 = New System.Windows.Forms.CheckBox()
        Me.Button默认 = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ComboBox副摄像头 = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboBox副头分辨率 = New System.Windows.Forms.ComboBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.CheckBox打开副摄像头 = New System.Windows.Forms.CheckBox()
        Me.CheckBox与主画合并 = New System.Windows.Forms.CheckBox()
        Me.Button副头拍照 = New System.Windows.Forms.Button()
        Me.Button副头设置 = New System.Windows.Forms.Button()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonA4 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonA3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox文件目录 = New System.Windows.Forms.TextBox()
        Me.Button浏览 = New System.Windows.Forms.Button()
        Me.CheckBox保留素材 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox文件类型 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox颜色格式 = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TrackBar图像质量 = New System.Windows.Forms.TrackBar()
        Me.Label图像质量 = New System.Windows.Forms.Label()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox命名 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox后缀 = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.CheckBox图像合并 = New System.Windows.Forms.CheckBox()
        Me.GroupBoxPCount = New System.Windows.Forms.GroupBox()
        Me.CheckBoxTwo = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFour = New System.Windows.Forms.CheckBox()
        Me.GroupBoxDir = New System.Windows.Forms.GroupBox()
        Me.CheckBox垂直 = New System.Windows.Forms.CheckBox()
        Me.CheckBox水平 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.CheckBox打水印 = New System.Windows.Forms.CheckBox()
        Me.Button配水印 = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.RadioButton缩放 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1比1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxDelBackCol = New System.Windows.Forms.CheckBox()
        Me.CheckBoxQR = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDir = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPDF加密 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSound = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button主头拍照 = New System.Windows.Forms.Button()
        Me.Button连拍 = New System.Windows.Forms.Button()
        Me.Button定时连拍 = New System.Windows.Forms.Button()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Bt_Document = New System.Windows.Forms.Button()
        Me.Bt_SinglePDF = New System.Windows.Forms.Button()
        Me.Bt_MultiPDF = New System.Windows.Forms.Button()
        Me.Bt_IDCard = New System.Windows.Forms.Button()
        Me.Bt_BarCode = New System.Windows.Forms.Button()
        Me.Button打印 = New System.Windows.Forms.Button()
        Me.ButtonLoad = New System.Windows.Forms.Button()
        Me.ButtonPDF = New System.Windows.Forms.Button()
        Me.ButtonTIF = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.ToolStripButton放大 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton缩小 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton实际像素 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton适合大小 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton左旋 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton右旋 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton裁剪 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonFocus = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton全屏 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton退出 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton放大1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton缩小1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton左旋1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton右旋1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton退出全屏 = New System.Windows.Forms.ToolStripButton()
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.重命名ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.属性ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem全选 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.psd = New System.Windows.Forms.PageSetupDialog()
        Me.sbProgress = New System.Windows.Forms.StatusBarPanel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2切换 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3切换 = New System.Windows.Forms.Timer(Me.components)
        Me.TimerClose = New System.Windows.Forms.Timer(Me.components)
        Me.TimerFocus = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_CheckDev = New System.Windows.Forms.Timer(Me.components)
        Me.Timer图像合并 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer智能连拍 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer连拍 = New System.Windows.Forms.Timer(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        CType(Me.TrackBar亮度, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar曝光, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar图像质量, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBoxPCount.SuspendLayout()
        Me.GroupBoxDir.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.TabControl1.Location = New System.Drawing.Point(2, 2)
        Me.TabControl1.Size = New System.Drawing.Size(170, 716)
        Me.TabControl1.Name = "TabControl1"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Text = "摄像头"
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Size = New System.Drawing.Size(162, 690)
        Me.TabPage1.Name = "TabPage1"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel3)
        Me.TabPage2.Text = "输出"
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Size = New System.Drawing.Size(162, 690)
        Me.TabPage2.Name = "TabPage2"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox14)
        Me.Panel2.Controls.Add(Me.GroupBox16)
        Me.Panel2.Controls.Add(Me.GroupBox10)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.AutoScroll = True
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Name = "Panel2"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox13)
        Me.Panel3.Controls.Add(Me.GroupBox5)
        Me.Panel3.Controls.Add(Me.GroupBox12)
        Me.Panel3.Controls.Add(Me.GroupBox8)
        Me.Panel3.Controls.Add(Me.GroupBox7)
        Me.Panel3.Controls.Add(Me.GroupBox11)
        Me.Panel3.Controls.Add(Me.GroupBox4)
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.GroupBox6)
        Me.Panel3.AutoScroll = True
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Name = "Panel3"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton多图)
        Me.GroupBox1.Controls.Add(Me.RadioButton单图)
        Me.GroupBox1.Controls.Add(Me.CheckBox自动纠偏)
        Me.GroupBox1.Controls.Add(Me.Button主图像设置)
        Me.GroupBox1.Controls.Add(Me.ComboBox主头分辨率)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ComboBox主摄像头)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(150, 190)
        Me.GroupBox1.Text = "主摄像头"
        Me.GroupBox1.Name = "GroupBox1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 20)
        Me.Label2.Text = "摄像头:"
        Me.Label2.Name = "Label2"
        '
        'ComboBox主摄像头
        '
        Me.ComboBox主摄像头.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox主摄像头.Location = New System.Drawing.Point(6, 36)
        Me.ComboBox主摄像头.Size = New System.Drawing.Size(138, 20)
        Me.ComboBox主摄像头.Name = "ComboBox主摄像头"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 62)
        Me.Label3.Text = "分辨率:"
        Me.Label3.Name = "Label3"
        '
        'ComboBox主头分辨率
        '
        Me.ComboBox主头分辨率.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox主头分辨率.Location = New System.Drawing.Point(6, 78)
        Me.ComboBox主头分辨率.Size = New System.Drawing.Size(138, 20)
        Me.ComboBox主头分辨率.Name = "ComboBox主头分辨率"
        '
        'Button主图像设置
        '
        Me.Button主图像设置.Location = New System.Drawing.Point(6, 104)
        Me.Button主图像设置.Size = New System.Drawing.Size(138, 23)
        Me.Button主图像设置.Text = "摄像头设置"
        Me.Button主图像设置.Name = "Button主图像设置"
        '
        'CheckBox自动纠偏
        '
        Me.CheckBox自动纠偏.AutoSize = True
        Me.CheckBox自动纠偏.Location = New System.Drawing.Point(6, 134)
        Me.CheckBox自动纠偏.Text = "自动纠偏"
        Me.CheckBox自动纠偏.Name = "CheckBox自动纠偏"
        '
        'RadioButton单图
        '
        Me.RadioButton单图.AutoSize = True
        Me.RadioButton单图.Location = New System.Drawing.Point(6, 158)
        Me.RadioButton单图.Text = "单图"
        Me.RadioButton单图.Checked = True
        Me.RadioButton单图.Name = "RadioButton单图"
        '
        'RadioButton多图
        '
        Me.RadioButton多图.AutoSize = True
        Me.RadioButton多图.Location = New System.Drawing.Point(76, 158)
        Me.RadioButton多图.Text = "多图"
        Me.RadioButton多图.Name = "RadioButton多图"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button默认)
        Me.GroupBox3.Controls.Add(Me.CheckBox自动曝光)
        Me.GroupBox3.Controls.Add(Me.TrackBar曝光)
        Me.GroupBox3.Controls.Add(Me.Label曝光)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.TrackBar亮度)
        Me.GroupBox3.Controls.Add(Me.Label亮度)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 196)
        Me.GroupBox3.Size = New System.Drawing.Size(150, 150)
        Me.GroupBox3.Text = "亮度与曝光"
        Me.GroupBox3.Name = "GroupBox3"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 20)
        Me.Label6.Text = "亮度:"
        Me.Label6.Name = "Label6"
        '
        'Label亮度
        '
        Me.Label亮度.AutoSize = True
        Me.Label亮度.Location = New System.Drawing.Point(110, 20)
        Me.Label亮度.Text = "0"
        Me.Label亮度.Name = "Label亮度"
        '
        'TrackBar亮度
        '
        Me.TrackBar亮度.AutoSize = False
        Me.TrackBar亮度.Location = New System.Drawing.Point(6, 36)
        Me.TrackBar亮度.Size = New System.Drawing.Size(138, 30)
        Me.TrackBar亮度.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBar亮度.Name = "TrackBar亮度"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 68)
        Me.Label7.Text = "曝光:"
        Me.Label7.Name = "Label7"
        '
        'Label曝光
        '
        Me.Label曝光.AutoSize = True
        Me.Label曝光.Location = New System.Drawing.Point(110, 68)
        Me.Label曝光.Text = "0"
        Me.Label曝光.Name = "Label曝光"
        '
        'TrackBar曝光
        '
        Me.TrackBar曝光.AutoSize = False
        Me.TrackBar曝光.Location = New System.Drawing.Point(6, 84)
        Me.TrackBar曝光.Size = New System.Drawing.Size(138, 30)
        Me.TrackBar曝光.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBar曝光.Name = "TrackBar曝光"
        '
        'CheckBox自动曝光
        '
        Me.CheckBox自动曝光.AutoSize = True
        Me.CheckBox自动曝光.Location = New System.Drawing.Point(6, 120)
        Me.CheckBox自动曝光.Text = "自动曝光"
        Me.CheckBox自动曝光.Name = "CheckBox自动曝光"
        '
        'Button默认
        '
        Me.Button默认.Location = New System.Drawing.Point(90, 116)
        Me.Button默认.Size = New System.Drawing.Size(54, 23)
        Me.Button默认.Text = "默认"
        Me.Button默认.Name = "Button默认"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.GroupBox17)
        Me.GroupBox10.Controls.Add(Me.ComboBox副头分辨率)
        Me.GroupBox10.Controls.Add(Me.Label14)
        Me.GroupBox10.Controls.Add(Me.ComboBox副摄像头)
        Me.GroupBox10.Controls.Add(Me.Label13)
        Me.GroupBox10.Location = New System.Drawing.Point(3, 349)
        Me.GroupBox10.Size = New System.Drawing.Size(150, 210)
        Me.GroupBox10.Text = "副摄像头"
        Me.GroupBox10.Name = "GroupBox10"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 20)
        Me.Label13.Text = "摄像头:"
        Me.Label13.Name = "Label13"
        '
        'ComboBox副摄像头
        '
        Me.ComboBox副摄像头.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox副摄像头.Location = New System.Drawing.Point(6, 36)
        Me.ComboBox副摄像头.Size = New System.Drawing.Size(138, 20)
        Me.ComboBox副摄像头.Name = "ComboBox副摄像头"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 62)
        Me.Label14.Text = "分辨率:"
        Me.Label14.Name = "Label14"
        '
        'ComboBox副头分辨率
        '
        Me.ComboBox副头分辨率.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox副头分辨率.Location = New System.Drawing.Point(6, 78)
        Me.ComboBox副头分辨率.Size = New System.Drawing.Size(138, 20)
        Me.ComboBox副头分辨率.Name = "ComboBox副头分辨率"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.Button副头设置)
        Me.GroupBox17.Controls.Add(Me.Button副头拍照)
        Me.GroupBox17.Controls.Add(Me.CheckBox与主画合并)
        Me.GroupBox17.Controls.Add(Me.CheckBox打开副摄像头)
        Me.GroupBox17.Location = New System.Drawing.Point(6, 104)
        Me.GroupBox17.Size = New System.Drawing.Size(138, 100)
        Me.GroupBox17.Text = ""
        Me.GroupBox17.Name = "GroupBox17"
        '
        'CheckBox打开副摄像头
        '
        Me.CheckBox打开副摄像头.AutoSize = True
        Me.CheckBox打开副摄像头.Location = New System.Drawing.Point(6, 14)
        Me.CheckBox打开副摄像头.Text = "打开副摄像头"
        Me.CheckBox打开副摄像头.Name = "CheckBox打开副摄像头"
        '
        'CheckBox与主画合并
        '
        Me.CheckBox与主画合并.AutoSize = True
        Me.CheckBox与主画合并.Location = New System.Drawing.Point(6, 38)
        Me.CheckBox与主画合并.Text = "与主画合并"
        Me.CheckBox与主画合并.Name = "CheckBox与主画合并"
        '
        'Button副头拍照
        '
        Me.Button副头拍照.Location = New System.Drawing.Point(6, 64)
        Me.Button副头拍照.Size = New System.Drawing.Size(62, 23)
        Me.Button副头拍照.Text = "副头拍照"
        Me.Button副头拍照.Name = "Button副头拍照"
        '
        'Button副头设置
        '
        Me.Button副头设置.Location = New System.Drawing.Point(70, 64)
        Me.Button副头设置.Size = New System.Drawing.Size(62, 23)
        Me.Button副头设置.Text = "副头设置"
        Me.Button副头设置.Name = "Button副头设置"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.RadioButtonA3)
        Me.GroupBox16.Controls.Add(Me.RadioButtonA4)
        Me.GroupBox16.Location = New System.Drawing.Point(3, 562)
        Me.GroupBox16.Size = New System.Drawing.Size(150, 45)
        Me.GroupBox16.Text = "幅面"
        Me.GroupBox16.Name = "GroupBox16"
        '
        'RadioButtonA4
        '
        Me.RadioButtonA4.AutoSize = True
        Me.RadioButtonA4.Location = New System.Drawing.Point(6, 20)
        Me.RadioButtonA4.Text = "A4"
        Me.RadioButtonA4.Checked = True
        Me.RadioButtonA4.Name = "RadioButtonA4"
        '
        'RadioButtonA3
        '
        Me.RadioButtonA3.AutoSize = True
        Me.RadioButtonA3.Location = New System.Drawing.Point(76, 20)
        Me.RadioButtonA3.Text = "A3"
        Me.RadioButtonA3.Name = "RadioButtonA3"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.PictureBox3)
        Me.GroupBox14.Location = New System.Drawing.Point(3, 610)
        Me.GroupBox14.Size = New System.Drawing.Size(150, 50)
        Me.GroupBox14.Text = ""
        Me.GroupBox14.Name = "GroupBox14"
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(6, 14)
        Me.PictureBox3.Size = New System.Drawing.Size(138, 30)
        Me.PictureBox3.Name = "PictureBox3"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBox保留素材)
        Me.GroupBox6.Controls.Add(Me.Button浏览)
        Me.GroupBox6.Controls.Add(Me.TextBox文件目录)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox6.Size = New System.Drawing.Size(150, 95)
        Me.GroupBox6.Text = "保存"
        Me.GroupBox6.Name = "GroupBox6"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 20)
        Me.Label1.Text = "保存路径:"
        Me.Label1.Name = "Label1"
        '
        'TextBox文件目录
        '
        Me.TextBox文件目录.Location = New System.Drawing.Point(6, 36)
        Me.TextBox文件目录.Size = New System.Drawing.Size(138, 21)
        Me.TextBox文件目录.ReadOnly = True
        Me.TextBox文件目录.Name = "TextBox文件目录"
        '
        'Button浏览
        '
        Me.Button浏览.Location = New System.Drawing.Point(6, 62)
        Me.Button浏览.Size = New System.Drawing.Size(60, 23)
        Me.Button浏览.Text = "浏览"
        Me.Button浏览.Name = "Button浏览"
        '
        'CheckBox保留素材
        '
        Me.CheckBox保留素材.AutoSize = True
        Me.CheckBox保留素材.Location = New System.Drawing.Point(72, 66)
        Me.CheckBox保留素材.Text = "保留素材"
        Me.CheckBox保留素材.Checked = True
        Me.CheckBox保留素材.Name = "CheckBox保留素材"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboBox颜色格式)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ComboBox文件类型)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 101)
        Me.GroupBox2.Size = New System.Drawing.Size(150, 100)
        Me.GroupBox2.Text = "图像格式"
        Me.GroupBox2.Name = "GroupBox2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 20)
        Me.Label4.Text = "文件类型:"
        Me.Label4.Name = "Label4"
        '
        'ComboBox文件类型
        '
        Me.ComboBox文件类型.Items.AddRange(New Object() {"BMP", "JPG", "TIF", "PDF", "PNG", "GIF"})
        Me.ComboBox文件类型.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox文件类型.Location = New System.Drawing.Point(6, 36)
        Me.ComboBox文件类型.Size = New System.Drawing.Size(138, 20)
        Me.ComboBox文件类型.Name = "ComboBox文件类型"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 58)
        Me.Label5.Text = "颜色格式:"
        Me.Label5.Name = "Label5"
        '
        'ComboBox颜色格式
        '
        Me.ComboBox颜色格式.Items.AddRange(New Object() {"彩色", "灰度", "黑白"})
        Me.ComboBox颜色格式.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox颜色格式.Location = New System.Drawing.Point(6, 74)
        Me.ComboBox颜色格式.Size = New System.Drawing.Size(138, 20)
        Me.ComboBox颜色格式.Name = "ComboBox颜色格式"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label图像质量)
        Me.GroupBox4.Controls.Add(Me.TrackBar图像质量)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 204)
        Me.GroupBox4.Size = New System.Drawing.Size(150, 60)
        Me.GroupBox4.Text = "图像质量"
        Me.GroupBox4.Name = "GroupBox4"
        '
        'TrackBar图像质量
        '
        Me.TrackBar图像质量.AutoSize = False
        Me.TrackBar图像质量.Location = New System.Drawing.Point(6, 20)
        Me.TrackBar图像质量.Size = New System.Drawing.Size(100, 30)
        Me.TrackBar图像质量.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBar图像质量.Minimum = 1
        Me.TrackBar图像质量.Maximum = 100
        Me.TrackBar图像质量.Value = 80
        Me.TrackBar图像质量.Name = "TrackBar图像质量"
        '
        'Label图像质量
        '
        Me.Label图像质量.AutoSize = True
        Me.Label图像质量.Location = New System.Drawing.Point(110, 26)
        Me.Label图像质量.Text = "80%"
        Me.Label图像质量.Name = "Label图像质量"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.TextBox后缀)
        Me.GroupBox11.Controls.Add(Me.Label9)
        Me.GroupBox11.Controls.Add(Me.TextBox命名)
        Me.GroupBox11.Controls.Add(Me.Label8)
        Me.GroupBox11.Controls.Add(Me.RadioButton4)
        Me.GroupBox11.Controls.Add(Me.RadioButton3)
        Me.GroupBox11.Controls.Add(Me.RadioButton2)
        Me.GroupBox11.Controls.Add(Me.RadioButton1)
        Me.GroupBox11.Location = New System.Drawing.Point(3, 267)
        Me.GroupBox11.Size = New System.Drawing.Size(150, 150)
        Me.GroupBox11.Text = "命名方式"
        Me.GroupBox11.Name = "GroupBox11"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 18)
        Me.RadioButton1.Text = "前缀+序号"
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Name = "RadioButton1"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(6, 38)
        Me.RadioButton2.Text = "时间"
        Me.RadioButton2.Name = "RadioButton2"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(76, 38)
        Me.RadioButton3.Text = "条码"
        Me.RadioButton3.Name = "RadioButton3"
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(6, 58)
        Me.RadioButton4.Text = "手动输入"
        Me.RadioButton4.Name = "RadioButton4"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 86)
        Me.Label8.Text = "前缀:"
        Me.Label8.Name = "Label8"
        '
        'TextBox命名
        '
        Me.TextBox命名.Location = New System.Drawing.Point(44, 82)
        Me.TextBox命名.Size = New System.Drawing.Size(100, 21)
        Me.TextBox命名.Name = "TextBox命名"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 116)
        Me.Label9.Text = "序号:"
        Me.Label9.Name = "Label9"
        '
        'TextBox后缀
        '
        Me.TextBox后缀.Location = New System.Drawing.Point(44, 112)
        Me.TextBox后缀.Size = New System.Drawing.Size(100, 21)
        Me.TextBox后缀.Name = "TextBox后缀"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label11)
        Me.GroupBox7.Controls.Add(Me.Label10)
        Me.GroupBox7.Controls.Add(Me.GroupBoxDir)
        Me.GroupBox7.Controls.Add(Me.GroupBoxPCount)
        Me.GroupBox7.Controls.Add(Me.CheckBox图像合并)
        Me.GroupBox7.Location = New System.Drawing.Point(3, 420)
        Me.GroupBox7.Size = New System.Drawing.Size(150, 110)
        Me.GroupBox7.Text = "图像合并"
        Me.GroupBox7.Name = "GroupBox7"
        '
        'CheckBox图像合并
        '
        Me.CheckBox图像合并.AutoSize = True
        Me.CheckBox图像合并.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox图像合并.Text = "图像合并"
        Me.CheckBox图像合并.Name = "CheckBox图像合并"
        '
        'GroupBoxPCount
        '
        Me.GroupBoxPCount.Controls.Add(Me.CheckBoxFour)
        Me.GroupBoxPCount.Controls.Add(Me.CheckBoxTwo)
        Me.GroupBoxPCount.Location = New System.Drawing.Point(6, 38)
        Me.GroupBoxPCount.Size = New System.Drawing.Size(66, 66)
        Me.GroupBoxPCount.Text = "张数"
        Me.GroupBoxPCount.Enabled = False
        Me.GroupBoxPCount.Name = "GroupBoxPCount"
        '
        'CheckBoxTwo
        '
        Me.CheckBoxTwo.AutoSize = True
        Me.CheckBoxTwo.Location = New System.Drawing.Point(6, 18)
        Me.CheckBoxTwo.Text = "2张"
        Me.CheckBoxTwo.Checked = True
        Me.CheckBoxTwo.Name = "CheckBoxTwo"
        '
        'CheckBoxFour
        '
        Me.CheckBoxFour.AutoSize = True
        Me.CheckBoxFour.Location = New System.Drawing.Point(6, 40)
        Me.CheckBoxFour.Text = "4张"
        Me.CheckBoxFour.Name = "CheckBoxFour"
        '
        'GroupBoxDir
        '
        Me.GroupBoxDir.Controls.Add(Me.CheckBox水平)
        Me.GroupBoxDir.Controls.Add(Me.CheckBox垂直)
        Me.GroupBoxDir.Location = New System.Drawing.Point(78, 38)
        Me.GroupBoxDir.Size = New System.Drawing.Size(66, 66)
        Me.GroupBoxDir.Text = "方向"
        Me.GroupBoxDir.Enabled = False
        Me.GroupBoxDir.Name = "GroupBoxDir"
        '
        'CheckBox垂直
        '
        Me.CheckBox垂直.AutoSize = True
        Me.CheckBox垂直.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox垂直.Text = "垂直"
        Me.CheckBox垂直.Checked = True
        Me.CheckBox垂直.Name = "CheckBox垂直"
        '
        'CheckBox水平
        '
        Me.CheckBox水平.AutoSize = True
        Me.CheckBox水平.Location = New System.Drawing.Point(6, 40)
        Me.CheckBox水平.Text = "水平"
        Me.CheckBox水平.Name = "CheckBox水平"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(80, 20)
        Me.Label10.Text = ""
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(110, 20)
        Me.Label11.Text = ""
        Me.Label11.Name = "Label11"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Button配水印)
        Me.GroupBox8.Controls.Add(Me.CheckBox打水印)
        Me.GroupBox8.Location = New System.Drawing.Point(3, 533)
        Me.GroupBox8.Size = New System.Drawing.Size(150, 45)
        Me.GroupBox8.Text = "水印"
        Me.GroupBox8.Name = "GroupBox8"
        '
        'CheckBox打水印
        '
        Me.CheckBox打水印.AutoSize = True
        Me.CheckBox打水印.Location = New System.Drawing.Point(6, 20)
        Me.CheckBox打水印.Text = "打水印"
        Me.CheckBox打水印.Name = "CheckBox打水印"
        '
        'Button配水印
        '
        Me.Button配水印.Location = New System.Drawing.Point(84, 15)
        Me.Button配水印.Size = New System.Drawing.Size(60, 23)
        Me.Button配水印.Text = "配置"
        Me.Button配水印.Name = "Button配水印"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.RadioButton1比1)
        Me.GroupBox12.Controls.Add(Me.RadioButton缩放)
        Me.GroupBox12.Location = New System.Drawing.Point(3, 581)
        Me.GroupBox12.Size = New System.Drawing.Size(150, 45)
        Me.GroupBox12.Text = "打印方式"
        Me.GroupBox12.Name = "GroupBox12"
        '
        'RadioButton缩放
        '
        Me.RadioButton缩放.AutoSize = True
        Me.RadioButton缩放.Location = New System.Drawing.Point(6, 20)
        Me.RadioButton缩放.Text = "缩放"
        Me.RadioButton缩放.Name = "RadioButton缩放"
        '
        'RadioButton1比1
        '
        Me.RadioButton1比1.AutoSize = True
        Me.RadioButton1比1.Location = New System.Drawing.Point(76, 20)
        Me.RadioButton1比1.Text = "1:1"
        Me.RadioButton1比1.Checked = True
        Me.RadioButton1比1.Name = "RadioButton1比1"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBoxSound)
        Me.GroupBox5.Controls.Add(Me.CheckBoxPDF加密)
        Me.GroupBox5.Controls.Add(Me.CheckBoxDir)
        Me.GroupBox5.Controls.Add(Me.CheckBoxQR)
        Me.GroupBox5.Controls.Add(Me.CheckBoxDelBackCol)
        Me.GroupBox5.Location = New System.Drawing.Point(3, 629)
        Me.GroupBox5.Size = New System.Drawing.Size(150, 130)
        Me.GroupBox5.Text = "其他"
        Me.GroupBox5.Name = "GroupBox5"
        '
        'CheckBoxDelBackCol
        '
        Me.CheckBoxDelBackCol.AutoSize = True
        Me.CheckBoxDelBackCol.Location = New System.Drawing.Point(6, 18)
        Me.CheckBoxDelBackCol.Text = "去背景"
        Me.CheckBoxDelBackCol.Name = "CheckBoxDelBackCol"
        '
        'CheckBoxQR
        '
        Me.CheckBoxQR.AutoSize = True
        Me.CheckBoxQR.Location = New System.Drawing.Point(6, 40)
        Me.CheckBoxQR.Text = "二维码识别"
        Me.CheckBoxQR.Name = "CheckBoxQR"
        '
        'CheckBoxDir
        '
        Me.CheckBoxDir.AutoSize = True
        Me.CheckBoxDir.Location = New System.Drawing.Point(6, 62)
        Me.CheckBoxDir.Text = "方向检测"
        Me.CheckBoxDir.Name = "CheckBoxDir"
        '
        'CheckBoxPDF加密
        '
        Me.CheckBoxPDF加密.AutoSize = True
        Me.CheckBoxPDF加密.Location = New System.Drawing.Point(6, 84)
        Me.CheckBoxPDF加密.Text = "PDF加密"
        Me.CheckBoxPDF加密.Name = "CheckBoxPDF加密"
        '
        'CheckBoxSound
        '
        Me.CheckBoxSound.AutoSize = True
        Me.CheckBoxSound.Location = New System.Drawing.Point(6, 106)
        Me.CheckBoxSound.Text = "拍照声音"
        Me.CheckBoxSound.Name = "CheckBoxSound"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Button12)
        Me.GroupBox13.Location = New System.Drawing.Point(3, 762)
        Me.GroupBox13.Size = New System.Drawing.Size(150, 40)
        Me.GroupBox13.Text = ""
        Me.GroupBox13.Name = "GroupBox13"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(6, 12)
        Me.Button12.Size = New System.Drawing.Size(138, 23)
        Me.Button12.Text = "抓取图像"
        Me.Button12.Name = "Button12"
        '
        'Panel10
        '
        Me.Panel10.Location = New System.Drawing.Point(180, 10)
        Me.Panel10.Size = New System.Drawing.Size(160, 120)
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Visible = False
        Me.Panel10.Name = "Panel10"
        '
        'Panel11
        '
        Me.Panel11.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel11.BackColor = System.Drawing.Color.FromArgb(250, 250, 250)
        Me.Panel11.Location = New System.Drawing.Point(175, 5)
        Me.Panel11.Size = New System.Drawing.Size(820, 455)
        Me.Panel11.Name = "Panel11"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.ToolStrip3)
        Me.Panel8.Location = New System.Drawing.Point(435, 420)
        Me.Panel8.Size = New System.Drawing.Size(300, 36)
        Me.Panel8.Name = "Panel8"
        '
        'ToolStrip3
        '
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton放大1, Me.ToolStripButton缩小1, Me.ToolStripButton左旋1, Me.ToolStripButton右旋1, Me.ToolStripButton退出全屏})
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip3.Name = "ToolStrip3"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Panel1)
        Me.Panel6.Controls.Add(Me.ListView1)
        Me.Panel6.Controls.Add(Me.GroupBox15)
        Me.Panel6.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel6.Location = New System.Drawing.Point(175, 460)
        Me.Panel6.Size = New System.Drawing.Size(820, 258)
        Me.Panel6.Name = "Panel6"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.ToolStrip1)
        Me.GroupBox15.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox15.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox15.Size = New System.Drawing.Size(820, 40)
        Me.GroupBox15.Name = "GroupBox15"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton放大, Me.ToolStripButton缩小, Me.ToolStripButton实际像素, Me.ToolStripButton适合大小, Me.ToolStripButton左旋, Me.ToolStripButton右旋, Me.ToolStripButton裁剪, Me.ToolStripButtonFocus, Me.ToolStripButton全屏, Me.ToolStripButton退出})
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Location = New System.Drawing.Point(200, 12)
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'ListView1
        '
        Me.ListView1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ListView1.Location = New System.Drawing.Point(0, 42)
        Me.ListView1.Size = New System.Drawing.Size(690, 214)
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView1.View = System.Windows.Forms.View.LargeIcon
        Me.ListView1.Name = "ListView1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Controls.Add(Me.Button定时连拍)
        Me.Panel1.Controls.Add(Me.Button连拍)
        Me.Panel1.Controls.Add(Me.Button主头拍照)
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel1.Location = New System.Drawing.Point(694, 42)
        Me.Panel1.Size = New System.Drawing.Size(124, 214)
        Me.Panel1.Name = "Panel1"
        '
        'Button主头拍照
        '
        Me.Button主头拍照.Location = New System.Drawing.Point(4, 4)
        Me.Button主头拍照.Size = New System.Drawing.Size(116, 60)
        Me.Button主头拍照.Text = "拍照"
        Me.Button主头拍照.Font = New System.Drawing.Font("宋体", 14.0!)
        Me.Button主头拍照.Name = "Button主头拍照"
        '
        'Button连拍
        '
        Me.Button连拍.Location = New System.Drawing.Point(4, 70)
        Me.Button连拍.Size = New System.Drawing.Size(116, 30)
        Me.Button连拍.Text = "智能连拍"
        Me.Button连拍.Name = "Button连拍"
        '
        'Button定时连拍
        '
        Me.Button定时连拍.Location = New System.Drawing.Point(4, 104)
        Me.Button定时连拍.Size = New System.Drawing.Size(116, 30)
        Me.Button定时连拍.Text = "定时连拍"
        Me.Button定时连拍.Name = "Button定时连拍"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {})
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Name = "ToolStrip2"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.PictureBox2)
        Me.GroupBox9.Controls.Add(Me.ButtonTIF)
        Me.GroupBox9.Controls.Add(Me.ButtonPDF)
        Me.GroupBox9.Controls.Add(Me.ButtonLoad)
        Me.GroupBox9.Controls.Add(Me.Button打印)
        Me.GroupBox9.Controls.Add(Me.Bt_BarCode)
        Me.GroupBox9.Controls.Add(Me.Bt_IDCard)
        Me.GroupBox9.Controls.Add(Me.Bt_MultiPDF)
        Me.GroupBox9.Controls.Add(Me.Bt_SinglePDF)
        Me.GroupBox9.Controls.Add(Me.Bt_Document)
        Me.GroupBox9.Location = New System.Drawing.Point(1000, 5)
        Me.GroupBox9.Size = New System.Drawing.Size(96, 455)
        Me.GroupBox9.Text = "模式"
        Me.GroupBox9.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox9.Name = "GroupBox9"
        '
        'Bt_Document
        '
        Me.Bt_Document.Location = New System.Drawing.Point(6, 20)
        Me.Bt_Document.Size = New System.Drawing.Size(84, 32)
        Me.Bt_Document.Text = "文档"
        Me.Bt_Document.Name = "Bt_Document"
        '
        'Bt_SinglePDF
        '
        Me.Bt_SinglePDF.Location = New System.Drawing.Point(6, 58)
        Me.Bt_SinglePDF.Size = New System.Drawing.Size(84, 32)
        Me.Bt_SinglePDF.Text = "单页PDF"
        Me.Bt_SinglePDF.Name = "Bt_SinglePDF"
        '
        'Bt_MultiPDF
        '
        Me.Bt_MultiPDF.Location = New System.Drawing.Point(6, 96)
        Me.Bt_MultiPDF.Size = New System.Drawing.Size(84, 32)
        Me.Bt_MultiPDF.Text = "多页PDF"
        Me.Bt_MultiPDF.Name = "Bt_MultiPDF"
        '
        'Bt_IDCard
        '
        Me.Bt_IDCard.Location = New System.Drawing.Point(6, 134)
        Me.Bt_IDCard.Size = New System.Drawing.Size(84, 32)
        Me.Bt_IDCard.Text = "身份证"
        Me.Bt_IDCard.Name = "Bt_IDCard"
        '
        'Bt_BarCode
        '
        Me.Bt_BarCode.Location = New System.Drawing.Point(6, 172)
        Me.Bt_BarCode.Size = New System.Drawing.Size(84, 32)
        Me.Bt_BarCode.Text = "条码"
        Me.Bt_BarCode.Name = "Bt_BarCode"
        '
        'Button打印
        '
        Me.Button打印.Location = New System.Drawing.Point(6, 210)
        Me.Button打印.Size = New System.Drawing.Size(84, 32)
        Me.Button打印.Text = "复印"
        Me.Button打印.Name = "Button打印"
        '
        'ButtonLoad
        '
        Me.ButtonLoad.Location = New System.Drawing.Point(6, 248)
        Me.ButtonLoad.Size = New System.Drawing.Size(84, 32)
        Me.ButtonLoad.Text = "加载图片"
        Me.ButtonLoad.Name = "ButtonLoad"
        '
        'ButtonPDF
        '
        Me.ButtonPDF.Location = New System.Drawing.Point(6, 286)
        Me.ButtonPDF.Size = New System.Drawing.Size(84, 32)
        Me.ButtonPDF.Text = "导出PDF"
        Me.ButtonPDF.Name = "ButtonPDF"
        '
        'ButtonTIF
        '
        Me.ButtonTIF.Location = New System.Drawing.Point(6, 324)
        Me.ButtonTIF.Size = New System.Drawing.Size(84, 32)
        Me.ButtonTIF.Text = "导出TIF"
        Me.ButtonTIF.Name = "ButtonTIF"
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(6, 365)
        Me.PictureBox2.Size = New System.Drawing.Size(84, 84)
        Me.PictureBox2.Name = "PictureBox2"
        '
        'ToolStripButton放大
        '
        Me.ToolStripButton放大.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton放大.Name = "ToolStripButton放大"
        Me.ToolStripButton放大.Text = "放大"
        '
        'ToolStripButton缩小
        '
        Me.ToolStripButton缩小.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton缩小.Name = "ToolStripButton缩小"
        Me.ToolStripButton缩小.Text = "缩小"
        '
        'ToolStripButton实际像素
        '
        Me.ToolStripButton实际像素.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton实际像素.Name = "ToolStripButton实际像素"
        Me.ToolStripButton实际像素.Text = "实际像素"
        '
        'ToolStripButton适合大小
        '
        Me.ToolStripButton适合大小.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton适合大小.Name = "ToolStripButton适合大小"
        Me.ToolStripButton适合大小.Text = "适合大小"
        '
        'ToolStripButton左旋
        '
        Me.ToolStripButton左旋.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton左旋.Name = "ToolStripButton左旋"
        Me.ToolStripButton左旋.Text = "左旋"
        '
        'ToolStripButton右旋
        '
        Me.ToolStripButton右旋.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton右旋.Name = "ToolStripButton右旋"
        Me.ToolStripButton右旋.Text = "右旋"
        '
        'ToolStripButton裁剪
        '
        Me.ToolStripButton裁剪.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton裁剪.Name = "ToolStripButton裁剪"
        Me.ToolStripButton裁剪.Text = "裁剪"
        '
        'ToolStripButtonFocus
        '
        Me.ToolStripButtonFocus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonFocus.Name = "ToolStripButtonFocus"
        Me.ToolStripButtonFocus.Text = "对焦"
        '
        'ToolStripButton全屏
        '
        Me.ToolStripButton全屏.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton全屏.Name = "ToolStripButton全屏"
        Me.ToolStripButton全屏.Text = "全屏"
        '
        'ToolStripButton退出
        '
        Me.ToolStripButton退出.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton退出.Name = "ToolStripButton退出"
        Me.ToolStripButton退出.Text = "退出"
        '
        'ToolStripButton放大1
        '
        Me.ToolStripButton放大1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton放大1.Name = "ToolStripButton放大1"
        Me.ToolStripButton放大1.Text = "放大"
        '
        'ToolStripButton缩小1
        '
        Me.ToolStripButton缩小1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton缩小1.Name = "ToolStripButton缩小1"
        Me.ToolStripButton缩小1.Text = "缩小"
        '
        'ToolStripButton左旋1
        '
        Me.ToolStripButton左旋1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton左旋1.Name = "ToolStripButton左旋1"
        Me.ToolStripButton左旋1.Text = "左旋"
        '
        'ToolStripButton右旋1
        '
        Me.ToolStripButton右旋1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton右旋1.Name = "ToolStripButton右旋1"
        Me.ToolStripButton右旋1.Text = "右旋"
        '
        'ToolStripButton退出全屏
        '
        Me.ToolStripButton退出全屏.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton退出全屏.Name = "ToolStripButton退出全屏"
        Me.ToolStripButton退出全屏.Text = "退出全屏"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.打开ToolStripMenuItem, Me.删除ToolStripMenuItem, Me.复制ToolStripMenuItem, Me.重命名ToolStripMenuItem, Me.ToolStripSeparator1, Me.属性ToolStripMenuItem, Me.ToolStripMenuItem全选, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Text = "打开"
        '
        '删除ToolStripMenuItem
        '
        Me.删除ToolStripMenuItem.Name = "删除ToolStripMenuItem"
        Me.删除ToolStripMenuItem.Text = "删除"
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '重命名ToolStripMenuItem
        '
        Me.重命名ToolStripMenuItem.Name = "重命名ToolStripMenuItem"
        Me.重命名ToolStripMenuItem.Text = "重命名"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        '属性ToolStripMenuItem
        '
        Me.属性ToolStripMenuItem.Name = "属性ToolStripMenuItem"
        Me.属性ToolStripMenuItem.Text = "属性"
        '
        'ToolStripMenuItem全选
        '
        Me.ToolStripMenuItem全选.Name = "ToolStripMenuItem全选"
        Me.ToolStripMenuItem全选.Text = "全选"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "打印"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Text = "打印预览"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(100, 75)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Timer1
        '
        Me.Timer1.Interval = 100
        '
        'Timer2切换
        '
        Me.Timer2切换.Interval = 500
        '
        'Timer3切换
        '
        Me.Timer3切换.Interval = 500
        '
        'TimerClose
        '
        Me.TimerClose.Interval = 200
        '
        'TimerFocus
        '
        Me.TimerFocus.Enabled = True
        Me.TimerFocus.Interval = 400
        '
        'Timer_CheckDev
        '
        Me.Timer_CheckDev.Interval = 1000
        '
        'Timer图像合并
        '
        Me.Timer图像合并.Interval = 300
        '
        'Timer智能连拍
        '
        Me.Timer智能连拍.Interval = 100
        '
        'Timer连拍
        '
        Me.Timer连拍.Interval = 1000
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        '
        'Scan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1100, 720)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.TabControl1)
        Me.KeyPreview = True
        Me.Name = "Scan"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "扫描"
        CType(Me.TrackBar亮度, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar曝光, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar图像质量, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBoxDir.ResumeLayout(False)
        Me.GroupBoxDir.PerformLayout()
        Me.GroupBoxPCount.ResumeLayout(False)
        Me.GroupBoxPCount.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
        Me.Panel8.SendToBack()
        AddHandler Me.Load, AddressOf Me.Scan_Load
        AddHandler Me.FormClosing, AddressOf Me.Scan_FormClosing
        AddHandler Me.FormClosed, AddressOf Me.Scan_FormClosed
        AddHandler Me.Resize, AddressOf Me.Scan_Resize
        AddHandler Me.MouseWheel, AddressOf Me.Scan_MouseWheel
        AddHandler Me.KeyDown, AddressOf Me.Scan_KeyDown

    End Sub


    Friend WithEvents Button主图像设置 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 删除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打开ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 重命名ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 属性ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButton放大1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton缩小1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton退出全屏 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton右旋1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer连拍 As System.Windows.Forms.Timer
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Timer_CheckDev As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton左旋1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox水平 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox垂直 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox图像合并 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripButton放大 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton缩小 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton右旋 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton左旋 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton实际像素 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton全屏 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton裁剪 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button定时连拍 As System.Windows.Forms.Button
    Friend WithEvents Button主头拍照 As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox自动纠偏 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox主头分辨率 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox主摄像头 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Button配水印 As System.Windows.Forms.Button
    Friend WithEvents CheckBox打水印 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TimerClose As System.Windows.Forms.Timer
    Friend WithEvents Button连拍 As System.Windows.Forms.Button
    Friend WithEvents Timer智能连拍 As System.Windows.Forms.Timer
    Friend WithEvents RadioButton多图 As System.Windows.Forms.RadioButton
End Class
