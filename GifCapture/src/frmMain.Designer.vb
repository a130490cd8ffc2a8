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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnStart = New System.Windows.Forms.Button()
        Me.tmrDraw = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.新規作成NToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_FileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.上書き保存SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.印刷PToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.印刷プレビューVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.objToolStripMenuItem_Shutdown = New System.Windows.Forms.ToolStripMenuItem()
        Me.編集EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.切り取りTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.objToolStripMenuItem_SelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ツールTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.カスタマイズCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.objMenuTransTime_Option = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.objMenuTransTime_GifConv = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_KeyAssignHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_Usermanual = New System.Windows.Forms.ToolStripMenuItem()
        Me.インデックスIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.検索SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.objToolStripMenuItem_InputLicenceCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_LicenseDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripMenuItem_Version = New System.Windows.Forms.ToolStripMenuItem()
        Me.objToolStripComboxZoom = New System.Windows.Forms.ToolStripComboBox()
        Me.btnCopySelect = New System.Windows.Forms.Button()
        Me.lblMsg1 = New System.Windows.Forms.Label()
        Me.lblMsg2 = New System.Windows.Forms.Label()
        Me.lblMsg3 = New System.Windows.Forms.Label()
        Me.lblMsg4 = New System.Windows.Forms.Label()
        Me.lblMsg5 = New System.Windows.Forms.Label()
        Me.objNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.objNotifyContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.objNotifyContextMenuStrip_ConvGif = New System.Windows.Forms.ToolStripMenuItem()
        Me.objNotifyContextMenuStrip_OpenForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.objNotifyContextMenuStrip_Close = New System.Windows.Forms.ToolStripMenuItem()
        Me.objOpenFileDialog_OpenImage = New System.Windows.Forms.OpenFileDialog()
        Me.btnPasteFromClipbord = New System.Windows.Forms.Button()
        Me.btnMinimaize = New System.Windows.Forms.Button()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.lblMsg6 = New System.Windows.Forms.Label()
        Me.objSaveFileDialog_SaveAsImage = New System.Windows.Forms.SaveFileDialog()
        Me.chkSelectBoxVisible = New System.Windows.Forms.CheckBox()
        Me.btnEffectMosic = New System.Windows.Forms.Button()
        Me.btnMemorySelectRange = New System.Windows.Forms.Button()
        Me.btnCallSelectRange = New System.Windows.Forms.Button()
        Me.btnCallSelectRangeDetail = New System.Windows.Forms.Button()
        Me._CaptureImageCanvas = New GifCapture.CCaptureImageCanvas()
        Me.MenuStrip1.SuspendLayout()
        Me.objNotifyContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStart.Location = New System.Drawing.Point(659, 432)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(111, 24)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "キャプチャ開始"
        Me.btnStart.UseVisualStyleBackColor = True
        Me.btnStart.Visible = False
        '
        'tmrDraw
        '
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.編集EToolStripMenuItem, Me.ツールTToolStripMenuItem, Me.ToolStripMenuItem1, Me.ヘルプHToolStripMenuItem, Me.objToolStripComboxZoom})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1055, 30)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新規作成NToolStripMenuItem, Me.objToolStripMenuItem_FileOpen, Me.toolStripSeparator, Me.上書き保存SToolStripMenuItem, Me.objToolStripMenuItem_SaveAs, Me.toolStripSeparator1, Me.印刷PToolStripMenuItem, Me.印刷プレビューVToolStripMenuItem, Me.toolStripSeparator2, Me.objToolStripMenuItem_Shutdown})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        Me.ファイルFToolStripMenuItem.Size = New System.Drawing.Size(85, 26)
        Me.ファイルFToolStripMenuItem.Text = "ファイル(&F)"
        '
        '新規作成NToolStripMenuItem
        '
        Me.新規作成NToolStripMenuItem.Image = CType(resources.GetObject("新規作成NToolStripMenuItem.Image"), System.Drawing.Image)
        Me.新規作成NToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.新規作成NToolStripMenuItem.Name = "新規作成NToolStripMenuItem"
        Me.新規作成NToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.新規作成NToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.新規作成NToolStripMenuItem.Text = "新規作成(&N)"
        Me.新規作成NToolStripMenuItem.Visible = False
        '
        'objToolStripMenuItem_FileOpen
        '
        Me.objToolStripMenuItem_FileOpen.Image = CType(resources.GetObject("objToolStripMenuItem_FileOpen.Image"), System.Drawing.Image)
        Me.objToolStripMenuItem_FileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.objToolStripMenuItem_FileOpen.Name = "objToolStripMenuItem_FileOpen"
        Me.objToolStripMenuItem_FileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.objToolStripMenuItem_FileOpen.Size = New System.Drawing.Size(226, 22)
        Me.objToolStripMenuItem_FileOpen.Text = "開く(&O)"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(223, 6)
        Me.toolStripSeparator.Visible = False
        '
        '上書き保存SToolStripMenuItem
        '
        Me.上書き保存SToolStripMenuItem.Image = CType(resources.GetObject("上書き保存SToolStripMenuItem.Image"), System.Drawing.Image)
        Me.上書き保存SToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.上書き保存SToolStripMenuItem.Name = "上書き保存SToolStripMenuItem"
        Me.上書き保存SToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.上書き保存SToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.上書き保存SToolStripMenuItem.Text = "上書き保存(&S)"
        Me.上書き保存SToolStripMenuItem.Visible = False
        '
        'objToolStripMenuItem_SaveAs
        '
        Me.objToolStripMenuItem_SaveAs.Name = "objToolStripMenuItem_SaveAs"
        Me.objToolStripMenuItem_SaveAs.Size = New System.Drawing.Size(226, 22)
        Me.objToolStripMenuItem_SaveAs.Text = "名前を付けて保存(&A)"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(223, 6)
        Me.toolStripSeparator1.Visible = False
        '
        '印刷PToolStripMenuItem
        '
        Me.印刷PToolStripMenuItem.Image = CType(resources.GetObject("印刷PToolStripMenuItem.Image"), System.Drawing.Image)
        Me.印刷PToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.印刷PToolStripMenuItem.Name = "印刷PToolStripMenuItem"
        Me.印刷PToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.印刷PToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.印刷PToolStripMenuItem.Text = "印刷(&P)"
        Me.印刷PToolStripMenuItem.Visible = False
        '
        '印刷プレビューVToolStripMenuItem
        '
        Me.印刷プレビューVToolStripMenuItem.Image = CType(resources.GetObject("印刷プレビューVToolStripMenuItem.Image"), System.Drawing.Image)
        Me.印刷プレビューVToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.印刷プレビューVToolStripMenuItem.Name = "印刷プレビューVToolStripMenuItem"
        Me.印刷プレビューVToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.印刷プレビューVToolStripMenuItem.Text = "印刷プレビュー(&V)"
        Me.印刷プレビューVToolStripMenuItem.Visible = False
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(223, 6)
        Me.toolStripSeparator2.Visible = False
        '
        'objToolStripMenuItem_Shutdown
        '
        Me.objToolStripMenuItem_Shutdown.Name = "objToolStripMenuItem_Shutdown"
        Me.objToolStripMenuItem_Shutdown.Size = New System.Drawing.Size(226, 22)
        Me.objToolStripMenuItem_Shutdown.Text = "アプリケーションの終了(&X)"
        '
        '編集EToolStripMenuItem
        '
        Me.編集EToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objToolStripMenuItem_Undo, Me.objToolStripMenuItem_Redo, Me.toolStripSeparator3, Me.切り取りTToolStripMenuItem, Me.objToolStripMenuItem_Copy, Me.objToolStripMenuItem_Paste, Me.toolStripSeparator4, Me.objToolStripMenuItem_SelectAll})
        Me.編集EToolStripMenuItem.Name = "編集EToolStripMenuItem"
        Me.編集EToolStripMenuItem.Size = New System.Drawing.Size(61, 26)
        Me.編集EToolStripMenuItem.Text = "編集(&E)"
        '
        'objToolStripMenuItem_Undo
        '
        Me.objToolStripMenuItem_Undo.Name = "objToolStripMenuItem_Undo"
        Me.objToolStripMenuItem_Undo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.objToolStripMenuItem_Undo.Size = New System.Drawing.Size(201, 22)
        Me.objToolStripMenuItem_Undo.Text = "元に戻す(&U)"
        '
        'objToolStripMenuItem_Redo
        '
        Me.objToolStripMenuItem_Redo.Name = "objToolStripMenuItem_Redo"
        Me.objToolStripMenuItem_Redo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.objToolStripMenuItem_Redo.Size = New System.Drawing.Size(201, 22)
        Me.objToolStripMenuItem_Redo.Text = "やり直し(&R)"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(198, 6)
        Me.toolStripSeparator3.Visible = False
        '
        '切り取りTToolStripMenuItem
        '
        Me.切り取りTToolStripMenuItem.Image = CType(resources.GetObject("切り取りTToolStripMenuItem.Image"), System.Drawing.Image)
        Me.切り取りTToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.切り取りTToolStripMenuItem.Name = "切り取りTToolStripMenuItem"
        Me.切り取りTToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.切り取りTToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.切り取りTToolStripMenuItem.Text = "切り取り(&T)"
        Me.切り取りTToolStripMenuItem.Visible = False
        '
        'objToolStripMenuItem_Copy
        '
        Me.objToolStripMenuItem_Copy.Image = CType(resources.GetObject("objToolStripMenuItem_Copy.Image"), System.Drawing.Image)
        Me.objToolStripMenuItem_Copy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.objToolStripMenuItem_Copy.Name = "objToolStripMenuItem_Copy"
        Me.objToolStripMenuItem_Copy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.objToolStripMenuItem_Copy.Size = New System.Drawing.Size(201, 22)
        Me.objToolStripMenuItem_Copy.Text = "コピー(&C)"
        '
        'objToolStripMenuItem_Paste
        '
        Me.objToolStripMenuItem_Paste.Image = CType(resources.GetObject("objToolStripMenuItem_Paste.Image"), System.Drawing.Image)
        Me.objToolStripMenuItem_Paste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.objToolStripMenuItem_Paste.Name = "objToolStripMenuItem_Paste"
        Me.objToolStripMenuItem_Paste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.objToolStripMenuItem_Paste.Size = New System.Drawing.Size(201, 22)
        Me.objToolStripMenuItem_Paste.Text = "貼り付け(&P)"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        Me.toolStripSeparator4.Size = New System.Drawing.Size(198, 6)
        Me.toolStripSeparator4.Visible = False
        '
        'objToolStripMenuItem_SelectAll
        '
        Me.objToolStripMenuItem_SelectAll.Name = "objToolStripMenuItem_SelectAll"
        Me.objToolStripMenuItem_SelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.objToolStripMenuItem_SelectAll.Size = New System.Drawing.Size(201, 22)
        Me.objToolStripMenuItem_SelectAll.Text = "すべて選択(&A)"
        '
        'ツールTToolStripMenuItem
        '
        Me.ツールTToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.カスタマイズCToolStripMenuItem, Me.objMenuTransTime_Option})
        Me.ツールTToolStripMenuItem.Name = "ツールTToolStripMenuItem"
        Me.ツールTToolStripMenuItem.Size = New System.Drawing.Size(74, 26)
        Me.ツールTToolStripMenuItem.Text = "ツール(&T)"
        '
        'カスタマイズCToolStripMenuItem
        '
        Me.カスタマイズCToolStripMenuItem.Name = "カスタマイズCToolStripMenuItem"
        Me.カスタマイズCToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.カスタマイズCToolStripMenuItem.Text = "カスタマイズ(&C)"
        Me.カスタマイズCToolStripMenuItem.Visible = False
        '
        'objMenuTransTime_Option
        '
        Me.objMenuTransTime_Option.Name = "objMenuTransTime_Option"
        Me.objMenuTransTime_Option.Size = New System.Drawing.Size(166, 22)
        Me.objMenuTransTime_Option.Text = "オプション(&O)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objMenuTransTime_GifConv})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(59, 26)
        Me.ToolStripMenuItem1.Text = "画質(&I)"
        '
        'objMenuTransTime_GifConv
        '
        Me.objMenuTransTime_GifConv.Checked = True
        Me.objMenuTransTime_GifConv.CheckOnClick = True
        Me.objMenuTransTime_GifConv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.objMenuTransTime_GifConv.Name = "objMenuTransTime_GifConv"
        Me.objMenuTransTime_GifConv.Size = New System.Drawing.Size(145, 22)
        Me.objMenuTransTime_GifConv.Text = "GIF変換する"
        '
        'ヘルプHToolStripMenuItem
        '
        Me.ヘルプHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objToolStripMenuItem_KeyAssignHelp, Me.objToolStripMenuItem_Usermanual, Me.インデックスIToolStripMenuItem, Me.検索SToolStripMenuItem, Me.toolStripSeparator5, Me.objToolStripMenuItem_InputLicenceCode, Me.objToolStripMenuItem_LicenseDoc, Me.objToolStripMenuItem_Version})
        Me.ヘルプHToolStripMenuItem.Name = "ヘルプHToolStripMenuItem"
        Me.ヘルプHToolStripMenuItem.Size = New System.Drawing.Size(75, 26)
        Me.ヘルプHToolStripMenuItem.Text = "ヘルプ(&H)"
        '
        'objToolStripMenuItem_KeyAssignHelp
        '
        Me.objToolStripMenuItem_KeyAssignHelp.Name = "objToolStripMenuItem_KeyAssignHelp"
        Me.objToolStripMenuItem_KeyAssignHelp.Size = New System.Drawing.Size(208, 22)
        Me.objToolStripMenuItem_KeyAssignHelp.Text = "キー操作"
        '
        'objToolStripMenuItem_Usermanual
        '
        Me.objToolStripMenuItem_Usermanual.Name = "objToolStripMenuItem_Usermanual"
        Me.objToolStripMenuItem_Usermanual.Size = New System.Drawing.Size(208, 22)
        Me.objToolStripMenuItem_Usermanual.Text = "取扱説明書の表示(PDF)"
        '
        'インデックスIToolStripMenuItem
        '
        Me.インデックスIToolStripMenuItem.Name = "インデックスIToolStripMenuItem"
        Me.インデックスIToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.インデックスIToolStripMenuItem.Text = "インデックス(&I)"
        Me.インデックスIToolStripMenuItem.Visible = False
        '
        '検索SToolStripMenuItem
        '
        Me.検索SToolStripMenuItem.Name = "検索SToolStripMenuItem"
        Me.検索SToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.検索SToolStripMenuItem.Text = "検索(&S)"
        Me.検索SToolStripMenuItem.Visible = False
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(205, 6)
        '
        'objToolStripMenuItem_InputLicenceCode
        '
        Me.objToolStripMenuItem_InputLicenceCode.Name = "objToolStripMenuItem_InputLicenceCode"
        Me.objToolStripMenuItem_InputLicenceCode.Size = New System.Drawing.Size(208, 22)
        Me.objToolStripMenuItem_InputLicenceCode.Text = "ライセンスキーの入力"
        '
        'objToolStripMenuItem_LicenseDoc
        '
        Me.objToolStripMenuItem_LicenseDoc.Name = "objToolStripMenuItem_LicenseDoc"
        Me.objToolStripMenuItem_LicenseDoc.Size = New System.Drawing.Size(208, 22)
        Me.objToolStripMenuItem_LicenseDoc.Text = "使用許諾条件書表示"
        '
        'objToolStripMenuItem_Version
        '
        Me.objToolStripMenuItem_Version.Name = "objToolStripMenuItem_Version"
        Me.objToolStripMenuItem_Version.Size = New System.Drawing.Size(208, 22)
        Me.objToolStripMenuItem_Version.Text = "バージョン情報(&A)..."
        '
        'objToolStripComboxZoom
        '
        Me.objToolStripComboxZoom.Name = "objToolStripComboxZoom"
        Me.objToolStripComboxZoom.Size = New System.Drawing.Size(121, 26)
        Me.objToolStripComboxZoom.Text = "100%"
        '
        'btnCopySelect
        '
        Me.btnCopySelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopySelect.Image = CType(resources.GetObject("btnCopySelect.Image"), System.Drawing.Image)
        Me.btnCopySelect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopySelect.Location = New System.Drawing.Point(63, 432)
        Me.btnCopySelect.Name = "btnCopySelect"
        Me.btnCopySelect.Size = New System.Drawing.Size(74, 38)
        Me.btnCopySelect.TabIndex = 8
        Me.btnCopySelect.Text = "コピー" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Ctrl+C)"
        Me.btnCopySelect.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCopySelect.UseVisualStyleBackColor = True
        '
        'lblMsg1
        '
        Me.lblMsg1.AutoSize = True
        Me.lblMsg1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg1.Location = New System.Drawing.Point(21, 50)
        Me.lblMsg1.Name = "lblMsg1"
        Me.lblMsg1.Size = New System.Drawing.Size(47, 12)
        Me.lblMsg1.TabIndex = 9
        Me.lblMsg1.Text = "lblMsg1"
        Me.lblMsg1.Visible = False
        '
        'lblMsg2
        '
        Me.lblMsg2.AutoSize = True
        Me.lblMsg2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg2.Location = New System.Drawing.Point(21, 62)
        Me.lblMsg2.Name = "lblMsg2"
        Me.lblMsg2.Size = New System.Drawing.Size(47, 12)
        Me.lblMsg2.TabIndex = 9
        Me.lblMsg2.Text = "lblMsg2"
        Me.lblMsg2.Visible = False
        '
        'lblMsg3
        '
        Me.lblMsg3.AutoSize = True
        Me.lblMsg3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg3.Location = New System.Drawing.Point(21, 74)
        Me.lblMsg3.Name = "lblMsg3"
        Me.lblMsg3.Size = New System.Drawing.Size(47, 12)
        Me.lblMsg3.TabIndex = 9
        Me.lblMsg3.Text = "lblMsg3"
        Me.lblMsg3.Visible = False
        '
        'lblMsg4
        '
        Me.lblMsg4.AutoSize = True
        Me.lblMsg4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg4.Location = New System.Drawing.Point(21, 86)
        Me.lblMsg4.Name = "lblMsg4"
        Me.lblMsg4.Size = New System.Drawing.Size(47, 12)
        Me.lblMsg4.TabIndex = 9
        Me.lblMsg4.Text = "lblMsg4"
        Me.lblMsg4.Visible = False
        '
        'lblMsg5
        '
        Me.lblMsg5.AutoSize = True
        Me.lblMsg5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg5.Location = New System.Drawing.Point(21, 98)
        Me.lblMsg5.Name = "lblMsg5"
        Me.lblMsg5.Size = New System.Drawing.Size(47, 12)
        Me.lblMsg5.TabIndex = 9
        Me.lblMsg5.Text = "lblMsg5"
        Me.lblMsg5.Visible = False
        '
        'objNotifyIcon
        '
        Me.objNotifyIcon.ContextMenuStrip = Me.objNotifyContextMenuStrip
        Me.objNotifyIcon.Icon = CType(resources.GetObject("objNotifyIcon.Icon"), System.Drawing.Icon)
        Me.objNotifyIcon.Text = "GifCapture"
        Me.objNotifyIcon.Visible = True
        '
        'objNotifyContextMenuStrip
        '
        Me.objNotifyContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objNotifyContextMenuStrip_ConvGif, Me.objNotifyContextMenuStrip_OpenForm, Me.objNotifyContextMenuStrip_Close})
        Me.objNotifyContextMenuStrip.Name = "objNotifyContextMenuStrip"
        Me.objNotifyContextMenuStrip.Size = New System.Drawing.Size(161, 70)
        '
        'objNotifyContextMenuStrip_ConvGif
        '
        Me.objNotifyContextMenuStrip_ConvGif.Checked = True
        Me.objNotifyContextMenuStrip_ConvGif.CheckOnClick = True
        Me.objNotifyContextMenuStrip_ConvGif.CheckState = System.Windows.Forms.CheckState.Checked
        Me.objNotifyContextMenuStrip_ConvGif.Name = "objNotifyContextMenuStrip_ConvGif"
        Me.objNotifyContextMenuStrip_ConvGif.Size = New System.Drawing.Size(160, 22)
        Me.objNotifyContextMenuStrip_ConvGif.Text = "GIF変換する"
        '
        'objNotifyContextMenuStrip_OpenForm
        '
        Me.objNotifyContextMenuStrip_OpenForm.Name = "objNotifyContextMenuStrip_OpenForm"
        Me.objNotifyContextMenuStrip_OpenForm.Size = New System.Drawing.Size(160, 22)
        Me.objNotifyContextMenuStrip_OpenForm.Text = "編集画面を開く"
        '
        'objNotifyContextMenuStrip_Close
        '
        Me.objNotifyContextMenuStrip_Close.Name = "objNotifyContextMenuStrip_Close"
        Me.objNotifyContextMenuStrip_Close.Size = New System.Drawing.Size(160, 22)
        Me.objNotifyContextMenuStrip_Close.Text = "終了"
        '
        'objOpenFileDialog_OpenImage
        '
        Me.objOpenFileDialog_OpenImage.DefaultExt = "bmp"
        Me.objOpenFileDialog_OpenImage.Filter = "ビットマップファイル|*.bmp|JPEG|*.jpeg;*.jpg|GIF|*.gif|PNG|*.png|すべてのファイル|*.*"
        Me.objOpenFileDialog_OpenImage.Title = "GifCapture 画像ファイルを開く"
        '
        'btnPasteFromClipbord
        '
        Me.btnPasteFromClipbord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPasteFromClipbord.Image = CType(resources.GetObject("btnPasteFromClipbord.Image"), System.Drawing.Image)
        Me.btnPasteFromClipbord.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPasteFromClipbord.Location = New System.Drawing.Point(143, 432)
        Me.btnPasteFromClipbord.Name = "btnPasteFromClipbord"
        Me.btnPasteFromClipbord.Size = New System.Drawing.Size(74, 38)
        Me.btnPasteFromClipbord.TabIndex = 10
        Me.btnPasteFromClipbord.Text = "貼り付け" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Ctrl+V)"
        Me.btnPasteFromClipbord.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPasteFromClipbord.UseVisualStyleBackColor = True
        '
        'btnMinimaize
        '
        Me.btnMinimaize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMinimaize.Location = New System.Drawing.Point(888, 433)
        Me.btnMinimaize.Name = "btnMinimaize"
        Me.btnMinimaize.Size = New System.Drawing.Size(141, 38)
        Me.btnMinimaize.TabIndex = 11
        Me.btnMinimaize.Text = "画面を閉じる" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(タスクトレイに格納)"
        Me.btnMinimaize.UseVisualStyleBackColor = True
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg.Location = New System.Drawing.Point(729, 53)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(41, 12)
        Me.lblMsg.TabIndex = 9
        Me.lblMsg.Text = "lblMsg"
        Me.lblMsg.Visible = False
        '
        'lblMsg6
        '
        Me.lblMsg6.AutoSize = True
        Me.lblMsg6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg6.Location = New System.Drawing.Point(21, 110)
        Me.lblMsg6.Name = "lblMsg6"
        Me.lblMsg6.Size = New System.Drawing.Size(47, 12)
        Me.lblMsg6.TabIndex = 9
        Me.lblMsg6.Text = "lblMsg6"
        Me.lblMsg6.Visible = False
        '
        'objSaveFileDialog_SaveAsImage
        '
        Me.objSaveFileDialog_SaveAsImage.DefaultExt = "bmp"
        Me.objSaveFileDialog_SaveAsImage.Filter = "ビットマップファイル|*.bmp|JPEG|*.jpeg;*.jpg|GIF|*.gif|PNG|*.png"
        Me.objSaveFileDialog_SaveAsImage.RestoreDirectory = True
        Me.objSaveFileDialog_SaveAsImage.SupportMultiDottedExtensions = True
        Me.objSaveFileDialog_SaveAsImage.Title = "GifCapture 名前をつけて保存"
        '
        'chkSelectBoxVisible
        '
        Me.chkSelectBoxVisible.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSelectBoxVisible.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSelectBoxVisible.AutoSize = True
        Me.chkSelectBoxVisible.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSelectBoxVisible.Image = CType(resources.GetObject("chkSelectBoxVisible.Image"), System.Drawing.Image)
        Me.chkSelectBoxVisible.Location = New System.Drawing.Point(14, 432)
        Me.chkSelectBoxVisible.Name = "chkSelectBoxVisible"
        Me.chkSelectBoxVisible.Size = New System.Drawing.Size(43, 38)
        Me.chkSelectBoxVisible.TabIndex = 12
        Me.chkSelectBoxVisible.Text = "選択"
        Me.chkSelectBoxVisible.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSelectBoxVisible.UseVisualStyleBackColor = True
        '
        'btnEffectMosic
        '
        Me.btnEffectMosic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEffectMosic.Image = CType(resources.GetObject("btnEffectMosic.Image"), System.Drawing.Image)
        Me.btnEffectMosic.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEffectMosic.Location = New System.Drawing.Point(223, 432)
        Me.btnEffectMosic.Name = "btnEffectMosic"
        Me.btnEffectMosic.Size = New System.Drawing.Size(74, 38)
        Me.btnEffectMosic.TabIndex = 14
        Me.btnEffectMosic.Text = "モザイク"
        Me.btnEffectMosic.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnEffectMosic.UseVisualStyleBackColor = True
        '
        'btnMemorySelectRange
        '
        Me.btnMemorySelectRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMemorySelectRange.Image = CType(resources.GetObject("btnMemorySelectRange.Image"), System.Drawing.Image)
        Me.btnMemorySelectRange.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMemorySelectRange.Location = New System.Drawing.Point(341, 433)
        Me.btnMemorySelectRange.Name = "btnMemorySelectRange"
        Me.btnMemorySelectRange.Size = New System.Drawing.Size(85, 38)
        Me.btnMemorySelectRange.TabIndex = 15
        Me.btnMemorySelectRange.Text = "選択範囲" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "記憶"
        Me.btnMemorySelectRange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnMemorySelectRange.UseVisualStyleBackColor = True
        '
        'btnCallSelectRange
        '
        Me.btnCallSelectRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCallSelectRange.Image = CType(resources.GetObject("btnCallSelectRange.Image"), System.Drawing.Image)
        Me.btnCallSelectRange.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCallSelectRange.Location = New System.Drawing.Point(432, 433)
        Me.btnCallSelectRange.Name = "btnCallSelectRange"
        Me.btnCallSelectRange.Size = New System.Drawing.Size(78, 38)
        Me.btnCallSelectRange.TabIndex = 15
        Me.btnCallSelectRange.Text = "選択範囲" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "呼び出し"
        Me.btnCallSelectRange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCallSelectRange.UseVisualStyleBackColor = True
        '
        'btnCallSelectRangeDetail
        '
        Me.btnCallSelectRangeDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCallSelectRangeDetail.Font = New System.Drawing.Font("MS UI Gothic", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCallSelectRangeDetail.Location = New System.Drawing.Point(508, 433)
        Me.btnCallSelectRangeDetail.Name = "btnCallSelectRangeDetail"
        Me.btnCallSelectRangeDetail.Size = New System.Drawing.Size(19, 38)
        Me.btnCallSelectRangeDetail.TabIndex = 16
        Me.btnCallSelectRangeDetail.Text = "▼"
        Me.btnCallSelectRangeDetail.UseVisualStyleBackColor = True
        '
        '_CaptureImageCanvas
        '
        Me._CaptureImageCanvas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._CaptureImageCanvas.Location = New System.Drawing.Point(14, 50)
        Me._CaptureImageCanvas.Name = "_CaptureImageCanvas"
        Me._CaptureImageCanvas.Size = New System.Drawing.Size(1015, 376)
        Me._CaptureImageCanvas.TabIndex = 13
        Me._CaptureImageCanvas.ZoomValues = Nothing
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1055, 482)
        Me.Controls.Add(Me.btnCallSelectRangeDetail)
        Me.Controls.Add(Me.btnCallSelectRange)
        Me.Controls.Add(Me.btnMemorySelectRange)
        Me.Controls.Add(Me.btnEffectMosic)
        Me.Controls.Add(Me._CaptureImageCanvas)
        Me.Controls.Add(Me.chkSelectBoxVisible)
        Me.Controls.Add(Me.btnMinimaize)
        Me.Controls.Add(Me.btnPasteFromClipbord)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lblMsg6)
        Me.Controls.Add(Me.lblMsg5)
        Me.Controls.Add(Me.lblMsg4)
        Me.Controls.Add(Me.lblMsg3)
        Me.Controls.Add(Me.lblMsg2)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.lblMsg1)
        Me.Controls.Add(Me.btnCopySelect)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(716, 300)
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.Text = "GifCapture"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.objNotifyContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents tmrDraw As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 新規作成NToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_FileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 上書き保存SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 印刷PToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 印刷プレビューVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents objToolStripMenuItem_Shutdown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 編集EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_Redo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 切り取りTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents objToolStripMenuItem_SelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ツールTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents カスタマイズCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objMenuTransTime_Option As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_Usermanual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents インデックスIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 検索SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents objToolStripMenuItem_Version As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnCopySelect As System.Windows.Forms.Button
    Friend WithEvents objToolStripComboxZoom As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblMsg3 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objMenuTransTime_GifConv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMsg4 As System.Windows.Forms.Label
    Friend WithEvents lblMsg5 As System.Windows.Forms.Label
    Friend WithEvents objNotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents objNotifyContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents objNotifyContextMenuStrip_ConvGif As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objNotifyContextMenuStrip_OpenForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objNotifyContextMenuStrip_Close As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objOpenFileDialog_OpenImage As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnPasteFromClipbord As System.Windows.Forms.Button
    Friend WithEvents btnMinimaize As System.Windows.Forms.Button
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents lblMsg6 As System.Windows.Forms.Label
    Friend WithEvents objSaveFileDialog_SaveAsImage As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkSelectBoxVisible As System.Windows.Forms.CheckBox
    Friend WithEvents _CaptureImageCanvas As GifCapture.CCaptureImageCanvas
    Friend WithEvents btnEffectMosic As System.Windows.Forms.Button
    Friend WithEvents objToolStripMenuItem_KeyAssignHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_LicenseDoc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objToolStripMenuItem_InputLicenceCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMemorySelectRange As System.Windows.Forms.Button
    Friend WithEvents btnCallSelectRange As System.Windows.Forms.Button
    Friend WithEvents btnCallSelectRangeDetail As Windows.Forms.Button
End Class
