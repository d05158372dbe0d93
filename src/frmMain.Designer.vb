<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditCopyAsImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditCopyAsSVG = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditAutoFit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditDeleteAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnToolSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnToolRect = New System.Windows.Forms.ToolStripButton()
        Me.btnToolEllipse = New System.Windows.Forms.ToolStripButton()
        Me.btnToolLine = New System.Windows.Forms.ToolStripButton()
        Me.btnToolString = New System.Windows.Forms.ToolStripButton()
        Me.btnToolPath = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBringToFront = New System.Windows.Forms.ToolStripButton()
        Me.btnBringToBack = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.新規作成NToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.btnOpen = New System.Windows.Forms.ToolStripButton()
        Me.印刷PToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCut = New System.Windows.Forms.ToolStripButton()
        Me.btnCopy = New System.Windows.Forms.ToolStripButton()
        Me.btnPaste = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ヘルプLToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.btnDebugMode = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblLocation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lstUnits = New ImagingProto.UnitListBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.debugPanel = New System.Windows.Forms.Panel()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.ヘルプHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpVersionInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.mnuEdit, Me.ヘルプHToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1220, 26)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpen, Me.ToolStripSeparator4, Me.mnuFileSaveAs})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        Me.ファイルFToolStripMenuItem.Size = New System.Drawing.Size(85, 22)
        Me.ファイルFToolStripMenuItem.Text = "ファイル(&F)"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(202, 22)
        Me.mnuFileOpen.Text = "開く(&O)..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(199, 6)
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Name = "mnuFileSaveAs"
        Me.mnuFileSaveAs.Size = New System.Drawing.Size(202, 22)
        Me.mnuFileSaveAs.Text = "名前を付けて保存(&A)..."
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditCopy, Me.mnuEditCopyAsImage, Me.mnuEditCopyAsSVG, Me.mnuEditPaste, Me.ToolStripSeparator2, Me.mnuEditAutoFit, Me.ToolStripSeparator3, Me.mnuEditDeleteAll})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(61, 22)
        Me.mnuEdit.Text = "編集(&E)"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Name = "mnuEditCopy"
        Me.mnuEditCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuEditCopy.Size = New System.Drawing.Size(253, 22)
        Me.mnuEditCopy.Text = "コピー(&C)"
        '
        'mnuEditCopyAsImage
        '
        Me.mnuEditCopyAsImage.Name = "mnuEditCopyAsImage"
        Me.mnuEditCopyAsImage.Size = New System.Drawing.Size(253, 22)
        Me.mnuEditCopyAsImage.Text = "画像としてコピー"
        '
        'mnuEditCopyAsSVG
        '
        Me.mnuEditCopyAsSVG.Name = "mnuEditCopyAsSVG"
        Me.mnuEditCopyAsSVG.Size = New System.Drawing.Size(253, 22)
        Me.mnuEditCopyAsSVG.Text = "SVGとしてコピー(Preview機能)"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Name = "mnuEditPaste"
        Me.mnuEditPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuEditPaste.Size = New System.Drawing.Size(253, 22)
        Me.mnuEditPaste.Text = "貼り付け(&P)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(250, 6)
        '
        'mnuEditAutoFit
        '
        Me.mnuEditAutoFit.Name = "mnuEditAutoFit"
        Me.mnuEditAutoFit.Size = New System.Drawing.Size(253, 22)
        Me.mnuEditAutoFit.Text = "編集領域サイズの自動調整"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(250, 6)
        '
        'mnuEditDeleteAll
        '
        Me.mnuEditDeleteAll.Name = "mnuEditDeleteAll"
        Me.mnuEditDeleteAll.Size = New System.Drawing.Size(253, 22)
        Me.mnuEditDeleteAll.Text = "すべて削除"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnToolSave, Me.ToolStripSeparator7, Me.btnToolRect, Me.btnToolEllipse, Me.btnToolLine, Me.btnToolString, Me.btnToolPath, Me.ToolStripSeparator1, Me.btnBringToFront, Me.btnBringToBack, Me.ToolStripSeparator6, Me.新規作成NToolStripButton, Me.btnOpen, Me.印刷PToolStripButton, Me.toolStripSeparator, Me.btnCut, Me.btnCopy, Me.btnPaste, Me.toolStripSeparator5, Me.ヘルプLToolStripButton, Me.btnDebugMode})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 26)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1220, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnToolSave
        '
        Me.btnToolSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnToolSave.Image = CType(resources.GetObject("btnToolSave.Image"), System.Drawing.Image)
        Me.btnToolSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnToolSave.Name = "btnToolSave"
        Me.btnToolSave.Size = New System.Drawing.Size(23, 22)
        Me.btnToolSave.Text = "クイックセーブ"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'btnToolRect
        '
        Me.btnToolRect.CheckOnClick = True
        Me.btnToolRect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnToolRect.Image = CType(resources.GetObject("btnToolRect.Image"), System.Drawing.Image)
        Me.btnToolRect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnToolRect.Name = "btnToolRect"
        Me.btnToolRect.Size = New System.Drawing.Size(24, 22)
        Me.btnToolRect.Text = "□"
        '
        'btnToolEllipse
        '
        Me.btnToolEllipse.CheckOnClick = True
        Me.btnToolEllipse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnToolEllipse.Image = CType(resources.GetObject("btnToolEllipse.Image"), System.Drawing.Image)
        Me.btnToolEllipse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnToolEllipse.Name = "btnToolEllipse"
        Me.btnToolEllipse.Size = New System.Drawing.Size(24, 22)
        Me.btnToolEllipse.Text = "○"
        '
        'btnToolLine
        '
        Me.btnToolLine.CheckOnClick = True
        Me.btnToolLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnToolLine.Image = CType(resources.GetObject("btnToolLine.Image"), System.Drawing.Image)
        Me.btnToolLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnToolLine.Name = "btnToolLine"
        Me.btnToolLine.Size = New System.Drawing.Size(24, 22)
        Me.btnToolLine.Text = "＼"
        '
        'btnToolString
        '
        Me.btnToolString.CheckOnClick = True
        Me.btnToolString.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnToolString.Image = CType(resources.GetObject("btnToolString.Image"), System.Drawing.Image)
        Me.btnToolString.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnToolString.Name = "btnToolString"
        Me.btnToolString.Size = New System.Drawing.Size(24, 22)
        Me.btnToolString.Text = "あ"
        '
        'btnToolPath
        '
        Me.btnToolPath.CheckOnClick = True
        Me.btnToolPath.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnToolPath.Image = CType(resources.GetObject("btnToolPath.Image"), System.Drawing.Image)
        Me.btnToolPath.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnToolPath.Name = "btnToolPath"
        Me.btnToolPath.Size = New System.Drawing.Size(24, 22)
        Me.btnToolPath.Text = "←"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnBringToFront
        '
        Me.btnBringToFront.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBringToFront.Enabled = False
        Me.btnBringToFront.Image = CType(resources.GetObject("btnBringToFront.Image"), System.Drawing.Image)
        Me.btnBringToFront.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBringToFront.Name = "btnBringToFront"
        Me.btnBringToFront.Size = New System.Drawing.Size(23, 22)
        Me.btnBringToFront.Text = "選択した図形を最前面に移動します。"
        '
        'btnBringToBack
        '
        Me.btnBringToBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBringToBack.Enabled = False
        Me.btnBringToBack.Image = CType(resources.GetObject("btnBringToBack.Image"), System.Drawing.Image)
        Me.btnBringToBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBringToBack.Name = "btnBringToBack"
        Me.btnBringToBack.Size = New System.Drawing.Size(23, 22)
        Me.btnBringToBack.Text = "選択した図形を最背面に移動します。"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        '新規作成NToolStripButton
        '
        Me.新規作成NToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.新規作成NToolStripButton.Image = CType(resources.GetObject("新規作成NToolStripButton.Image"), System.Drawing.Image)
        Me.新規作成NToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.新規作成NToolStripButton.Name = "新規作成NToolStripButton"
        Me.新規作成NToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.新規作成NToolStripButton.Text = "新規作成(&N)"
        '
        'btnOpen
        '
        Me.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOpen.Image = CType(resources.GetObject("btnOpen.Image"), System.Drawing.Image)
        Me.btnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(23, 22)
        Me.btnOpen.Text = "開く(&O)"
        '
        '印刷PToolStripButton
        '
        Me.印刷PToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.印刷PToolStripButton.Image = CType(resources.GetObject("印刷PToolStripButton.Image"), System.Drawing.Image)
        Me.印刷PToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.印刷PToolStripButton.Name = "印刷PToolStripButton"
        Me.印刷PToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.印刷PToolStripButton.Text = "印刷(&P)"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'btnCut
        '
        Me.btnCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCut.Image = CType(resources.GetObject("btnCut.Image"), System.Drawing.Image)
        Me.btnCut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCut.Name = "btnCut"
        Me.btnCut.Size = New System.Drawing.Size(23, 22)
        Me.btnCut.Text = "切り取り(&U)"
        '
        'btnCopy
        '
        Me.btnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(23, 22)
        Me.btnCopy.Text = "コピー(&C)"
        '
        'btnPaste
        '
        Me.btnPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPaste.Image = CType(resources.GetObject("btnPaste.Image"), System.Drawing.Image)
        Me.btnPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Size = New System.Drawing.Size(23, 22)
        Me.btnPaste.Text = "貼り付け(&P)"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ヘルプLToolStripButton
        '
        Me.ヘルプLToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ヘルプLToolStripButton.Image = CType(resources.GetObject("ヘルプLToolStripButton.Image"), System.Drawing.Image)
        Me.ヘルプLToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ヘルプLToolStripButton.Name = "ヘルプLToolStripButton"
        Me.ヘルプLToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ヘルプLToolStripButton.Text = "ヘルプ(&L)"
        '
        'btnDebugMode
        '
        Me.btnDebugMode.CheckOnClick = True
        Me.btnDebugMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDebugMode.Image = CType(resources.GetObject("btnDebugMode.Image"), System.Drawing.Image)
        Me.btnDebugMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDebugMode.Name = "btnDebugMode"
        Me.btnDebugMode.Size = New System.Drawing.Size(23, 22)
        Me.btnDebugMode.Text = "DebugMode"
        Me.btnDebugMode.ToolTipText = "デバッグモード"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblLocation, Me.lblSize})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 757)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1220, 23)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblLocation
        '
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(37, 18)
        Me.lblLocation.Text = "位置:"
        '
        'lblSize
        '
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(49, 18)
        Me.lblSize.Text = "サイズ:"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 51)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtOutput)
        Me.SplitContainer1.Size = New System.Drawing.Size(1220, 706)
        Me.SplitContainer1.SplitterDistance = 579
        Me.SplitContainer1.TabIndex = 3
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(1220, 579)
        Me.SplitContainer2.SplitterDistance = 144
        Me.SplitContainer2.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(144, 579)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lstUnits)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(136, 553)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "図形"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lstUnits
        '
        Me.lstUnits.Designer = Nothing
        Me.lstUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstUnits.FormattingEnabled = True
        Me.lstUnits.ItemHeight = 12
        Me.lstUnits.Location = New System.Drawing.Point(3, 3)
        Me.lstUnits.Name = "lstUnits"
        Me.lstUnits.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstUnits.Size = New System.Drawing.Size(130, 547)
        Me.lstUnits.SuppressEvent = False
        Me.lstUnits.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.debugPanel)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(136, 553)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "デバッグ"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'debugPanel
        '
        Me.debugPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.debugPanel.Location = New System.Drawing.Point(3, 3)
        Me.debugPanel.Name = "debugPanel"
        Me.debugPanel.Size = New System.Drawing.Size(130, 547)
        Me.debugPanel.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.mainPanel)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.SplitContainer3.Size = New System.Drawing.Size(1072, 579)
        Me.SplitContainer3.SplitterDistance = 762
        Me.SplitContainer3.TabIndex = 0
        '
        'mainPanel
        '
        Me.mainPanel.BackColor = System.Drawing.Color.White
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Location = New System.Drawing.Point(0, 0)
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Size = New System.Drawing.Size(762, 579)
        Me.mainPanel.TabIndex = 0
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(306, 579)
        Me.PropertyGrid1.TabIndex = 0
        '
        'txtOutput
        '
        Me.txtOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOutput.Location = New System.Drawing.Point(0, 0)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ReadOnly = True
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOutput.Size = New System.Drawing.Size(1220, 123)
        Me.txtOutput.TabIndex = 0
        '
        'ヘルプHToolStripMenuItem
        '
        Me.ヘルプHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpVersionInfo})
        Me.ヘルプHToolStripMenuItem.Name = "ヘルプHToolStripMenuItem"
        Me.ヘルプHToolStripMenuItem.Size = New System.Drawing.Size(75, 22)
        Me.ヘルプHToolStripMenuItem.Text = "ヘルプ(&H)"
        '
        'mnuHelpVersionInfo
        '
        Me.mnuHelpVersionInfo.Name = "mnuHelpVersionInfo"
        Me.mnuHelpVersionInfo.Size = New System.Drawing.Size(180, 22)
        Me.mnuHelpVersionInfo.Text = "バージョン情報..."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1220, 780)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "Web Image Generator"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents mainPanel As System.Windows.Forms.Panel
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents debugPanel As System.Windows.Forms.Panel
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditDeleteAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnToolRect As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnToolEllipse As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnToolLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnBringToFront As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuEditPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditAutoFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblLocation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lstUnits As ImagingProto.UnitListBox
    Friend WithEvents mnuEditCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditCopyAsImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnToolSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 新規作成NToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents 印刷PToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ヘルプLToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBringToBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDebugMode As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnToolPath As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnToolString As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuEditCopyAsSVG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpVersionInfo As System.Windows.Forms.ToolStripMenuItem

End Class
