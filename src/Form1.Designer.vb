<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents RdoChk2 As System.Windows.Forms.RadioButton
    Friend WithEvents RdoChk1 As System.Windows.Forms.RadioButton

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ORcon = New System.Data.OracleClient.OracleConnection
        Me.ORcmd = New System.Data.OracleClient.OracleCommand
        Me.ButtonExi1 = New Controls.ButtonExi
        Me.ButtonExi2 = New Controls.ButtonExi
        Me.TextBoxEx1 = New Controls.TextBoxEx
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ButtonExi4 = New Controls.ButtonExi
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmb_kbn = New System.Windows.Forms.ComboBox
        Me.TextBoxEx5 = New Controls.TextBoxEx
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBoxEx4 = New Controls.TextBoxEx
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.RdoChk2 = New System.Windows.Forms.RadioButton
        Me.RdoChk1 = New System.Windows.Forms.RadioButton
        Me.TextBoxEx3 = New Controls.TextBoxEx
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DTPicker2 = New System.Windows.Forms.DateTimePicker
        Me.TextBoxEx2 = New Controls.TextBoxEx
        Me.DTPicker27 = New System.Windows.Forms.DateTimePicker
        Me.TextBoxEx27 = New Controls.TextBoxEx
        Me.Label4 = New System.Windows.Forms.Label
        Me.ButtonExi3 = New Controls.ButtonExi
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.con = New System.Data.SqlClient.SqlConnection
        Me.cmd = New System.Data.SqlClient.SqlCommand
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ORcmd
        '
        Me.ORcmd.Connection = Me.ORcon
        '
        'ButtonExi1
        '
        Me.ButtonExi1.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonExi1.BackColorFocusOff = System.Drawing.SystemColors.Control
        Me.ButtonExi1.BackColorFocusOn = System.Drawing.Color.Salmon
        Me.ButtonExi1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonExi1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonExi1.Image = CType(resources.GetObject("ButtonExi1.Image"), System.Drawing.Image)
        Me.ButtonExi1.Location = New System.Drawing.Point(288, 384)
        Me.ButtonExi1.Name = "ButtonExi1"
        Me.ButtonExi1.Size = New System.Drawing.Size(64, 56)
        Me.ButtonExi1.TabIndex = 3
        Me.ButtonExi1.UseVisualStyleBackColor = False
        '
        'ButtonExi2
        '
        Me.ButtonExi2.BackColorFocusOff = System.Drawing.SystemColors.Control
        Me.ButtonExi2.BackColorFocusOn = System.Drawing.Color.Salmon
        Me.ButtonExi2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonExi2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonExi2.Image = CType(resources.GetObject("ButtonExi2.Image"), System.Drawing.Image)
        Me.ButtonExi2.Location = New System.Drawing.Point(216, 384)
        Me.ButtonExi2.Name = "ButtonExi2"
        Me.ButtonExi2.Size = New System.Drawing.Size(64, 56)
        Me.ButtonExi2.TabIndex = 2
        '
        'TextBoxEx1
        '
        Me.TextBoxEx1.BackColorFocusOn = System.Drawing.Color.Gold
        Me.TextBoxEx1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxEx1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxEx1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBoxEx1.Location = New System.Drawing.Point(104, 40)
        Me.TextBoxEx1.Name = "TextBoxEx1"
        Me.TextBoxEx1.NumberMode = True
        Me.TextBoxEx1.Size = New System.Drawing.Size(88, 26)
        Me.TextBoxEx1.TabIndex = 1
        Me.TextBoxEx1.Text = "999,999"
        Me.TextBoxEx1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 26)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "読込み 件数"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 392)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "接続 設定ファイルを開きます。")
        '
        'PictureBox3
        '
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(8, 184)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 15
        Me.PictureBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox3, "出力先を指定します。")
        '
        'PictureBox4
        '
        Me.PictureBox4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(8, 48)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 17
        Me.PictureBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox4, "出力先を指定します。")
        '
        'PictureBox5
        '
        Me.PictureBox5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(8, 120)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox5.TabIndex = 21
        Me.PictureBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox5, "出力先を指定します。")
        '
        'PictureBox2
        '
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 216)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 44
        Me.PictureBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox2, "ログを開きます。")
        '
        'PictureBox6
        '
        Me.PictureBox6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(104, 80)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox6.TabIndex = 45
        Me.PictureBox6.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox6, "ログを開きます。")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(200, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "※全件の場合は、指定なし。"
        '
        'ButtonExi4
        '
        Me.ButtonExi4.BackColorFocusOff = System.Drawing.SystemColors.Control
        Me.ButtonExi4.BackColorFocusOn = System.Drawing.Color.Salmon
        Me.ButtonExi4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonExi4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonExi4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonExi4.Location = New System.Drawing.Point(256, 5)
        Me.ButtonExi4.Name = "ButtonExi4"
        Me.ButtonExi4.Size = New System.Drawing.Size(72, 24)
        Me.ButtonExi4.TabIndex = 43
        Me.ButtonExi4.Text = "接続テスト"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(8, 80)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(344, 296)
        Me.TabControl1.TabIndex = 44
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.cmb_kbn)
        Me.TabPage1.Controls.Add(Me.PictureBox6)
        Me.TabPage1.Controls.Add(Me.TextBoxEx5)
        Me.TabPage1.Controls.Add(Me.PictureBox5)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.TextBoxEx4)
        Me.TabPage1.Controls.Add(Me.PictureBox4)
        Me.TabPage1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(336, 267)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "全件"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Bisque
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label11.Location = New System.Drawing.Point(8, 159)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 32)
        Me.Label11.TabIndex = 48
        Me.Label11.Text = "選挙区分"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmb_kbn
        '
        Me.cmb_kbn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_kbn.Items.AddRange(New Object() {"一般選挙", "国民投票"})
        Me.cmb_kbn.Location = New System.Drawing.Point(40, 203)
        Me.cmb_kbn.Name = "cmb_kbn"
        Me.cmb_kbn.Size = New System.Drawing.Size(158, 24)
        Me.cmb_kbn.TabIndex = 47
        '
        'TextBoxEx5
        '
        Me.TextBoxEx5.BackColorFocusOn = System.Drawing.Color.Gold
        Me.TextBoxEx5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxEx5.Location = New System.Drawing.Point(40, 120)
        Me.TextBoxEx5.Name = "TextBoxEx5"
        Me.TextBoxEx5.Size = New System.Drawing.Size(288, 23)
        Me.TextBoxEx5.TabIndex = 1
        Me.TextBoxEx5.Text = "C:\aaa.txt"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Bisque
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label8.Location = New System.Drawing.Point(8, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 32)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "ｴﾗｰﾛｸﾞ"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Bisque
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label7.Location = New System.Drawing.Point(8, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 32)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "取得先"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBoxEx4
        '
        Me.TextBoxEx4.BackColorFocusOn = System.Drawing.Color.Gold
        Me.TextBoxEx4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxEx4.Location = New System.Drawing.Point(40, 48)
        Me.TextBoxEx4.Name = "TextBoxEx4"
        Me.TextBoxEx4.Size = New System.Drawing.Size(288, 23)
        Me.TextBoxEx4.TabIndex = 0
        Me.TextBoxEx4.Text = "C:\aaa.txt"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.RdoChk2)
        Me.TabPage2.Controls.Add(Me.RdoChk1)
        Me.TabPage2.Controls.Add(Me.PictureBox2)
        Me.TabPage2.Controls.Add(Me.TextBoxEx3)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.PictureBox3)
        Me.TabPage2.Controls.Add(Me.Panel2)
        Me.TabPage2.Controls.Add(Me.ButtonExi4)
        Me.TabPage2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(336, 267)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "異動"
        '
        'RdoChk2
        '
        Me.RdoChk2.AutoSize = True
        Me.RdoChk2.Location = New System.Drawing.Point(134, 228)
        Me.RdoChk2.Name = "RdoChk2"
        Me.RdoChk2.Size = New System.Drawing.Size(53, 20)
        Me.RdoChk2.TabIndex = 46
        Me.RdoChk2.TabStop = True
        Me.RdoChk2.Text = "PT2"
        Me.RdoChk2.UseVisualStyleBackColor = True
        Me.RdoChk2.Visible = False
        '
        'RdoChk1
        '
        Me.RdoChk1.AutoSize = True
        Me.RdoChk1.Location = New System.Drawing.Point(75, 228)
        Me.RdoChk1.Name = "RdoChk1"
        Me.RdoChk1.Size = New System.Drawing.Size(53, 20)
        Me.RdoChk1.TabIndex = 45
        Me.RdoChk1.TabStop = True
        Me.RdoChk1.Text = "PT1"
        Me.RdoChk1.UseVisualStyleBackColor = True
        Me.RdoChk1.Visible = False
        '
        'TextBoxEx3
        '
        Me.TextBoxEx3.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxEx3.BackColorFocusOn = System.Drawing.Color.Gold
        Me.TextBoxEx3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxEx3.Location = New System.Drawing.Point(40, 184)
        Me.TextBoxEx3.Name = "TextBoxEx3"
        Me.TextBoxEx3.Size = New System.Drawing.Size(288, 23)
        Me.TextBoxEx3.TabIndex = 16
        Me.TextBoxEx3.Text = "C:\aaa.txt"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Bisque
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label3.Location = New System.Drawing.Point(16, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 32)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "取得日"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.YellowGreen
        Me.Panel1.Controls.Add(Me.DTPicker2)
        Me.Panel1.Controls.Add(Me.TextBoxEx2)
        Me.Panel1.Controls.Add(Me.DTPicker27)
        Me.Panel1.Controls.Add(Me.TextBoxEx27)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.ButtonExi3)
        Me.Panel1.Location = New System.Drawing.Point(8, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(320, 96)
        Me.Panel1.TabIndex = 12
        '
        'DTPicker2
        '
        Me.DTPicker2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DTPicker2.CustomFormat = "yyyy/MM/dd"
        Me.DTPicker2.Font = New System.Drawing.Font("Comic Sans MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DTPicker2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPicker2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DTPicker2.Location = New System.Drawing.Point(280, 48)
        Me.DTPicker2.Name = "DTPicker2"
        Me.DTPicker2.Size = New System.Drawing.Size(21, 30)
        Me.DTPicker2.TabIndex = 42
        '
        'TextBoxEx2
        '
        Me.TextBoxEx2.BackColorFocusOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TextBoxEx2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxEx2.Font = New System.Drawing.Font("ＭＳ 明朝", 14.25!)
        Me.TextBoxEx2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBoxEx2.Location = New System.Drawing.Point(184, 49)
        Me.TextBoxEx2.MaxLength = 50
        Me.TextBoxEx2.Name = "TextBoxEx2"
        Me.TextBoxEx2.Size = New System.Drawing.Size(104, 26)
        Me.TextBoxEx2.TabIndex = 41
        Me.TextBoxEx2.Text = "H99/99/99"
        Me.TextBoxEx2.WordWrap = False
        '
        'DTPicker27
        '
        Me.DTPicker27.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DTPicker27.CustomFormat = "yyyy/MM/dd"
        Me.DTPicker27.Font = New System.Drawing.Font("Comic Sans MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DTPicker27.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPicker27.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DTPicker27.Location = New System.Drawing.Point(104, 48)
        Me.DTPicker27.Name = "DTPicker27"
        Me.DTPicker27.Size = New System.Drawing.Size(21, 30)
        Me.DTPicker27.TabIndex = 40
        '
        'TextBoxEx27
        '
        Me.TextBoxEx27.BackColorFocusOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TextBoxEx27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxEx27.Font = New System.Drawing.Font("ＭＳ 明朝", 14.25!)
        Me.TextBoxEx27.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBoxEx27.Location = New System.Drawing.Point(8, 49)
        Me.TextBoxEx27.MaxLength = 50
        Me.TextBoxEx27.Name = "TextBoxEx27"
        Me.TextBoxEx27.Size = New System.Drawing.Size(104, 26)
        Me.TextBoxEx27.TabIndex = 39
        Me.TextBoxEx27.Text = "H99/99/99"
        Me.TextBoxEx27.WordWrap = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(128, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 32)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "～"
        '
        'ButtonExi3
        '
        Me.ButtonExi3.BackColorFocusOff = System.Drawing.Color.YellowGreen
        Me.ButtonExi3.BackColorFocusOn = System.Drawing.Color.Salmon
        Me.ButtonExi3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonExi3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonExi3.Location = New System.Drawing.Point(238, 2)
        Me.ButtonExi3.Name = "ButtonExi3"
        Me.ButtonExi3.Size = New System.Drawing.Size(80, 26)
        Me.ButtonExi3.TabIndex = 9
        Me.ButtonExi3.Text = "件数取得"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.SaddleBrown
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Location = New System.Drawing.Point(8, 128)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(320, 52)
        Me.Panel2.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.ForestGreen
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label6.Location = New System.Drawing.Point(4, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(312, 24)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "前回　取得期間：　G99/99/99 - G99/99/99"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.ForestGreen
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label5.Location = New System.Drawing.Point(4, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(312, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "前回　作業日　：　平成19年01月01日　99:99"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(8, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 26)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "執 行 日"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox1.Location = New System.Drawing.Point(104, 8)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(144, 24)
        Me.ComboBox1.TabIndex = 0
        '
        'con
        '
        Me.con.FireInfoMessageEventOnUserErrors = False
        '
        'cmd
        '
        Me.cmd.Connection = Me.con
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(360, 445)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxEx1)
        Me.Controls.Add(Me.ButtonExi2)
        Me.Controls.Add(Me.ButtonExi1)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "サンプル市データ連携  Ver ３i"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonExi1 As Controls.ButtonExi
    Friend WithEvents ButtonExi2 As Controls.ButtonExi
    Friend WithEvents TextBoxEx1 As Controls.TextBoxEx
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonExi4 As Controls.ButtonExi
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TextBoxEx3 As Controls.TextBoxEx
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxEx2 As Controls.TextBoxEx
    Friend WithEvents DTPicker27 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBoxEx27 As Controls.TextBoxEx
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ButtonExi3 As Controls.ButtonExi
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxEx4 As Controls.TextBoxEx
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxEx5 As Controls.TextBoxEx
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ORcon As System.Data.OracleClient.OracleConnection
    Friend WithEvents ORcmd As System.Data.OracleClient.OracleCommand
    Friend WithEvents con As System.Data.SqlClient.SqlConnection
    Friend WithEvents cmd As System.Data.SqlClient.SqlCommand
    Friend WithEvents DTPicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents cmb_kbn As System.Windows.Forms.ComboBox

End Class
