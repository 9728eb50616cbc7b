Partial Class _frm_BenchViewer
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(_frm_BenchViewer))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.statusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.statusButtonSize = New System.Windows.Forms.ToolStripDropDownButton
        Me.statusMenuSmall = New System.Windows.Forms.ToolStripMenuItem
        Me.statusMenuLarge = New System.Windows.Forms.ToolStripMenuItem
        Me.statusMenuMaximize = New System.Windows.Forms.ToolStripMenuItem
        Me.statusMenuRestore = New System.Windows.Forms.ToolStripMenuItem
        Me.HScrollCht = New System.Windows.Forms.HScrollBar
        Me.grpHScale = New System.Windows.Forms.GroupBox
        Me.grpHScaleTxt4 = New System.Windows.Forms.TextBox
        Me.grpHScaleTxt3 = New System.Windows.Forms.TextBox
        Me.grpHScaleLbl4 = New System.Windows.Forms.Label
        Me.grpHScaleLbl3 = New System.Windows.Forms.Label
        Me.grpHScaleBtnOK = New System.Windows.Forms.Button
        Me.grpHScaleTxt2 = New System.Windows.Forms.TextBox
        Me.grpHScaleTxt1 = New System.Windows.Forms.TextBox
        Me.grpHScaleLbl2 = New System.Windows.Forms.Label
        Me.grpHScaleLbl0 = New System.Windows.Forms.Label
        Me.grpHScaleLbl1 = New System.Windows.Forms.Label
        Me.grpVScale = New System.Windows.Forms.GroupBox
        Me.grpVScaleBtnOK = New System.Windows.Forms.Button
        Me.grpVScaleTxt2 = New System.Windows.Forms.TextBox
        Me.grpVScaleTxt1 = New System.Windows.Forms.TextBox
        Me.grpVScaleLbl5 = New System.Windows.Forms.Label
        Me.grpVScaleLbl2 = New System.Windows.Forms.Label
        Me.grpVScaleLbl3 = New System.Windows.Forms.Label
        Me.grpVScaleLbl4 = New System.Windows.Forms.Label
        Me.grpVScaleLbl0 = New System.Windows.Forms.Label
        Me.grpVScaleLbl1 = New System.Windows.Forms.Label
        Me.btnEnter = New System.Windows.Forms.Button
        Me.picTime = New System.Windows.Forms.PictureBox
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctxItemSaveChart = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemCopyChart = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.ctxItemStdV = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdV_Max480 = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdV_Max120 = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdV_Min30 = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdV_Min10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdH = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdH_Long = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdH_Med = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxItemStdH_Short = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ctxItemOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tbbExploreBench2 = New System.Windows.Forms.ToolStripMenuItem
        Me.tbbExploreItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.tbbExploreItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.tbbExploreSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbbExploreRecent1 = New System.Windows.Forms.ToolStripMenuItem
        Me.tbbExploreRecent2 = New System.Windows.Forms.ToolStripMenuItem
        Me.tbbExploreRecent3 = New System.Windows.Forms.ToolStripMenuItem
        Me.tbbExploreRecent4 = New System.Windows.Forms.ToolStripMenuItem
        Me.tbbSaveImage = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.tbbCopyImage = New System.Windows.Forms.ToolStripButton
        Me.tbbVScale = New System.Windows.Forms.ToolStripButton
        Me.tbbHScale = New System.Windows.Forms.ToolStripButton
        Me.tbbCopyText = New System.Windows.Forms.ToolStripButton
        Me.tbSep4 = New System.Windows.Forms.ToolStripSeparator
        Me.tbbOptions = New System.Windows.Forms.ToolStripButton
        Me.tbbTextNote = New System.Windows.Forms.ToolStripButton
        Me.tbSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.tbbUndo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tbBlank1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbTime = New System.Windows.Forms.ToolStripButton
        Me.tbSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbFPS = New System.Windows.Forms.ToolStripButton
        Me.tbSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbRank = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.tbbAbout = New System.Windows.Forms.ToolStripButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ctxItemTextNote = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.grpHScale.SuspendLayout()
        Me.grpVScale.SuspendLayout()
        CType(Me.picTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.BottomToolStripPanel
        '
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.StatusStrip1)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.HScrollCht)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.grpHScale)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.grpVScale)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.btnEnter)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.picTime)
        Me.ToolStripContainer1.ContentPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(621, 271)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(621, 318)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        Me.ToolStripContainer1.TopToolStripPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusLabel1, Me.statusProgressBar1, Me.statusButtonSize})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(621, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statusLabel1
        '
        Me.statusLabel1.BackColor = System.Drawing.Color.Transparent
        Me.statusLabel1.Name = "statusLabel1"
        Me.statusLabel1.Size = New System.Drawing.Size(475, 17)
        Me.statusLabel1.Spring = True
        Me.statusLabel1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'statusProgressBar1
        '
        Me.statusProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.statusProgressBar1.Name = "statusProgressBar1"
        Me.statusProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'statusButtonSize
        '
        Me.statusButtonSize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.statusButtonSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusMenuSmall, Me.statusMenuLarge, Me.statusMenuMaximize, Me.statusMenuRestore})
        Me.statusButtonSize.Image = CType(resources.GetObject("statusButtonSize.Image"), System.Drawing.Image)
        Me.statusButtonSize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.statusButtonSize.Name = "statusButtonSize"
        Me.statusButtonSize.Size = New System.Drawing.Size(29, 20)
        Me.statusButtonSize.Text = "*"
        '
        'statusMenuSmall
        '
        Me.statusMenuSmall.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.statusMenuSmall.Name = "statusMenuSmall"
        Me.statusMenuSmall.Size = New System.Drawing.Size(162, 22)
        Me.statusMenuSmall.Text = "small (640x270)"
        '
        'statusMenuLarge
        '
        Me.statusMenuLarge.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.statusMenuLarge.Name = "statusMenuLarge"
        Me.statusMenuLarge.Size = New System.Drawing.Size(162, 22)
        Me.statusMenuLarge.Text = "large (848x384)"
        '
        'statusMenuMaximize
        '
        Me.statusMenuMaximize.Name = "statusMenuMaximize"
        Me.statusMenuMaximize.Size = New System.Drawing.Size(162, 22)
        Me.statusMenuMaximize.Text = "Maximize"
        '
        'statusMenuRestore
        '
        Me.statusMenuRestore.Name = "statusMenuRestore"
        Me.statusMenuRestore.Size = New System.Drawing.Size(162, 22)
        Me.statusMenuRestore.Text = "Restore"
        '
        'HScrollCht
        '
        Me.HScrollCht.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HScrollCht.Location = New System.Drawing.Point(4, 249)
        Me.HScrollCht.Name = "HScrollCht"
        Me.HScrollCht.Size = New System.Drawing.Size(613, 17)
        Me.HScrollCht.TabIndex = 0
        '
        'grpHScale
        '
        Me.grpHScale.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.grpHScale.Controls.Add(Me.grpHScaleTxt4)
        Me.grpHScale.Controls.Add(Me.grpHScaleTxt3)
        Me.grpHScale.Controls.Add(Me.grpHScaleLbl4)
        Me.grpHScale.Controls.Add(Me.grpHScaleLbl3)
        Me.grpHScale.Controls.Add(Me.grpHScaleBtnOK)
        Me.grpHScale.Controls.Add(Me.grpHScaleTxt2)
        Me.grpHScale.Controls.Add(Me.grpHScaleTxt1)
        Me.grpHScale.Controls.Add(Me.grpHScaleLbl2)
        Me.grpHScale.Controls.Add(Me.grpHScaleLbl0)
        Me.grpHScale.Controls.Add(Me.grpHScaleLbl1)
        Me.grpHScale.Location = New System.Drawing.Point(307, 40)
        Me.grpHScale.Name = "grpHScale"
        Me.grpHScale.Size = New System.Drawing.Size(224, 197)
        Me.grpHScale.TabIndex = 3
        Me.grpHScale.TabStop = False
        Me.grpHScale.Text = "Set Horizontal Scale"
        Me.grpHScale.Visible = False
        '
        'grpHScaleTxt4
        '
        Me.grpHScaleTxt4.Location = New System.Drawing.Point(124, 132)
        Me.grpHScaleTxt4.Name = "grpHScaleTxt4"
        Me.grpHScaleTxt4.ReadOnly = True
        Me.grpHScaleTxt4.Size = New System.Drawing.Size(80, 20)
        Me.grpHScaleTxt4.TabIndex = 8
        Me.grpHScaleTxt4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpHScaleTxt3
        '
        Me.grpHScaleTxt3.Location = New System.Drawing.Point(20, 132)
        Me.grpHScaleTxt3.Name = "grpHScaleTxt3"
        Me.grpHScaleTxt3.ReadOnly = True
        Me.grpHScaleTxt3.Size = New System.Drawing.Size(80, 20)
        Me.grpHScaleTxt3.TabIndex = 6
        Me.grpHScaleTxt3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpHScaleLbl4
        '
        Me.grpHScaleLbl4.AutoSize = True
        Me.grpHScaleLbl4.Location = New System.Drawing.Point(121, 116)
        Me.grpHScaleLbl4.Name = "grpHScaleLbl4"
        Me.grpHScaleLbl4.Size = New System.Drawing.Size(56, 13)
        Me.grpHScaleLbl4.TabIndex = 7
        Me.grpHScaleLbl4.Text = "Last Time:"
        '
        'grpHScaleLbl3
        '
        Me.grpHScaleLbl3.AutoSize = True
        Me.grpHScaleLbl3.Location = New System.Drawing.Point(17, 116)
        Me.grpHScaleLbl3.Name = "grpHScaleLbl3"
        Me.grpHScaleLbl3.Size = New System.Drawing.Size(55, 13)
        Me.grpHScaleLbl3.TabIndex = 5
        Me.grpHScaleLbl3.Text = "First Time:"
        '
        'grpHScaleBtnOK
        '
        Me.grpHScaleBtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpHScaleBtnOK.Location = New System.Drawing.Point(129, 168)
        Me.grpHScaleBtnOK.Name = "grpHScaleBtnOK"
        Me.grpHScaleBtnOK.Size = New System.Drawing.Size(75, 23)
        Me.grpHScaleBtnOK.TabIndex = 9
        Me.grpHScaleBtnOK.Text = "OK"
        Me.grpHScaleBtnOK.UseVisualStyleBackColor = True
        '
        'grpHScaleTxt2
        '
        Me.grpHScaleTxt2.Location = New System.Drawing.Point(124, 90)
        Me.grpHScaleTxt2.Name = "grpHScaleTxt2"
        Me.grpHScaleTxt2.Size = New System.Drawing.Size(80, 20)
        Me.grpHScaleTxt2.TabIndex = 4
        Me.grpHScaleTxt2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpHScaleTxt1
        '
        Me.grpHScaleTxt1.Location = New System.Drawing.Point(20, 90)
        Me.grpHScaleTxt1.Name = "grpHScaleTxt1"
        Me.grpHScaleTxt1.Size = New System.Drawing.Size(80, 20)
        Me.grpHScaleTxt1.TabIndex = 2
        Me.grpHScaleTxt1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpHScaleLbl2
        '
        Me.grpHScaleLbl2.AutoSize = True
        Me.grpHScaleLbl2.Location = New System.Drawing.Point(121, 74)
        Me.grpHScaleLbl2.Name = "grpHScaleLbl2"
        Me.grpHScaleLbl2.Size = New System.Drawing.Size(62, 13)
        Me.grpHScaleLbl2.TabIndex = 3
        Me.grpHScaleLbl2.Text = "Last Frame:"
        '
        'grpHScaleLbl0
        '
        Me.grpHScaleLbl0.AutoSize = True
        Me.grpHScaleLbl0.Location = New System.Drawing.Point(17, 22)
        Me.grpHScaleLbl0.Name = "grpHScaleLbl0"
        Me.grpHScaleLbl0.Size = New System.Drawing.Size(141, 52)
        Me.grpHScaleLbl0.TabIndex = 0
        Me.grpHScaleLbl0.Text = "Drag mouse or type in boxes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "this is another line" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and this is a third o" & _
            "ne" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'grpHScaleLbl1
        '
        Me.grpHScaleLbl1.AutoSize = True
        Me.grpHScaleLbl1.Location = New System.Drawing.Point(17, 74)
        Me.grpHScaleLbl1.Name = "grpHScaleLbl1"
        Me.grpHScaleLbl1.Size = New System.Drawing.Size(61, 13)
        Me.grpHScaleLbl1.TabIndex = 1
        Me.grpHScaleLbl1.Text = "First Frame:"
        '
        'grpVScale
        '
        Me.grpVScale.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.grpVScale.Controls.Add(Me.grpVScaleBtnOK)
        Me.grpVScale.Controls.Add(Me.grpVScaleTxt2)
        Me.grpVScale.Controls.Add(Me.grpVScaleTxt1)
        Me.grpVScale.Controls.Add(Me.grpVScaleLbl5)
        Me.grpVScale.Controls.Add(Me.grpVScaleLbl2)
        Me.grpVScale.Controls.Add(Me.grpVScaleLbl3)
        Me.grpVScale.Controls.Add(Me.grpVScaleLbl4)
        Me.grpVScale.Controls.Add(Me.grpVScaleLbl0)
        Me.grpVScale.Controls.Add(Me.grpVScaleLbl1)
        Me.grpVScale.Location = New System.Drawing.Point(68, 40)
        Me.grpVScale.Name = "grpVScale"
        Me.grpVScale.Size = New System.Drawing.Size(221, 152)
        Me.grpVScale.TabIndex = 2
        Me.grpVScale.TabStop = False
        Me.grpVScale.Text = "Set Vertical Scale"
        Me.grpVScale.Visible = False
        '
        'grpVScaleBtnOK
        '
        Me.grpVScaleBtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpVScaleBtnOK.Location = New System.Drawing.Point(130, 123)
        Me.grpVScaleBtnOK.Name = "grpVScaleBtnOK"
        Me.grpVScaleBtnOK.Size = New System.Drawing.Size(75, 23)
        Me.grpVScaleBtnOK.TabIndex = 8
        Me.grpVScaleBtnOK.Text = "OK"
        Me.grpVScaleBtnOK.UseVisualStyleBackColor = True
        '
        'grpVScaleTxt2
        '
        Me.grpVScaleTxt2.Location = New System.Drawing.Point(128, 90)
        Me.grpVScaleTxt2.Name = "grpVScaleTxt2"
        Me.grpVScaleTxt2.Size = New System.Drawing.Size(44, 20)
        Me.grpVScaleTxt2.TabIndex = 6
        Me.grpVScaleTxt2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpVScaleTxt1
        '
        Me.grpVScaleTxt1.Location = New System.Drawing.Point(20, 90)
        Me.grpVScaleTxt1.Name = "grpVScaleTxt1"
        Me.grpVScaleTxt1.Size = New System.Drawing.Size(53, 20)
        Me.grpVScaleTxt1.TabIndex = 2
        Me.grpVScaleTxt1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpVScaleLbl5
        '
        Me.grpVScaleLbl5.AutoSize = True
        Me.grpVScaleLbl5.Location = New System.Drawing.Point(178, 93)
        Me.grpVScaleLbl5.Name = "grpVScaleLbl5"
        Me.grpVScaleLbl5.Size = New System.Drawing.Size(27, 13)
        Me.grpVScaleLbl5.TabIndex = 7
        Me.grpVScaleLbl5.Text = "FPS"
        '
        'grpVScaleLbl2
        '
        Me.grpVScaleLbl2.AutoSize = True
        Me.grpVScaleLbl2.Location = New System.Drawing.Point(98, 74)
        Me.grpVScaleLbl2.Name = "grpVScaleLbl2"
        Me.grpVScaleLbl2.Size = New System.Drawing.Size(13, 13)
        Me.grpVScaleLbl2.TabIndex = 4
        Me.grpVScaleLbl2.Text = "="
        '
        'grpVScaleLbl3
        '
        Me.grpVScaleLbl3.AutoSize = True
        Me.grpVScaleLbl3.Location = New System.Drawing.Point(125, 74)
        Me.grpVScaleLbl3.Name = "grpVScaleLbl3"
        Me.grpVScaleLbl3.Size = New System.Drawing.Size(53, 13)
        Me.grpVScaleLbl3.TabIndex = 5
        Me.grpVScaleLbl3.Text = "Max FPS:"
        '
        'grpVScaleLbl4
        '
        Me.grpVScaleLbl4.AutoSize = True
        Me.grpVScaleLbl4.Location = New System.Drawing.Point(79, 93)
        Me.grpVScaleLbl4.Name = "grpVScaleLbl4"
        Me.grpVScaleLbl4.Size = New System.Drawing.Size(32, 13)
        Me.grpVScaleLbl4.TabIndex = 3
        Me.grpVScaleLbl4.Text = "msec"
        '
        'grpVScaleLbl0
        '
        Me.grpVScaleLbl0.AutoSize = True
        Me.grpVScaleLbl0.Location = New System.Drawing.Point(17, 22)
        Me.grpVScaleLbl0.Name = "grpVScaleLbl0"
        Me.grpVScaleLbl0.Size = New System.Drawing.Size(141, 52)
        Me.grpVScaleLbl0.TabIndex = 0
        Me.grpVScaleLbl0.Text = "Drag mouse or type in boxes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "this is another line" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and this is a third o" & _
            "ne" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'grpVScaleLbl1
        '
        Me.grpVScaleLbl1.AutoSize = True
        Me.grpVScaleLbl1.Location = New System.Drawing.Point(17, 74)
        Me.grpVScaleLbl1.Name = "grpVScaleLbl1"
        Me.grpVScaleLbl1.Size = New System.Drawing.Size(56, 13)
        Me.grpVScaleLbl1.TabIndex = 1
        Me.grpVScaleLbl1.Text = "Max Time:"
        '
        'btnEnter
        '
        Me.btnEnter.Location = New System.Drawing.Point(12, 3)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(28, 23)
        Me.btnEnter.TabIndex = 1
        Me.btnEnter.Text = "-"
        Me.btnEnter.UseVisualStyleBackColor = True
        '
        'picTime
        '
        Me.picTime.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picTime.ContextMenuStrip = Me.ContextMenuStrip1
        Me.picTime.Location = New System.Drawing.Point(4, 1)
        Me.picTime.Margin = New System.Windows.Forms.Padding(0)
        Me.picTime.Name = "picTime"
        Me.picTime.Size = New System.Drawing.Size(613, 248)
        Me.picTime.TabIndex = 1
        Me.picTime.TabStop = False
        Me.picTime.Tag = "Time"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxItemSaveChart, Me.ctxItemCopyChart, Me.ctxItemSep1, Me.ctxItemStdV, Me.ctxItemStdH, Me.ToolStripSeparator5, Me.ctxItemOptions, Me.ctxItemTextNote})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(172, 170)
        '
        'ctxItemSaveChart
        '
        Me.ctxItemSaveChart.Name = "ctxItemSaveChart"
        Me.ctxItemSaveChart.Size = New System.Drawing.Size(171, 22)
        Me.ctxItemSaveChart.Text = "Save chart as..."
        '
        'ctxItemCopyChart
        '
        Me.ctxItemCopyChart.Name = "ctxItemCopyChart"
        Me.ctxItemCopyChart.Size = New System.Drawing.Size(171, 22)
        Me.ctxItemCopyChart.Text = "Copy Chart"
        '
        'ctxItemSep1
        '
        Me.ctxItemSep1.Name = "ctxItemSep1"
        Me.ctxItemSep1.Size = New System.Drawing.Size(168, 6)
        Me.ctxItemSep1.Visible = False
        '
        'ctxItemStdV
        '
        Me.ctxItemStdV.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxItemStdV_Max480, Me.ctxItemStdV_Max120, Me.ctxItemStdV_Min30, Me.ctxItemStdV_Min10})
        Me.ctxItemStdV.Name = "ctxItemStdV"
        Me.ctxItemStdV.Size = New System.Drawing.Size(171, 22)
        Me.ctxItemStdV.Text = "Standard V scales"
        Me.ctxItemStdV.Visible = False
        '
        'ctxItemStdV_Max480
        '
        Me.ctxItemStdV_Max480.Name = "ctxItemStdV_Max480"
        Me.ctxItemStdV_Max480.Size = New System.Drawing.Size(150, 22)
        Me.ctxItemStdV_Max480.Text = "Max 480 FPS "
        '
        'ctxItemStdV_Max120
        '
        Me.ctxItemStdV_Max120.Name = "ctxItemStdV_Max120"
        Me.ctxItemStdV_Max120.Size = New System.Drawing.Size(150, 22)
        Me.ctxItemStdV_Max120.Text = "Max 120 FPS"
        '
        'ctxItemStdV_Min30
        '
        Me.ctxItemStdV_Min30.Name = "ctxItemStdV_Min30"
        Me.ctxItemStdV_Min30.Size = New System.Drawing.Size(150, 22)
        Me.ctxItemStdV_Min30.Text = "Min 30 FPS"
        '
        'ctxItemStdV_Min10
        '
        Me.ctxItemStdV_Min10.Name = "ctxItemStdV_Min10"
        Me.ctxItemStdV_Min10.Size = New System.Drawing.Size(150, 22)
        Me.ctxItemStdV_Min10.Text = "Min 10 FPS"
        '
        'ctxItemStdH
        '
        Me.ctxItemStdH.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctxItemStdH_Long, Me.ctxItemStdH_Med, Me.ctxItemStdH_Short})
        Me.ctxItemStdH.Name = "ctxItemStdH"
        Me.ctxItemStdH.Size = New System.Drawing.Size(171, 22)
        Me.ctxItemStdH.Text = "Standard H scales"
        Me.ctxItemStdH.Visible = False
        '
        'ctxItemStdH_Long
        '
        Me.ctxItemStdH_Long.Name = "ctxItemStdH_Long"
        Me.ctxItemStdH_Long.Size = New System.Drawing.Size(200, 22)
        Me.ctxItemStdH_Long.Text = "Long duration (10 min.)"
        '
        'ctxItemStdH_Med
        '
        Me.ctxItemStdH_Med.Name = "ctxItemStdH_Med"
        Me.ctxItemStdH_Med.Size = New System.Drawing.Size(200, 22)
        Me.ctxItemStdH_Med.Text = "Med duration (1 min.)"
        '
        'ctxItemStdH_Short
        '
        Me.ctxItemStdH_Short.Name = "ctxItemStdH_Short"
        Me.ctxItemStdH_Short.Size = New System.Drawing.Size(200, 22)
        Me.ctxItemStdH_Short.Text = "Short duration (10 sec.)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(168, 6)
        '
        'ctxItemOptions
        '
        Me.ctxItemOptions.Name = "ctxItemOptions"
        Me.ctxItemOptions.Size = New System.Drawing.Size(171, 22)
        Me.ctxItemOptions.Text = "Preferences..."
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbbExploreBench2, Me.tbbSaveImage, Me.ToolStripSeparator4, Me.tbbCopyImage, Me.tbbVScale, Me.tbbHScale, Me.tbbCopyText, Me.tbSep4, Me.tbbOptions, Me.tbbTextNote, Me.tbSep3, Me.tbbUndo, Me.ToolStripSeparator3, Me.tbBlank1, Me.ToolStripSeparator2, Me.tbTime, Me.tbSep1, Me.tbFPS, Me.tbSep2, Me.tbRank, Me.ToolStripSeparator1, Me.ToolStripButton5, Me.tbbAbout})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(621, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 0
        '
        'tbbExploreBench2
        '
        Me.tbbExploreBench2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbbExploreItem1, Me.tbbExploreItem2, Me.tbbExploreSep1, Me.tbbExploreRecent1, Me.tbbExploreRecent2, Me.tbbExploreRecent3, Me.tbbExploreRecent4})
        Me.tbbExploreBench2.Image = CType(resources.GetObject("tbbExploreBench2.Image"), System.Drawing.Image)
        Me.tbbExploreBench2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbbExploreBench2.Name = "tbbExploreBench2"
        Me.tbbExploreBench2.Size = New System.Drawing.Size(28, 25)
        '
        'tbbExploreItem1
        '
        Me.tbbExploreItem1.Name = "tbbExploreItem1"
        Me.tbbExploreItem1.Size = New System.Drawing.Size(239, 22)
        Me.tbbExploreItem1.Text = "Open Fraps benchmark folder..."
        '
        'tbbExploreItem2
        '
        Me.tbbExploreItem2.Name = "tbbExploreItem2"
        Me.tbbExploreItem2.Size = New System.Drawing.Size(239, 22)
        Me.tbbExploreItem2.Text = "Browse for a folder..."
        '
        'tbbExploreSep1
        '
        Me.tbbExploreSep1.Name = "tbbExploreSep1"
        Me.tbbExploreSep1.Size = New System.Drawing.Size(236, 6)
        '
        'tbbExploreRecent1
        '
        Me.tbbExploreRecent1.Name = "tbbExploreRecent1"
        Me.tbbExploreRecent1.Size = New System.Drawing.Size(239, 22)
        Me.tbbExploreRecent1.Text = "(recent folder)"
        Me.tbbExploreRecent1.Visible = False
        '
        'tbbExploreRecent2
        '
        Me.tbbExploreRecent2.Name = "tbbExploreRecent2"
        Me.tbbExploreRecent2.Size = New System.Drawing.Size(239, 22)
        Me.tbbExploreRecent2.Text = "(recent folder)"
        Me.tbbExploreRecent2.Visible = False
        '
        'tbbExploreRecent3
        '
        Me.tbbExploreRecent3.Name = "tbbExploreRecent3"
        Me.tbbExploreRecent3.Size = New System.Drawing.Size(239, 22)
        Me.tbbExploreRecent3.Text = "(recent folder)"
        '
        'tbbExploreRecent4
        '
        Me.tbbExploreRecent4.Name = "tbbExploreRecent4"
        Me.tbbExploreRecent4.Size = New System.Drawing.Size(239, 22)
        Me.tbbExploreRecent4.Text = "(recent folder)"
        '
        'tbbSaveImage
        '
        Me.tbbSaveImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbSaveImage.Image = CType(resources.GetObject("tbbSaveImage.Image"), System.Drawing.Image)
        Me.tbbSaveImage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbbSaveImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbSaveImage.Name = "tbbSaveImage"
        Me.tbbSaveImage.Size = New System.Drawing.Size(23, 22)
        Me.tbbSaveImage.Text = "ToolStripButton1"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tbbCopyImage
        '
        Me.tbbCopyImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbCopyImage.Image = CType(resources.GetObject("tbbCopyImage.Image"), System.Drawing.Image)
        Me.tbbCopyImage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbbCopyImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbCopyImage.Name = "tbbCopyImage"
        Me.tbbCopyImage.Size = New System.Drawing.Size(23, 22)
        Me.tbbCopyImage.Text = "ToolStripButton2"
        '
        'tbbVScale
        '
        Me.tbbVScale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbVScale.Image = CType(resources.GetObject("tbbVScale.Image"), System.Drawing.Image)
        Me.tbbVScale.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbVScale.Name = "tbbVScale"
        Me.tbbVScale.Size = New System.Drawing.Size(23, 22)
        Me.tbbVScale.Text = "ToolStripButton1"
        '
        'tbbHScale
        '
        Me.tbbHScale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbHScale.Image = CType(resources.GetObject("tbbHScale.Image"), System.Drawing.Image)
        Me.tbbHScale.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbHScale.Name = "tbbHScale"
        Me.tbbHScale.Size = New System.Drawing.Size(23, 22)
        Me.tbbHScale.Text = "ToolStripButton1"
        '
        'tbbCopyText
        '
        Me.tbbCopyText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbCopyText.Image = CType(resources.GetObject("tbbCopyText.Image"), System.Drawing.Image)
        Me.tbbCopyText.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbbCopyText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbCopyText.Name = "tbbCopyText"
        Me.tbbCopyText.Size = New System.Drawing.Size(23, 22)
        Me.tbbCopyText.Text = "ToolStripButton3"
        Me.tbbCopyText.Visible = False
        '
        'tbSep4
        '
        Me.tbSep4.Name = "tbSep4"
        Me.tbSep4.Size = New System.Drawing.Size(6, 25)
        '
        'tbbOptions
        '
        Me.tbbOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbOptions.Image = CType(resources.GetObject("tbbOptions.Image"), System.Drawing.Image)
        Me.tbbOptions.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbbOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbOptions.Name = "tbbOptions"
        Me.tbbOptions.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.tbbOptions.Size = New System.Drawing.Size(26, 22)
        Me.tbbOptions.Text = "ToolStripButton6"
        '
        'tbbTextNote
        '
        Me.tbbTextNote.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbTextNote.Image = CType(resources.GetObject("tbbTextNote.Image"), System.Drawing.Image)
        Me.tbbTextNote.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbTextNote.Name = "tbbTextNote"
        Me.tbbTextNote.Size = New System.Drawing.Size(23, 22)
        Me.tbbTextNote.Text = "ToolStripButton1"
        '
        'tbSep3
        '
        Me.tbSep3.Name = "tbSep3"
        Me.tbSep3.Size = New System.Drawing.Size(6, 25)
        '
        'tbbUndo
        '
        Me.tbbUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbbUndo.Image = CType(resources.GetObject("tbbUndo.Image"), System.Drawing.Image)
        Me.tbbUndo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbbUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbUndo.Name = "tbbUndo"
        Me.tbbUndo.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.tbbUndo.Size = New System.Drawing.Size(26, 22)
        Me.tbbUndo.Text = "ToolStripButton5"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tbBlank1
        '
        Me.tbBlank1.AutoSize = False
        Me.tbBlank1.AutoToolTip = False
        Me.tbBlank1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.tbBlank1.Enabled = False
        Me.tbBlank1.Image = CType(resources.GetObject("tbBlank1.Image"), System.Drawing.Image)
        Me.tbBlank1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbBlank1.Name = "tbBlank1"
        Me.tbBlank1.Size = New System.Drawing.Size(40, 22)
        Me.tbBlank1.Text = "ToolStripButton4"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbTime
        '
        Me.tbTime.AutoSize = False
        Me.tbTime.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbTime.Enabled = False
        Me.tbTime.Image = CType(resources.GetObject("tbTime.Image"), System.Drawing.Image)
        Me.tbTime.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTime.Name = "tbTime"
        Me.tbTime.Size = New System.Drawing.Size(60, 22)
        Me.tbTime.Text = "Time"
        '
        'tbSep1
        '
        Me.tbSep1.Name = "tbSep1"
        Me.tbSep1.Size = New System.Drawing.Size(6, 25)
        '
        'tbFPS
        '
        Me.tbFPS.AutoSize = False
        Me.tbFPS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbFPS.Enabled = False
        Me.tbFPS.Image = CType(resources.GetObject("tbFPS.Image"), System.Drawing.Image)
        Me.tbFPS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFPS.Name = "tbFPS"
        Me.tbFPS.Size = New System.Drawing.Size(60, 22)
        Me.tbFPS.Text = "FPS"
        '
        'tbSep2
        '
        Me.tbSep2.Name = "tbSep2"
        Me.tbSep2.Size = New System.Drawing.Size(6, 25)
        '
        'tbRank
        '
        Me.tbRank.AutoSize = False
        Me.tbRank.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbRank.Enabled = False
        Me.tbRank.Image = CType(resources.GetObject("tbRank.Image"), System.Drawing.Image)
        Me.tbRank.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbRank.Name = "tbRank"
        Me.tbRank.Size = New System.Drawing.Size(60, 22)
        Me.tbRank.Text = "Rank"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.ToolStripButton5.Enabled = False
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Padding = New System.Windows.Forms.Padding(18, 0, 18, 0)
        Me.ToolStripButton5.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButton5.Text = "ToolStripButton5"
        '
        'tbbAbout
        '
        Me.tbbAbout.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbbAbout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbbAbout.Image = CType(resources.GetObject("tbbAbout.Image"), System.Drawing.Image)
        Me.tbbAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbAbout.Name = "tbbAbout"
        Me.tbbAbout.Size = New System.Drawing.Size(23, 22)
        Me.tbbAbout.Text = "..."
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "edit-cut-6#16.ico")
        Me.ImageList1.Images.SetKeyName(1, "edit-cut-6s#16.ico")
        Me.ImageList1.Images.SetKeyName(2, "edit-cut-6r#16.ico")
        Me.ImageList1.Images.SetKeyName(3, "measure-v-016.ico")
        Me.ImageList1.Images.SetKeyName(4, "measure-h#16.ico")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "measure-v-022.ico")
        Me.ImageList2.Images.SetKeyName(1, "measure-h#22.ico")
        '
        'ctxItemTextNote
        '
        Me.ctxItemTextNote.Name = "ctxItemTextNote"
        Me.ctxItemTextNote.Size = New System.Drawing.Size(171, 22)
        Me.ctxItemTextNote.Text = "Text note..."
        '
        '_frm_BenchViewer
        '
        Me.AcceptButton = Me.btnEnter
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(621, 318)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "_frm_BenchViewer"
        Me.Text = "Frafs Bench Viewer"
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.grpHScale.ResumeLayout(False)
        Me.grpHScale.PerformLayout()
        Me.grpVScale.ResumeLayout(False)
        Me.grpVScale.PerformLayout()
        CType(Me.picTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
