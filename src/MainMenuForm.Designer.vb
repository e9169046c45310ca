<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainMenuForm
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainMenuForm))
		Me.StaStr1 = New System.Windows.Forms.StatusStrip()
		Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
		Me.PicTtl1 = New System.Windows.Forms.PictureBox()
		Me.GrpApp1 = New System.Windows.Forms.GroupBox()
		Me.BtnVer1 = New System.Windows.Forms.Button()
		Me.BtnStt1 = New System.Windows.Forms.Button()
		Me.HighlightLabel = New System.Windows.Forms.Label()
		Me.BtnGrp1 = New System.Windows.Forms.Button()
		Me.PreviousGroupLabel = New System.Windows.Forms.Label()
		Me.SkyIcon = New System.Windows.Forms.PictureBox()
		Me.EverIcon = New System.Windows.Forms.PictureBox()
		Me.GrpSub1 = New System.Windows.Forms.GroupBox()
		Me.BtnMes1 = New System.Windows.Forms.Button()
		Me.BtnEnd1 = New System.Windows.Forms.Button()
		Me.HelpButton = New System.Windows.Forms.Button()
		Me.BtnSpd1 = New System.Windows.Forms.Button()
		Me.SpeedTestLabel = New System.Windows.Forms.Label()
		Me.ManagementGroup = New System.Windows.Forms.GroupBox()
		Me.BtnExcS = New System.Windows.Forms.Button()
		Me.BtnLix1 = New System.Windows.Forms.Button()
		Me.BtnInf1 = New System.Windows.Forms.Button()
		Me.ChangePasswordButton = New System.Windows.Forms.Button()
		Me.BtnGrx1 = New System.Windows.Forms.Button()
		Me.DataGroup = New System.Windows.Forms.GroupBox()
		Me.BtnDatF = New System.Windows.Forms.Button()
		Me.BtnPak1 = New System.Windows.Forms.Button()
		Me.BtnRes1 = New System.Windows.Forms.Button()
		Me.BtnBak1 = New System.Windows.Forms.Button()
		Me.ConvertButton = New System.Windows.Forms.Button()
		Me.BtnDat1 = New System.Windows.Forms.Button()
		Me.MaintenanceLabel = New System.Windows.Forms.Label()
		Me.MaintenanceTimer = New System.Windows.Forms.Timer(Me.components)
		Me.GrpDev1 = New System.Windows.Forms.GroupBox()
		Me.BtnDev1 = New System.Windows.Forms.Button()
		Me.LblDev1 = New System.Windows.Forms.Label()
		Me.StaStr1.SuspendLayout()
		CType(Me.PicTtl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GrpApp1.SuspendLayout()
		CType(Me.SkyIcon, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.EverIcon, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GrpSub1.SuspendLayout()
		Me.ManagementGroup.SuspendLayout()
		Me.DataGroup.SuspendLayout()
		Me.GrpDev1.SuspendLayout()
		Me.SuspendLayout()
		'
		'StaStr1
		'
		Me.StaStr1.BackColor = System.Drawing.Color.DarkGreen
		Me.StaStr1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
		Me.StaStr1.Location = New System.Drawing.Point(0, 521)
		Me.StaStr1.Name = "StaStr1"
		Me.StaStr1.Size = New System.Drawing.Size(848, 25)
		Me.StaStr1.SizingGrip = False
		Me.StaStr1.TabIndex = 129
		'
		'StatusLabel
		'
		Me.StatusLabel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.StatusLabel.ForeColor = System.Drawing.Color.White
		Me.StatusLabel.Name = "StatusLabel"
		Me.StatusLabel.Size = New System.Drawing.Size(22, 20)
		Me.StatusLabel.Text = "　"
		'
		'PicTtl1
		'
		Me.PicTtl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PicTtl1.Image = CType(resources.GetObject("PicTtl1.Image"), System.Drawing.Image)
		Me.PicTtl1.Location = New System.Drawing.Point(40, 9)
		Me.PicTtl1.Name = "PicTtl1"
		Me.PicTtl1.Size = New System.Drawing.Size(202, 62)
		Me.PicTtl1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PicTtl1.TabIndex = 213
		Me.PicTtl1.TabStop = False
		'
		'GrpApp1
		'
		Me.GrpApp1.BackColor = System.Drawing.Color.SeaGreen
		Me.GrpApp1.Controls.Add(Me.BtnVer1)
		Me.GrpApp1.Controls.Add(Me.BtnStt1)
		Me.GrpApp1.Controls.Add(Me.HighlightLabel)
		Me.GrpApp1.Controls.Add(Me.BtnGrp1)
		Me.GrpApp1.Controls.Add(Me.PreviousGroupLabel)
		Me.GrpApp1.Controls.Add(Me.SkyIcon)
		Me.GrpApp1.Controls.Add(Me.EverIcon)
		Me.GrpApp1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.GrpApp1.Location = New System.Drawing.Point(13, 92)
		Me.GrpApp1.Name = "GrpApp1"
		Me.GrpApp1.Size = New System.Drawing.Size(596, 139)
		Me.GrpApp1.TabIndex = 1
		Me.GrpApp1.TabStop = False
		Me.GrpApp1.Text = "製品"
		'
		'BtnVer1
		'
		Me.BtnVer1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnVer1.ForeColor = System.Drawing.Color.Black
		Me.BtnVer1.Image = CType(resources.GetObject("BtnVer1.Image"), System.Drawing.Image)
		Me.BtnVer1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnVer1.Location = New System.Drawing.Point(435, 78)
		Me.BtnVer1.Name = "BtnVer1"
		Me.BtnVer1.Size = New System.Drawing.Size(149, 40)
		Me.BtnVer1.TabIndex = 13
		Me.BtnVer1.Text = "バージョン情報"
		Me.BtnVer1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnVer1.UseVisualStyleBackColor = True
		'
		'BtnStt1
		'
		Me.BtnStt1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnStt1.ForeColor = System.Drawing.Color.Black
		Me.BtnStt1.Image = CType(resources.GetObject("BtnStt1.Image"), System.Drawing.Image)
		Me.BtnStt1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnStt1.Location = New System.Drawing.Point(88, 78)
		Me.BtnStt1.Name = "BtnStt1"
		Me.BtnStt1.Size = New System.Drawing.Size(142, 40)
		Me.BtnStt1.TabIndex = 12
		Me.BtnStt1.Text = "『顧客番』稼働"
		Me.BtnStt1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnStt1.UseVisualStyleBackColor = True
		'
		'HighlightLabel
		'
		Me.HighlightLabel.BackColor = System.Drawing.Color.GreenYellow
		Me.HighlightLabel.Location = New System.Drawing.Point(84, 74)
		Me.HighlightLabel.Name = "HighlightLabel"
		Me.HighlightLabel.Size = New System.Drawing.Size(150, 48)
		Me.HighlightLabel.TabIndex = 11
		'
		'BtnGrp1
		'
		Me.BtnGrp1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnGrp1.ForeColor = System.Drawing.Color.Black
		Me.BtnGrp1.Image = CType(resources.GetObject("BtnGrp1.Image"), System.Drawing.Image)
		Me.BtnGrp1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnGrp1.Location = New System.Drawing.Point(453, 25)
		Me.BtnGrp1.Name = "BtnGrp1"
		Me.BtnGrp1.Size = New System.Drawing.Size(131, 40)
		Me.BtnGrp1.TabIndex = 6
		Me.BtnGrp1.Text = "グループ選択"
		Me.BtnGrp1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnGrp1.UseVisualStyleBackColor = True
		'
		'PreviousGroupLabel
		'
		Me.PreviousGroupLabel.BackColor = System.Drawing.Color.DarkSeaGreen
		Me.PreviousGroupLabel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.PreviousGroupLabel.ForeColor = System.Drawing.Color.Black
		Me.PreviousGroupLabel.Location = New System.Drawing.Point(16, 33)
		Me.PreviousGroupLabel.Name = "PreviousGroupLabel"
		Me.PreviousGroupLabel.Size = New System.Drawing.Size(431, 24)
		Me.PreviousGroupLabel.TabIndex = 5
		Me.PreviousGroupLabel.Text = "＜前回終了時のグループ＞"
		Me.PreviousGroupLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'SkyIcon
		'
		Me.SkyIcon.Image = CType(resources.GetObject("PicSky1.Image"), System.Drawing.Image)
		Me.SkyIcon.Location = New System.Drawing.Point(264, 86)
		Me.SkyIcon.Name = "SkyIcon"
		Me.SkyIcon.Size = New System.Drawing.Size(32, 32)
		Me.SkyIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.SkyIcon.TabIndex = 118
		Me.SkyIcon.TabStop = False
		Me.SkyIcon.Visible = False
		'
		'EverIcon
		'
		Me.EverIcon.Image = CType(resources.GetObject("PicEvr1.Image"), System.Drawing.Image)
		Me.EverIcon.Location = New System.Drawing.Point(20, 86)
		Me.EverIcon.Name = "EverIcon"
		Me.EverIcon.Size = New System.Drawing.Size(32, 32)
		Me.EverIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.EverIcon.TabIndex = 117
		Me.EverIcon.TabStop = False
		Me.EverIcon.Visible = False
		'
		'GrpSub1
		'
		Me.GrpSub1.BackColor = System.Drawing.Color.PaleTurquoise
		Me.GrpSub1.Controls.Add(Me.BtnMes1)
		Me.GrpSub1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GrpSub1.Location = New System.Drawing.Point(639, 92)
		Me.GrpSub1.Name = "GrpSub1"
		Me.GrpSub1.Size = New System.Drawing.Size(196, 84)
		Me.GrpSub1.TabIndex = 2
		Me.GrpSub1.TabStop = False
		Me.GrpSub1.Text = "補助"
		'
		'BtnMes1
		'
		Me.BtnMes1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnMes1.ForeColor = System.Drawing.Color.Black
		Me.BtnMes1.Image = CType(resources.GetObject("BtnMes1.Image"), System.Drawing.Image)
		Me.BtnMes1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnMes1.Location = New System.Drawing.Point(45, 25)
		Me.BtnMes1.Name = "BtnMes1"
		Me.BtnMes1.Size = New System.Drawing.Size(104, 40)
		Me.BtnMes1.TabIndex = 36
		Me.BtnMes1.Text = "共有伝言"
		Me.BtnMes1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnMes1.UseVisualStyleBackColor = True
		'
		'BtnEnd1
		'
		Me.BtnEnd1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnEnd1.ForeColor = System.Drawing.Color.Black
		Me.BtnEnd1.Image = CType(resources.GetObject("BtnEnd1.Image"), System.Drawing.Image)
		Me.BtnEnd1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnEnd1.Location = New System.Drawing.Point(277, 31)
		Me.BtnEnd1.Name = "BtnEnd1"
		Me.BtnEnd1.Size = New System.Drawing.Size(147, 40)
		Me.BtnEnd1.TabIndex = 11
		Me.BtnEnd1.Text = "『顧客番』終了"
		Me.BtnEnd1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnEnd1.UseVisualStyleBackColor = True
		'
		'HelpButton
		'
		Me.HelpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.HelpButton.AutoSize = True
		Me.HelpButton.Image = CType(resources.GetObject("BtnHlp1.Image"), System.Drawing.Image)
		Me.HelpButton.Location = New System.Drawing.Point(796, 9)
		Me.HelpButton.Name = "HelpButton"
		Me.HelpButton.Size = New System.Drawing.Size(40, 38)
		Me.HelpButton.TabIndex = 21
		Me.HelpButton.UseVisualStyleBackColor = True
		'
		'BtnSpd1
		'
		Me.BtnSpd1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnSpd1.ForeColor = System.Drawing.Color.Black
		Me.BtnSpd1.Image = CType(resources.GetObject("BtnSpd1.Image"), System.Drawing.Image)
		Me.BtnSpd1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnSpd1.Location = New System.Drawing.Point(448, 21)
		Me.BtnSpd1.Name = "BtnSpd1"
		Me.BtnSpd1.Size = New System.Drawing.Size(144, 40)
		Me.BtnSpd1.TabIndex = 13
		Me.BtnSpd1.Text = "通信速度確認(&P)"
		Me.BtnSpd1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnSpd1.UseVisualStyleBackColor = True
		'
		'SpeedTestLabel
		'
		Me.SpeedTestLabel.BackColor = System.Drawing.Color.PaleTurquoise
		Me.SpeedTestLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.SpeedTestLabel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.SpeedTestLabel.ForeColor = System.Drawing.Color.Black
		Me.SpeedTestLabel.Location = New System.Drawing.Point(439, 9)
		Me.SpeedTestLabel.Margin = New System.Windows.Forms.Padding(0)
		Me.SpeedTestLabel.Name = "SpeedTestLabel"
		Me.SpeedTestLabel.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
		Me.SpeedTestLabel.Size = New System.Drawing.Size(338, 64)
		Me.SpeedTestLabel.TabIndex = 12
		Me.SpeedTestLabel.Text = "スカイ製品の通信環境や、 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "エバー製品のバックアップ等" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "の通信速度を確認できます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		Me.SpeedTestLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'ManagementGroup
		'
		Me.ManagementGroup.BackColor = System.Drawing.Color.MediumAquamarine
		Me.ManagementGroup.Controls.Add(Me.BtnExcS)
		Me.ManagementGroup.Controls.Add(Me.BtnLix1)
		Me.ManagementGroup.Controls.Add(Me.BtnInf1)
		Me.ManagementGroup.Controls.Add(Me.ChangePasswordButton)
		Me.ManagementGroup.Controls.Add(Me.BtnGrx1)
		Me.ManagementGroup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ManagementGroup.Location = New System.Drawing.Point(12, 253)
		Me.ManagementGroup.Name = "ManagementGroup"
		Me.ManagementGroup.Size = New System.Drawing.Size(823, 85)
		Me.ManagementGroup.TabIndex = 3
		Me.ManagementGroup.TabStop = False
		Me.ManagementGroup.Text = "管理"
		'
		'BtnExcS
		'
		Me.BtnExcS.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnExcS.ForeColor = System.Drawing.Color.DimGray
		Me.BtnExcS.Image = CType(resources.GetObject("BtnExcS.Image"), System.Drawing.Image)
		Me.BtnExcS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnExcS.Location = New System.Drawing.Point(703, 40)
		Me.BtnExcS.Name = "BtnExcS"
		Me.BtnExcS.Size = New System.Drawing.Size(105, 29)
		Me.BtnExcS.TabIndex = 26
		Me.BtnExcS.Text = "排他クリア"
		Me.BtnExcS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnExcS.UseVisualStyleBackColor = True
		'
		'BtnLix1
		'
		Me.BtnLix1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnLix1.ForeColor = System.Drawing.Color.DimGray
		Me.BtnLix1.Image = CType(resources.GetObject("BtnLix1.Image"), System.Drawing.Image)
		Me.BtnLix1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnLix1.Location = New System.Drawing.Point(501, 40)
		Me.BtnLix1.Margin = New System.Windows.Forms.Padding(0)
		Me.BtnLix1.Name = "BtnLix1"
		Me.BtnLix1.Size = New System.Drawing.Size(125, 29)
		Me.BtnLix1.TabIndex = 25
		Me.BtnLix1.Text = "ライセンス削除"
		Me.BtnLix1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnLix1.UseVisualStyleBackColor = True
		'
		'BtnInf1
		'
		Me.BtnInf1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnInf1.ForeColor = System.Drawing.Color.Black
		Me.BtnInf1.Image = CType(resources.GetObject("BtnInf1.Image"), System.Drawing.Image)
		Me.BtnInf1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnInf1.Location = New System.Drawing.Point(357, 29)
		Me.BtnInf1.Name = "BtnInf1"
		Me.BtnInf1.Size = New System.Drawing.Size(141, 40)
		Me.BtnInf1.TabIndex = 24
		Me.BtnInf1.Text = "ライセンス情報"
		Me.BtnInf1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnInf1.UseVisualStyleBackColor = True
		'
		'ChangePasswordButton
		'
		Me.ChangePasswordButton.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ChangePasswordButton.ForeColor = System.Drawing.Color.DarkSlateGray
		Me.ChangePasswordButton.Image = CType(resources.GetObject("BtnPwd1.Image"), System.Drawing.Image)
		Me.ChangePasswordButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ChangePasswordButton.Location = New System.Drawing.Point(176, 29)
		Me.ChangePasswordButton.Name = "ChangePasswordButton"
		Me.ChangePasswordButton.Size = New System.Drawing.Size(139, 40)
		Me.ChangePasswordButton.TabIndex = 23
		Me.ChangePasswordButton.Text = "パスワード変更"
		Me.ChangePasswordButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.ChangePasswordButton.UseVisualStyleBackColor = True
		'
		'BtnGrx1
		'
		Me.BtnGrx1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnGrx1.ForeColor = System.Drawing.Color.DarkSlateGray
		Me.BtnGrx1.Image = CType(resources.GetObject("BtnGrx1.Image"), System.Drawing.Image)
		Me.BtnGrx1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnGrx1.Location = New System.Drawing.Point(16, 29)
		Me.BtnGrx1.Name = "BtnGrx1"
		Me.BtnGrx1.Size = New System.Drawing.Size(133, 40)
		Me.BtnGrx1.TabIndex = 22
		Me.BtnGrx1.Text = "グループ管理"
		Me.BtnGrx1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnGrx1.UseVisualStyleBackColor = True
		'
		'DataGroup
		'
		Me.DataGroup.BackColor = System.Drawing.Color.MediumAquamarine
		Me.DataGroup.Controls.Add(Me.BtnDatF)
		Me.DataGroup.Controls.Add(Me.BtnPak1)
		Me.DataGroup.Controls.Add(Me.BtnRes1)
		Me.DataGroup.Controls.Add(Me.BtnBak1)
		Me.DataGroup.Controls.Add(Me.ConvertButton)
		Me.DataGroup.Controls.Add(Me.BtnDat1)
		Me.DataGroup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DataGroup.Location = New System.Drawing.Point(12, 358)
		Me.DataGroup.Name = "DataGroup"
		Me.DataGroup.Size = New System.Drawing.Size(823, 146)
		Me.DataGroup.TabIndex = 4
		Me.DataGroup.TabStop = False
		Me.DataGroup.Text = "データ"
		'
		'BtnDatF
		'
		Me.BtnDatF.Enabled = False
		Me.BtnDatF.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnDatF.ForeColor = System.Drawing.Color.DimGray
		Me.BtnDatF.Image = CType(resources.GetObject("BtnDatF.Image"), System.Drawing.Image)
		Me.BtnDatF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnDatF.Location = New System.Drawing.Point(454, 103)
		Me.BtnDatF.Name = "BtnDatF"
		Me.BtnDatF.Size = New System.Drawing.Size(103, 27)
		Me.BtnDatF.TabIndex = 38
		Me.BtnDatF.Text = "データ補充"
		Me.BtnDatF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnDatF.UseVisualStyleBackColor = True
		'
		'BtnPak1
		'
		Me.BtnPak1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnPak1.ForeColor = System.Drawing.Color.DarkSlateGray
		Me.BtnPak1.Image = CType(resources.GetObject("BtnPak1.Image"), System.Drawing.Image)
		Me.BtnPak1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnPak1.Location = New System.Drawing.Point(451, 29)
		Me.BtnPak1.Name = "BtnPak1"
		Me.BtnPak1.Size = New System.Drawing.Size(175, 40)
		Me.BtnPak1.TabIndex = 33
		Me.BtnPak1.Text = "データベース最適化"
		Me.BtnPak1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnPak1.UseVisualStyleBackColor = True
		'
		'BtnRes1
		'
		Me.BtnRes1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnRes1.ForeColor = System.Drawing.Color.DarkSlateGray
		Me.BtnRes1.Image = CType(resources.GetObject("BtnRes1.Image"), System.Drawing.Image)
		Me.BtnRes1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnRes1.Location = New System.Drawing.Point(167, 90)
		Me.BtnRes1.Name = "BtnRes1"
		Me.BtnRes1.Size = New System.Drawing.Size(160, 40)
		Me.BtnRes1.TabIndex = 37
		Me.BtnRes1.Text = "リストア（復元）"
		Me.BtnRes1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnRes1.UseVisualStyleBackColor = True
		'
		'BtnBak1
		'
		Me.BtnBak1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnBak1.ForeColor = System.Drawing.Color.DarkSlateGray
		Me.BtnBak1.Image = CType(resources.GetObject("BtnBak1.Image"), System.Drawing.Image)
		Me.BtnBak1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnBak1.Location = New System.Drawing.Point(16, 90)
		Me.BtnBak1.Name = "BtnBak1"
		Me.BtnBak1.Size = New System.Drawing.Size(139, 40)
		Me.BtnBak1.TabIndex = 36
		Me.BtnBak1.Text = "バックアップ"
		Me.BtnBak1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnBak1.UseVisualStyleBackColor = True
		'
		'ConvertButton
		'
		Me.ConvertButton.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ConvertButton.ForeColor = System.Drawing.Color.DarkSlateGray
		Me.ConvertButton.Image = CType(resources.GetObject("BtnCnv1.Image"), System.Drawing.Image)
		Me.ConvertButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ConvertButton.Location = New System.Drawing.Point(660, 29)
		Me.ConvertButton.Name = "ConvertButton"
		Me.ConvertButton.Size = New System.Drawing.Size(148, 40)
		Me.ConvertButton.TabIndex = 34
		Me.ConvertButton.Text = "コンバージョン"
		Me.ConvertButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.ConvertButton.UseVisualStyleBackColor = True
		'
		'BtnDat1
		'
		Me.BtnDat1.Enabled = False
		Me.BtnDat1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.BtnDat1.ForeColor = System.Drawing.Color.DarkSlateGray
		Me.BtnDat1.Image = CType(resources.GetObject("BtnDat1.Image"), System.Drawing.Image)
		Me.BtnDat1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BtnDat1.Location = New System.Drawing.Point(16, 29)
		Me.BtnDat1.Name = "BtnDat1"
		Me.BtnDat1.Size = New System.Drawing.Size(190, 40)
		Me.BtnDat1.TabIndex = 32
		Me.BtnDat1.Text = "データフォルダー設定"
		Me.BtnDat1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.BtnDat1.UseVisualStyleBackColor = True
		'
		'MaintenanceLabel
		'
		Me.MaintenanceLabel.BackColor = System.Drawing.Color.Red
		Me.MaintenanceLabel.ForeColor = System.Drawing.Color.LightYellow
		Me.MaintenanceLabel.Location = New System.Drawing.Point(277, 9)
		Me.MaintenanceLabel.Name = "MaintenanceLabel"
		Me.MaintenanceLabel.Padding = New System.Windows.Forms.Padding(2)
		Me.MaintenanceLabel.Size = New System.Drawing.Size(147, 19)
		Me.MaintenanceLabel.TabIndex = 323
		Me.MaintenanceLabel.Text = "弊社サーバーメンテ中"
		Me.MaintenanceLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.MaintenanceLabel.Visible = False
		'
		'MaintenanceTimer
		'
		Me.MaintenanceTimer.Enabled = True
		Me.MaintenanceTimer.Interval = 60000
		'
		'GrpDev1
		'
		Me.GrpDev1.BackColor = System.Drawing.Color.Lavender
		Me.GrpDev1.Controls.Add(Me.BtnDev1)
		Me.GrpDev1.Controls.Add(Me.LblDev1)
		Me.GrpDev1.ForeColor = System.Drawing.Color.DarkViolet
		Me.GrpDev1.Location = New System.Drawing.Point(615, 186)
		Me.GrpDev1.Name = "GrpDev1"
		Me.GrpDev1.Size = New System.Drawing.Size(220, 56)
		Me.GrpDev1.TabIndex = 324
		Me.GrpDev1.TabStop = False
		Me.GrpDev1.Text = "Dev"
		Me.GrpDev1.Visible = False
		'
		'BtnDev1
		'
		Me.BtnDev1.Location = New System.Drawing.Point(201, 3)
		Me.BtnDev1.Name = "BtnDev1"
		Me.BtnDev1.Size = New System.Drawing.Size(19, 25)
		Me.BtnDev1.TabIndex = 1
		Me.BtnDev1.Text = "X"
		Me.BtnDev1.UseVisualStyleBackColor = True
		'
		'LblDev1
		'
		Me.LblDev1.BackColor = System.Drawing.Color.Transparent
		Me.LblDev1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.LblDev1.Location = New System.Drawing.Point(6, 12)
		Me.LblDev1.Name = "LblDev1"
		Me.LblDev1.Size = New System.Drawing.Size(194, 33)
		Me.LblDev1.TabIndex = 0
		Me.LblDev1.Text = "※開発用エバーのデータフォルダーは、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "デフォルト固定（変更しても、不変）"
		Me.LblDev1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'MainMenuForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(848, 546)
		Me.Controls.Add(Me.GrpDev1)
		Me.Controls.Add(Me.MaintenanceLabel)
		Me.Controls.Add(Me.DataGroup)
		Me.Controls.Add(Me.ManagementGroup)
		Me.Controls.Add(Me.BtnSpd1)
		Me.Controls.Add(Me.SpeedTestLabel)
		Me.Controls.Add(Me.HelpButton)
		Me.Controls.Add(Me.BtnEnd1)
		Me.Controls.Add(Me.GrpSub1)
		Me.Controls.Add(Me.GrpApp1)
		Me.Controls.Add(Me.PicTtl1)
		Me.Controls.Add(Me.StaStr1)
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "MainMenuForm"
		Me.StaStr1.ResumeLayout(False)
		Me.StaStr1.PerformLayout()
		CType(Me.PicTtl1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GrpApp1.ResumeLayout(False)
		Me.GrpApp1.PerformLayout()
		CType(Me.SkyIcon, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.EverIcon, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GrpSub1.ResumeLayout(False)
		Me.ManagementGroup.ResumeLayout(False)
		Me.DataGroup.ResumeLayout(False)
		Me.GrpDev1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents StaStr1 As StatusStrip
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents PicTtl1 As PictureBox
    Friend WithEvents GrpApp1 As GroupBox
    Friend WithEvents BtnStt1 As Button
    Friend WithEvents HighlightLabel As Label
    Friend WithEvents BtnGrp1 As Button
    Friend WithEvents PreviousGroupLabel As Label
    Friend WithEvents SkyIcon As PictureBox
    Friend WithEvents EverIcon As PictureBox
    Friend WithEvents BtnVer1 As Button
    Friend WithEvents GrpSub1 As GroupBox
    Friend WithEvents BtnMes1 As Button
    Friend WithEvents BtnEnd1 As Button
    Friend WithEvents HelpButton As Button
    Friend WithEvents BtnSpd1 As Button
    Friend WithEvents SpeedTestLabel As Label
    Friend WithEvents ManagementGroup As GroupBox
    Friend WithEvents BtnExcS As Button
    Friend WithEvents BtnLix1 As Button
    Friend WithEvents BtnInf1 As Button
    Friend WithEvents ChangePasswordButton As Button
    Friend WithEvents BtnGrx1 As Button
    Friend WithEvents DataGroup As GroupBox
    Friend WithEvents BtnDatF As Button
    Friend WithEvents BtnPak1 As Button
    Friend WithEvents BtnRes1 As Button
    Friend WithEvents BtnBak1 As Button
    Friend WithEvents ConvertButton As Button
    Friend WithEvents BtnDat1 As Button
    Friend WithEvents MaintenanceLabel As Label
    Friend WithEvents MaintenanceTimer As Timer
    Friend WithEvents GrpDev1 As GroupBox
    Friend WithEvents LblDev1 As Label
    Friend WithEvents BtnDev1 As Button
End Class
