' Main window of a screen-capture tool. It registers Print Screen hotkeys on its own window handle
' and turns each WM_HOTKEY into one of three captures: the full desktop, the active window, or the
' window under the pointer. The result is shown in the embedded _CaptureImageCanvas and a copy
' goes to the clipboard, reduced to GIF colours when the ConvGif setting is on. The form has two
' modes: in ENon it is the image editor, and in EWaitCapture it shrinks to a fixed 640x165 panel
' while a 100 ms timer outlines the window beneath the pointer on the desktop. SetMode is the only
' place that assigns _intOpeMode, resizes the form and enables or disables controls, and
' successful captures, pastes and file opens all end by calling it with EEnd. Closing the window
' only minimizes it; the real exit goes through AppShutdown, after which FormClosed unregisters
' the hotkeys, deletes their atoms, disposes the tray icon and saves My.Settings.
Imports System
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Each hotkey ID is a global atom built from a per-run GUID plus a fixed suffix, so each running
''' copy asks for different IDs while competing for the same key combinations. An _uiHotkeyID_ field
''' holds the atom, or 0 if GlobalAddAtom failed, and the matching _intHotkeySuccess_ field holds
''' RegisterHotKey's result, 0 on failure. Both must be nonzero before a key is unregistered on
''' close, while the atom alone decides whether it is deleted.
''' </summary>
Public Class frmMain
    '' キャプチャ開始ボタンテキスト選択開始モードメッセージ
    Private Const C_MSG_WAIT_START1 As String = "[選択開始]ボタン                   : デスクトップ上でキャプチャ対象選択できます。"

    '' キャプチャ開始ボタンテキスト選択開始モードメッセージ
    Private Const C_MSG_WAIT_START2 As String = "[選択開始]ボタン                   : デスクトップ上でキャプチャ対象選択できます。"

    '' キャプチャ動作待機中モードメッセージ
    Private Const C_MSG_WAIT_CAPTURE As String = _
        "[PrtScn]キー                       : 画面全体をキャプチャ" & vbCrLf & _
        "[Ctrl+PrtScn]、[Alt+PrtScn]キー    : マウス下のウインドウキャプチャ"


    '' キャプチャ動作後初期メッセージ１行目
    Private Const C_MSG_LBL_INI_MSG1 As String = "[Ctrl+PrtScn]、[Alt+PrtScn]キー    : アクティブウインドウをキャプチャします。"

    '' キャプチャ動作後初期メッセージ２行目
    Private Const C_MSG_LBL_INI_MSG2 As String = "[PrtScn]キー                       : 全画面をキャプチャします。"

    '' キャプチャ動作後メッセージ１行目
    Private Const C_MSG_LBL_END_MSG1 As String = "[Ctrl+PrtScn]、[Alt+PrtScn]キー    : アクティブウインドウをキャプチャします。"

    '' キャプチャ動作後メッセージ２行目
    Private Const C_MSG_LBL_END_MSG2 As String = "[PrtScn]キー                       : 画面全体をキャプチャします。"

    '' キャプチャ動作後メッセージ３行目
    Private Const C_MSG_LBL_END_MSG3 As String = "[選択範囲コピー]ボタン             : 下のキャプチャ済み画像の範囲をコピーできます。"

    '' キャプチャ動作後メッセージ４行目
    Private Const C_MSG_LBL_END_MSG4 As String = _
        "[Shift]キー                        : Shiftキーを押しながらキャプチャ済み画像内のウインドウにマウスポインタを置き左クリックするとそのウインドウを選択します。"

    '' キャプチャ動作後メッセージ５行目
    Private Const C_MSG_LBL_END_MSG5 As String = "[Ctrl]+マウスホイール              : 表示倍率を変更できます。"

    '' キャプチャ動作後メッセージ６行目
    Private Const C_MSG_LBL_END_MSG6 As String = "[クリップボードから貼り付け]ボタン : 画面全体をキャプチャします。"

    '' キャプチャ開始ボタンテキスト選択開始モードテキスト
    Private Const C_BTNTXT_START As String = "選択開始"

    '' キャプチャ開始ボタンテキストキャンセルモードテキスト
    Private Const C_BTNTXT_CANCEL As String = "キャンセル"

    '' キャプチャ動作待機中モードサイズ幅
    Private Const C_WAITCAPTURE_MODE_FORM_WIDTH As Integer = 640
    '' キャプチャ動作待機中モードサイズ高さ
    Private Const C_WAITCAPTURE_MODE_FORM_HEIGHT As Integer = 165

    '' Windowsメッセージ:ホットキーキーの押下通知
    Private Const C_WM_HOTKEY As Integer = &H312&

    '' Windowsメッセージ:WM_QUERYENDSESSION
    Private Const C_WM_QUERYENDSESSION As Integer = &H11

    '' Windowsメッセージ:WM_ENDSESSION
    Private Const C_WM_ENDSESSION As Integer = &H16

    '' ホットーキーキー修飾子 ALT
    Private Const C_HOTKEY_MOD_ALT As Integer = &H1

    '' ホットーキーキー修飾子 CTRL
    Private Const C_HOTKEY_MOD_CONTROL As Integer = &H2

    '' ホットーキーキー修飾子　SHIFT
    Private Const C_HOTKEY_MOD_SHIFT As Integer = &H4

    '' ホットーキーキー修飾子　Windowsキー
    Private Const C_HOTKEY_MOD_WIN As Integer = &H8

    '' 真っ白の余白画像Ｘオフセット
    Private Const C_PREV_TRIM_X As Integer = 0
    '' 真っ白の余白画像Ｙオフセット
    Private Const C_PREV_TRIM_Y As Integer = 0

    '' ウインドウスタイル:表示状態(WS_VISIBLE)
    Private Const C_WS_VISIBLE As Integer = &H10000000

    '' デフォルト表示倍率
    Public ReadOnly C_ZOOM_VALUES As Decimal() = {0.2D, 0.25D, 0.3D, 0.4D, 0.5D, 0.6D, 0.8D, 1D, 1.5D,
                                            2D, 3D, 4D, 6D, 8D, 10D, 15D, 20D}

    '' 挙動モード
    Private _intOpeMode As EOpeMode = EOpeMode.ENon

    '' 描画処理クラスインスタンス
    Private _DrawProc As CGDIDraw.CDrawProc

    '' 初期化処理が実体されたかの判定フラグ
    Private _blnFormLoading As Boolean = True

    ''マウスポインタ座標
    Private _objMousePoint As Point

    '' コントロール表示前のフォームサイズ
    Private _intOldFormSize As Size

    '' コントロール表示前のフォーム最小サイズ
    Private _intOldMinSize As Size

    '' コントロール表示前のフォーム最大サイズ
    Private _intOldMaxSize As Size

    '' 重複起動のチェック用GUIDを保持するメンバ変数
    Private _objGuid As Guid

    '' HotKey Ctrl + Shift + PrtScn の登録に成功した際のID
    Private _uiHotkeyID_Ctrl_Shift_Prtscn As UInt32

    '' HotKey Ctrl + PrtScn の登録に成功した際のID
    Private _uiHotkeyID_Ctrl_Prtscn As UInt32

    '' HotKey Shift + PrtScn の登録に成功した際のID
    Private _uiHotkeyID_Shift_Prtscn As UInt32

    '' HotKey Alt + PrtScn の登録に成功した際のID
    Private _uiHotkeyID_Alt_Prtscn As UInt32

    '' HotKey PrtScn の登録に成功した際のID
    Private _uiHotkeyID_Prtscn As UInt32

    '' HotKey Ctrl + Shift + PrtScn の登録に成功結果
    Private _intHotkeySuccess_Ctrl_Shift_Prtscn As Int32 = 0

    '' HotKey Ctrl + PrtScn の登録に成功結果
    Private _intHotkeySuccess_Ctrl_Prtscn As Int32 = 0

    '' HotKey Shift + PrtScn の登録に成功結果
    Private _intHotkeySuccess_Shift_Prtscn As Int32 = 0

    '' HotKey Alt + PrtScn の登録に成功結果
    Private _intHotkeySuccess_Alt_Prtscn As Int32 = 0

    '' HotKey PrtScn の登録に成功結果
    Private _intHotkeySuccess_Prtscn As Int32 = 0


    '' プログラム終了中フラグ
    Private _blnAppShutdown As Boolean = False

    '' 選択範囲記憶領域
    Private _SelectRangeLastMemory As Rectangle = Rectangle.Empty

#Region "APIメソッド"

    '' キーの登録
    Private Declare Function RegisterHotKey _
                    Lib "user32" (ByVal hWnd As IntPtr, _
                    ByVal id As Int32, _
                    ByVal fsModifiers As Int32, _
                    ByVal vk As Int32) As Int32

    '' キーの登録解除
    Private Declare Function UnregisterHotKey _
                    Lib "user32" (ByVal hWnd As IntPtr, _
                    ByVal id As Int32) As Boolean

    '' +AddAtom
    Private Declare Function GlobalAddAtom _
                    Lib "kernel32" Alias "GlobalAddAtomA" (ByVal lpString As String) As UInt32
    '' +DeleteAtom
    Private Declare Function GlobalDeleteAtom _
                    Lib "kernel32" (ByVal nAtom As UInt32) As UInt32
#End Region

#Region "enum型定義"
    '' 処理状態
    Private Enum EOpeMode As Integer
        ''' <summary>
        ''' Editor state: the canvas and the editing controls are visible and tmrDraw is stopped;
        ''' the form starts here and every capture returns here.
        ''' </summary>
        ENon = 0            '' 無動作
        ''' <summary>
        ''' Entered only from the start button. The form is pinned small, the canvas is hidden and
        ''' tmrDraw outlines the window under the pointer until a Print Screen hotkey or the cancel
        ''' button leaves this mode.
        ''' </summary>
        EWaitCapture = 1    '' キャプチャ待ちモード
    End Enum

    '' 処理状態変更要因
    Private Enum EModeChangeFactors As Integer
        ''' <summary>
        ''' Used at construction and again in FormClosed; it resets the message labels to the
        ''' startup text and changes nothing else in the ENon branch.
        ''' </summary>
        EInit = 0           '' 初期化
        ''' <summary>
        ''' Passed when btnStart enters EWaitCapture; the EWaitCapture branch of SetMode does not
        ''' look at the factor at all.
        ''' </summary>
        EStart              '' 開始Ｂｔｎ選択モード始め
        ''' <summary>
        ''' SetMode treats this as an empty case, so labels and controls stay as they are and only
        ''' the timer is stopped.
        ''' </summary>
        ECont               '' 操作継続
        ''' <summary>
        ''' Used for a user cancel back to ENon, and also with EWaitCapture after a failed capture;
        ''' in ENon the label text and enabled commands then depend on whether the canvas already
        ''' holds a valid image.
        ''' </summary>
        ECancel             '' キャンセルボタン押下によるモード終了
        ''' <summary>
        ''' Passed after a capture, paste or file open has put an image on the canvas; SetMode then
        ''' enables every editing command and activates the form unless it is minimized.
        ''' </summary>
        EEnd                '' 処理終了
    End Enum
#End Region


#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        '' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        '' InitializeComponent() 呼び出しの後で初期化を追加します

        '' フォームタイトル設定
        Me.Text = My.Application.Info.ProductName

        '' 描画処理クラスインスタンス生成
        _DrawProc = New CGDIDraw.CDrawProc()

        '' 操作系の制御
        Me.btnCopySelect.Enabled = False        '' 画像部分コピーボタン
        ' Every image-dependent command starts disabled because the canvas is empty; SetMode
        ' enables them again on EEnd, or on ECancel when the canvas reports a valid image.
        Me.btnEffectMosic.Enabled = False       '' モザイクボタン
        Me.objToolStripMenuItem_Copy.Enabled = False    '' コピーボタン
        Me.objToolStripMenuItem_SaveAs.Enabled = False  '' 名前を付けて保存ボタン
        Me.objToolStripMenuItem_Undo.Enabled = False    '' 元に戻すボタン
        Me.objToolStripMenuItem_Redo.Enabled = False    '' やり直しボタン
        Me.objToolStripMenuItem_SelectAll.Enabled = False   '' すべて選択ボタン
        Me.chkSelectBoxVisible.Enabled = False          '' 選択モードチェックボックス
        Me.chkSelectBoxVisible.Checked = False          '' 選択モードチェックボックス
        Me.btnMemorySelectRange.Enabled = False         '' 選択範囲記憶ボタン
        Me.btnCallSelectRange.Enabled = False           '' 記憶選択範囲呼び出しボタン
        Me.btnCallSelectRangeDetail.Enabled = False     '' 記憶選択範囲記憶ボタン


        ''  初期化用サイズ記憶
        _intOldFormSize = Me.Size                           '' フォームサイズ現在サイズ記憶
        ' These three values are the restore target used when SetMode leaves EWaitCapture; SetMode
        ' overwrites them each time wait mode is entered from ENon, so they track the user's
        ' latest editor size.
        _intOldMinSize = Me.MinimumSize                     '' フォームサイズ最小サイズ記憶
        _intOldMaxSize = Me.MaximumSize                     '' フォームサイズ最大サイズ記憶

        '' 処理挙動モード切り替え
        SetMode(EOpeMode.ENon, EModeChangeFactors.EInit)

        '' 処理モードメッセージ設定
        lblMsg1.Text = C_MSG_LBL_INI_MSG1
        ' The startup text fills only the first two lines; the full set of six help lines appears
        ' only after an image is shown, through SetMode with EEnd or ECancel.
        lblMsg2.Text = C_MSG_LBL_INI_MSG2
        lblMsg3.Text = ""
        lblMsg4.Text = ""
        lblMsg5.Text = ""
        lblMsg6.Text = ""

        '' 倍率プルダウン値設定
        For Each objZoom As Decimal In C_ZOOM_VALUES
            ' Each ratio becomes a rounded percent label through GetZoomString, e.g. 0.25 gives
            ' "25%" and 1.5 gives "150%", so the list runs from "20%" to "2000%" in ascending
            ' order.
            Me.objToolStripComboxZoom.Items.Add(GetZoomString(objZoom))
        Next
        ' The combo starts at "100%", the label of the 1D entry in C_ZOOM_VALUES; the canvas
        ' receives the same ratio array next, so the list and the canvas's steps match.
        Me.objToolStripComboxZoom.Text = GetZoomString(CDec(1))

        '' キャプチャー結果表示初期化
        _CaptureImageCanvas.Init(C_ZOOM_VALUES)

        '' ホットキーIDを初期化する
        _uiHotkeyID_Alt_Prtscn = 0
        ' The GUID makes each atom string unique to this process, for example the GUID text
        ' followed by "PRTSCN", so two running copies never get the same atom even though both ask
        ' for the same keys. Reading Me.Handle in the calls below creates the window handle
        ' already in the constructor, and WM_HOTKEY is posted to that handle and arrives in
        ' WndProc.
        _uiHotkeyID_Prtscn = 0

        '' +ホットキ―IDを取得する
        _objGuid = System.Guid.NewGuid()

        '' +CTRL + SHIFT + PrtSCR キー
        Me._uiHotkeyID_Ctrl_Shift_Prtscn = GlobalAddAtom(_objGuid.ToString + "CTRL_SHIFT_PRTSCN")

        '' +CTRL + PrtSCR キー
        Me._uiHotkeyID_Ctrl_Prtscn = GlobalAddAtom(_objGuid.ToString + "CTRL_PRTSCN")

        '' +SHIFT + PrtSCR キー
        Me._uiHotkeyID_Shift_Prtscn = GlobalAddAtom(_objGuid.ToString + "SHIFT_PRTSCN")

        '' +ALT + PrtSCR キー
        Me._uiHotkeyID_Alt_Prtscn = GlobalAddAtom(_objGuid.ToString + "ALT_PRTSCN")

        '' +PrtSCR キー
        Me._uiHotkeyID_Prtscn = GlobalAddAtom(_objGuid.ToString + "PRTSCN")


        '' 2重起動を行った際は、警告メッセージを表示する

        '' +Ctrl_Shift_Prtsc キーの登録を行う
        If Me._uiHotkeyID_Ctrl_Shift_Prtscn <> 0 Then
            ' Keys.PrintScreen is the virtual-key code for Print Screen. The modifier flags are
            ' distinct bits, so adding them equals Or-ing them: Control + Shift gives 6. The call
            ' returns 0 when the combination is already registered by any window, including a
            ' second running copy of this program.
            _intHotkeySuccess_Ctrl_Shift_Prtscn = RegisterHotKey(Me.Handle, _
                                                                 Me._uiHotkeyID_Ctrl_Shift_Prtscn, _
                                                                 C_HOTKEY_MOD_CONTROL + C_HOTKEY_MOD_SHIFT, _
                                                                 Keys.PrintScreen)
        End If

        '' +Ctrl_Prtsc キーの登録を行う
        If Me._uiHotkeyID_Ctrl_Prtscn <> 0 Then
            ' Same pattern with Control alone; the result stays 0 when the atom is 0 or when
            ' another window already owns Ctrl+PrtScn.
            _intHotkeySuccess_Ctrl_Prtscn = RegisterHotKey(Me.Handle, _
                                                           Me._uiHotkeyID_Ctrl_Prtscn, _
                                                           C_HOTKEY_MOD_CONTROL, _
                                                           Keys.PrintScreen)
        End If

        '' +Shift_Prtsc キーの登録を行う
        If Me._uiHotkeyID_Shift_Prtscn <> 0 Then
            ' Shift alone; Alt and the plain key follow, and the plain PrtScn passes modifier 0.
            _intHotkeySuccess_Shift_Prtscn = RegisterHotKey(Me.Handle, _
                                                            Me._uiHotkeyID_Shift_Prtscn, _
                                                            C_HOTKEY_MOD_SHIFT, _
                                                            Keys.PrintScreen)
        End If

        '' +Alt_Prtsc キーの登録を行う
        If Me._uiHotkeyID_Alt_Prtscn <> 0 Then
            '' 修飾キー(ALT)ありのPrtscキー
            _intHotkeySuccess_Alt_Prtscn = RegisterHotKey(Me.Handle, _
                                                          Me._uiHotkeyID_Alt_Prtscn, _
                                                          C_HOTKEY_MOD_ALT, _
                                                          Keys.PrintScreen)
        End If

        '' +Prtsc キーの登録を行う
        If Me._uiHotkeyID_Prtscn <> 0 Then
            '' 修飾キー(なし)のPrtscキー
            _intHotkeySuccess_Prtscn = RegisterHotKey(Me.Handle, _
                                                      Me._uiHotkeyID_Prtscn, _
                                                      0, _
                                                      Keys.PrintScreen)
        End If

        ' Or is the non-short-circuit operator, so all five results are read; a single failed
        ' combination, including a failed atom, shows this message once, and the combinations that
        ' did register still work.
        If (_intHotkeySuccess_Ctrl_Shift_Prtscn = 0) Or
            (_intHotkeySuccess_Ctrl_Prtscn = 0) Or
            (_intHotkeySuccess_Shift_Prtscn = 0) Or
            (_intHotkeySuccess_Alt_Prtscn = 0) Or
            (_intHotkeySuccess_Prtscn = 0) Then
            '' Hotキーの登録に失敗した旨を通知する
            MessageBox.Show("ホットキーの登録に失敗しました。", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        '' ユーザー設定を表示する
        Call My.Settings.Reload()

        '' 設定内容を通知アイコンメニュー/画面上のメニューに適用する
        Me.objMenuTransTime_GifConv.Checked = My.Settings.ConvGif
        ' Setting Checked can raise CheckedChanged, whose handler writes the same value back
        ' through SetSettings_ConvGif, so applying the loaded value leaves the setting unchanged
        ' and keeps both menus in step.
        Me.objNotifyContextMenuStrip_ConvGif.Checked = My.Settings.ConvGif

        '' 起動時に最小化オプションが設定されている場合
        If My.Application.CommandLineArgs.Count >= 1 Then
            ' Only the first argument is tested, after trimming, and the comparison is
            ' case-sensitive: " -minimumform " minimizes the window, while "-MinimumForm" does
            ' not.
            If My.Application.CommandLineArgs.Item(0).Trim() = "-minimumform" Then
                ' Reaching the minimized state makes frmMain_SizeChanged set Opacity to 0 except
                ' under Mono, so the window is not seen when the program starts in this mode.
                Me.WindowState = FormWindowState.Minimized
                ' Mono drops a state set before the window is shown, so it is set again just after.
                AddHandler Me.Shown, Sub() BeginInvoke(New MethodInvoker(Sub()
                                                                             ' BeginInvoke queues this check to run after the
                                                                             ' Shown handlers return, and it sets the state again
                                                                             ' only if the window is not already minimized.
                                                                             If Me.WindowState <> FormWindowState.Minimized Then Me.WindowState = FormWindowState.Minimized
                                                                         End Sub))
            End If
        End If

    End Sub
#End Region

#Region "画面処理イベント"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' クローズ時の事前処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '' プログラム終了であればフォームを閉じる
        If _blnAppShutdown Then
            ' Only AppShutdown sets this flag, so only its callers (the tray Close item, the
            ' Shutdown menu item and WM_QUERYENDSESSION) let the close go ahead.
            Return
        End If

        '' 通常ユーザープログラム操作による処理の場合
        '' プログラムは終了せず、プログラムをタスクトレイに格納する
        e.Cancel = True
        ' Cancelling the close and minimizing keeps the process and its hotkeys alive; SizeChanged
        ' then drops Opacity to 0, so the window disappears from view while the tray icon stays.
        Me.WindowState = FormWindowState.Minimized

        Return

    End Sub


    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' _blnFormLoading is True from construction until this Load event runs, and False from
        ' then on.
        _blnFormLoading = False

    End Sub



    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' フォームクローズ時処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '' キャプチャー処理オブジェクトの後始末を行う
        Try
            ' SetMode with ENon stops tmrDraw before the drawing object is refreshed and disposed,
            ' so no later tick can call into the disposed object. Each cleanup step sits in its
            ' own Try so that one failure does not skip the rest.
            Call SetMode(EOpeMode.ENon, EModeChangeFactors.EInit)
            Call _DrawProc.RefreshDesktop()     '' デスクトップ全体を更新する
            Call _DrawProc.Dispose()            '' メモリー上で生成した描画オブジェクトを開放する
        Catch ex As Exception

        End Try

        '' 1)ホットキーが有効な場合にキーを解除する
        '' 2)アトムの解放をする

        '' +ctrl + shift + PrtScn キーの解除
        Try
            ' Unregistering needs both a valid atom and a successful registration; a key that
            ' failed to register has nothing to release.
            If (Not _uiHotkeyID_Ctrl_Shift_Prtscn = 0) And _
               (Not _intHotkeySuccess_Ctrl_Shift_Prtscn = 0) Then
                Call UnregisterHotKey(Me.Handle, _
                                      _uiHotkeyID_Ctrl_Shift_Prtscn)
            End If
        Catch ex As Exception

        End Try

        '' +アトムテーブルからアトムの削除を行う
        Try
            ' The atom is deleted whenever it was created, even if RegisterHotKey failed, because
            ' GlobalAddAtom succeeded independently of the registration.
            If (_uiHotkeyID_Ctrl_Shift_Prtscn) <> 0 Then
                Call GlobalDeleteAtom(_uiHotkeyID_Ctrl_Shift_Prtscn)
            End If
        Catch ex As Exception

        End Try

        '' +ctrl + PrtScn キーの解除
        Try
            ' The same unregister-then-delete pair repeats for each of the remaining combinations,
            ' each part in its own Try, so one exception never leaves a later key registered.
            If (Not _uiHotkeyID_Ctrl_Prtscn = 0) And _
               (Not _intHotkeySuccess_Ctrl_Prtscn = 0) Then
                Call UnregisterHotKey(Me.Handle, _
                                      _uiHotkeyID_Ctrl_Prtscn)
            End If
        Catch ex As Exception

        End Try


        '' +アトムテーブルからアトムの削除を行う
        Try
            If (_uiHotkeyID_Ctrl_Prtscn) <> 0 Then
                Call GlobalDeleteAtom(_uiHotkeyID_Ctrl_Prtscn)
            End If
        Catch ex As Exception

        End Try

        '' +shift + PrtScn キーの解除
        Try
            If (Not _uiHotkeyID_Shift_Prtscn = 0) And _
               (Not _intHotkeySuccess_Shift_Prtscn = 0) Then
                Call UnregisterHotKey(Me.Handle, _
                                      _uiHotkeyID_Shift_Prtscn)
            End If
        Catch ex As Exception

        End Try

        '' +アトムテーブルからアトムの削除を行う
        Try
            If (_uiHotkeyID_Shift_Prtscn) <> 0 Then
                Call GlobalDeleteAtom(_uiHotkeyID_Shift_Prtscn)
            End If
        Catch ex As Exception

        End Try


        '' +Alt + PrtScn キーの解除
        Try
            If (Not _uiHotkeyID_Alt_Prtscn = 0) And _
               (Not _intHotkeySuccess_Alt_Prtscn = 0) Then
                Call UnregisterHotKey(Me.Handle, _
                                      _uiHotkeyID_Alt_Prtscn)
            End If
        Catch ex As Exception

        End Try

        '' +アトムテーブルからアトムの削除を行う
        Try
            If (_uiHotkeyID_Alt_Prtscn) <> 0 Then
                Call GlobalDeleteAtom(_uiHotkeyID_Alt_Prtscn)
            End If
        Catch ex As Exception

        End Try


        '' +Prtsc キーの解除
        Try
            If (Not _uiHotkeyID_Prtscn = 0) And _
               (Not _intHotkeySuccess_Prtscn = 0) Then
                Call UnregisterHotKey(Me.Handle, _
                                      _uiHotkeyID_Prtscn)
            End If
        Catch ex As Exception

        End Try


        '' +アトムテーブルからアトムの削除を行う
        Try
            If (_uiHotkeyID_Prtscn) <> 0 Then
                Call GlobalDeleteAtom(_uiHotkeyID_Prtscn)
            End If
        Catch ex As Exception

        End Try

        '' 通知アイコンを破棄する
        Try
            ' Disposing the NotifyIcon removes it from the notification area at once instead of
            ' leaving a stale icon behind until the pointer passes over it.
            Me.objNotifyIcon.Dispose()
            Me.objNotifyIcon = Nothing
        Catch ex As Exception

        End Try

        '' ユーザー設定を保存する
        Call My.Settings.Save()

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' フォームサイズ変更時処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub frmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        '' ウインドウサイズ状態を示す前回値
        Static intOldWindowState As FormWindowState = FormWindowState.Normal

        '' ウインドウが最小化された場合
        If (Me.WindowState = FormWindowState.Minimized) And
            (Not intOldWindowState = FormWindowState.Minimized) Then

            '' フォームの透過率を最小にする
            ' Under Mono on X11 the window manager hides the iconified window itself, and an
            ' opacity change there makes Mono lose the minimized state.
            If Type.GetType("Mono.Runtime") Is Nothing Then Me.Opacity = 0

        End If

        '' 最小化から復帰した場合はフォームを再表示する
        If (Not Me.WindowState = FormWindowState.Minimized) And
            intOldWindowState = FormWindowState.Minimized Then
            ' Opacity is a fraction from 0 to 1 and Windows Forms limits larger values to 1, so
            ' this makes the form fully opaque again after being restored from the tray.
            Me.Opacity = 100
        End If

        '' オールド値を更新
        intOldWindowState = Me.WindowState

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ファイル開くの選択
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_FileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_FileOpen.Click
        Call OpenImageFileToEditForm()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 名前を付けて保存の選択
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_SaveAs.Click
        Call SaveAsImageFile()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' コピー選択
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_Copy.Click
        ' The Copy menu item and the copy button share CopySelectArea, so both copy the canvas
        ' selection through the same GIF setting.
        Call CopySelectArea()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 貼り付け選択
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_Paste.Click
        ' The Paste menu item and the paste button both go through ClipbordToEditForm, which
        ' ignores the request when the clipboard holds no bitmap.
        Call ClipbordToEditForm()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 全ての選択
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_SelectAll.Click
        Call SelectAll()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ツール＞オプション
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objMenuTransTime_Option_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objMenuTransTime_Option.Click

        '' オプション設定
        Dim objSettings As New frmSetting()

        '' フォームタイトル設定
        objSettings.Text = String.Format(CConst.SETTING_DIALOG, Me.Text)

        '' 設定オプション設定
        If objSettings.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            '' キャンバス上のオプションを変更する
            Call Me._CaptureImageCanvas.ChangeOption()
            '' GIF変換チェックオプションを現在の設定値に合わせこむ
            Call SetSettings_ConvGif(My.Settings.ConvGif)
        End If

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプ>キー操作
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_KeyAssignHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_KeyAssignHelp.Click

        '' ドキュメント表示説明資料を表示する
        Dim objRtfDoc As New frmRtfDocument()

        '' 表示するドキュメントファイル名
        objRtfDoc.DocumentFilename = CConst.KEYASSIGN_HELPFILENAME

        '' フォームタイトル設定
        objRtfDoc.Text = String.Format(CConst.KEYASSIGN_TITLE, Me.Text)

        '' ファイルオープンエラーメッセージ
        objRtfDoc.OpenErrorMessage = CConst.KEYASSIGN_HELPFILELOADERROR

        '' 画面表示
        objRtfDoc.Show()

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプ>取扱説明書の表示(PDF)
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_Usermanual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_Usermanual.Click

        '' 自分自身の実行ディレクトリ
        Dim strAssemblyDir As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        '' 表示するドキュメントファイル名
        Dim strFilename As String = CConst.USERMANUAL_FILENAME

        '' 総パスにする
        Dim strFullPath As String = IO.Path.Combine(strAssemblyDir, strFilename)


        '' 実行ファイルとして開く
        Try
            ' The manual is looked for next to the running assembly; if the file is absent or
            ' cannot be opened, the exception is caught and only the file name is reported.
            Process.Start(strFullPath)
        Catch ex As Exception
            MessageBox.Show(String.Format(CConst.USERMANUAL_ERROR, strFilename),
                            Me.Text,
                            MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub


    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプ>使用許諾条件書表示
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_LicenseDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_LicenseDoc.Click

        '' ドキュメント表示説明資料を表示する
        Dim objRtfDoc As New frmRtfDocument()

        '' 表示するドキュメントファイル名
        objRtfDoc.DocumentFilename = CConst.LICENSE_FILENAME

        '' フォームタイトル設定
        objRtfDoc.Text = String.Format(CConst.LICENSE_TITLE, Me.Text)

        '' ファイルオープンエラーメッセージ
        objRtfDoc.OpenErrorMessage = CConst.LICENSE_HELPFILELOADERROR

        '' 画面表示
        objRtfDoc.Show()

    End Sub


    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' クリップボードから貼り付けボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnPasteFromClipbord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasteFromClipbord.Click
        Call ClipbordToEditForm()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' コピーボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnCopySelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopySelect.Click
        Call CopySelectArea()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' モザイク挿入ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnEffectMosic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEffectMosic.Click

        '' 設定ダイアログを開く
        Dim objMosiceSettingDlg As New frmMosiceSettingDialog()

        '' フォームタイトル設定
        objMosiceSettingDlg.Text = String.Format(CConst.MOSIC_DILOG_TITLE, Me.Text)

        '' 設定内容をチェック
        If objMosiceSettingDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            '' 画面上モザイク挿入
            Call _CaptureImageCanvas.MosaicFilter(My.Settings.MosicBlockWidth, My.Settings.MosicBlockHeight)
        End If

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択範囲記憶ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnMemorySelectRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMemorySelectRange.Click

        '' 選択範囲記憶
        _SelectRangeLastMemory = _CaptureImageCanvas.SelectRange

        '' 選択範囲を一覧に登録する
        Call CSelectionList.RegisterSelectionRectangle(_CaptureImageCanvas.SelectRange)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択範囲呼び出しボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnCallSelectRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCallSelectRange.Click
        ' The remembered range takes priority over the saved list. Rectangle.Empty (0,0,0,0) marks
        ' nothing remembered, so only a range with some position or size counts as set.
        Dim objSelectRange As Rectangle

        ' 一時範囲が指定されている場合は一時範囲を優先する
        objSelectRange = _SelectRangeLastMemory

        ' 一時範囲が指定されていない場合は一覧の最新エントリを反映する
        If objSelectRange = Rectangle.Empty Then
            ' Falls back to the latest entry from CSelectionList, which btnMemorySelectRange_Click
            ' adds to; if this also equals Rectangle.Empty, the canvas selection is left
            ' unchanged.
            objSelectRange = CSelectionList.GetLastSelectionRectangle()
        End If

        '' 該当レンジが有効な場合のみ
        If objSelectRange <> Rectangle.Empty Then
            Me._CaptureImageCanvas.SelectArea(objSelectRange)
        End If
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択範囲呼び出し詳細ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnCallSelectRangeDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCallSelectRangeDetail.Click

        ' On OK with an item chosen, the item's Range is applied to the canvas and also stored in
        ' _SelectRangeLastMemory, so the next press of the plain recall button brings back this
        ' same range.
        Dim objSelectionListDlg As New frmSelectionListDialog()

        '' フォームタイトル設定
        objSelectionListDlg.Text = String.Format(CConst.SELECTION_LIST_TITLE, Me.Text)

        '' 設定内容をチェック
        If objSelectionListDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            If Not (objSelectionListDlg.CurrentSelectionItem Is Nothing) Then
                '' 選択範囲を呼び出して選択範囲記憶スロットに反映する
                Me._CaptureImageCanvas.SelectArea(objSelectionListDlg.CurrentSelectionItem.Range)
                _SelectRangeLastMemory = objSelectionListDlg.CurrentSelectionItem.Range
            End If

        End If

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択ボタンクリック処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub chkSelectBoxVisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectBoxVisible.Click
        '' 現在の状況をもとに操作を決定する
        If chkSelectBoxVisible.Checked Then
            '' 選択操作開始
            Call _CaptureImageCanvas.StartSelectOperation()
        Else
            '' 選択操作解除
            Call _CaptureImageCanvas.DisableSelectOperation()
        End If

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' GIF変換チェックボタンクリック処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objMenuTransTime_GifConv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objMenuTransTime_GifConv.CheckedChanged
        '' 設定を保存する
        Call SetSettings_ConvGif(objMenuTransTime_GifConv.Checked)
    End Sub


    Private Sub objToolStripMenuItem_Undo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_Undo.Click
        ' Undo and Redo are enabled only in SetMode, after EEnd or after ECancel with a valid
        ' canvas image, and are disabled again in wait mode.
        Call _CaptureImageCanvas.Undo()
    End Sub

    Private Sub objToolStripMenuItem_Redo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_Redo.Click
        Call _CaptureImageCanvas.Redo()
    End Sub

    ''' <summary>
    ''' Hands the product name and CLicenseInfo's code, trial day count and temp file name to
    ''' CLicenseGate.InputLicenceCode, which runs the whole entry.
    ''' </summary>
    Private Sub objToolStripMenuItem_InputLicenceCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_InputLicenceCode.Click
        '' プロダクトキー入力
        CLicenseGate.InputLicenceCode(My.Application.Info.ProductName, CLicenseInfo.C_LICENSE_CODE, CLicenseInfo.C_LICENSE_TRIAL_DAY, CLicenseInfo.C_TEMP_FILENAME)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプメニュー＞バージョン情報ボタンクリック
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_Version_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_Version.Click

        '' ダイアログロード
        Dim objDialog As New AboutBox()

        '' モーダルダイアログ表示
        objDialog.ShowDialog()

    End Sub


    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 通知アイコンメニューＧＩＦ変換チェック
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objNotifyContextMenuStrip_ConvGif_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objNotifyContextMenuStrip_ConvGif.CheckedChanged
        '' 設定を保存する
        Call SetSettings_ConvGif(objNotifyContextMenuStrip_ConvGif.Checked)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 通知アイコンメニュー閉じるを押し
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objNotifyContextMenuStrip_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objNotifyContextMenuStrip_Close.Click
        ' Tray Close and menu Shutdown both go through AppShutdown, the only path whose close is
        ' not turned into a minimize by FormClosing.
        Call AppShutdown()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' アプリケーションの終了
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripMenuItem_Shutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objToolStripMenuItem_Shutdown.Click
        Call AppShutdown()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 閉じるボタン押下
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnMinimaize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinimaize.Click
        ' Only WindowState changes here; SizeChanged then makes the form transparent, and the
        ' hotkeys keep working.
        Me.WindowState = FormWindowState.Minimized
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 通知アイコンメニュー編集画面を開く
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objNotifyContextMenuStrip_OpenForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objNotifyContextMenuStrip_OpenForm.Click
        ' Returning to Normal makes SizeChanged restore full opacity, which brings the form back
        ' into view from the tray menu.
        Me.WindowState = FormWindowState.Normal
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' マウスホイール検出イベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub frmMain_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ''　キャプチャー表示結果上でのみマウスホイール操作を有効化する
        ''　マウスポインタ座標から画像表示領域の位置を減算して
        ''　実際の相対位置を導出する。

        '' 押下されている修飾キー情報を取得して[CTRl]キーのみであることを確認する
        Dim CurrentModifierKeysTmp As Keys = System.Windows.Forms.Control.ModifierKeys
        ' Masking with KeyCode Or Modifiers keeps every key bit, so the test passes only when Ctrl
        ' is the sole key held: Ctrl alone gives Keys.Control, while Ctrl+Shift gives Control Or
        ' Shift and is ignored.
        If (CurrentModifierKeysTmp And (Keys.KeyCode Or Keys.Modifiers)) = Keys.Control Then
            ' This rectangle is in form coordinates, and so is the pointer read from the screen (Mono
            ' gives e.Location in the control under it), so subtracting gives a point in the image.
            Dim objDispRect As Rectangle = Me._CaptureImageCanvas.ImageDispRectangleAtParent
            Dim objPointer As Point = Me.PointToClient(Control.MousePosition)
            ' Wheel turns outside the displayed image are ignored even with Ctrl held. One wheel
            ' notch is 120 units, so a Delta of 240 asks for +2 zoom steps and -120 for -1, about
            ' the pointer's offset from the image's top-left corner.
            If objDispRect.Contains(objPointer) Then
                '' マウスポインタ位置を取得して、座標変換処理を行う
                Dim LocalDrawPosition As Point = objPointer - CType(objDispRect.Location, Size)

                '' ズームチェンジ処理要求
                Call Me._CaptureImageCanvas.ZoomChange(LocalDrawPosition, CInt(e.Delta / 120))
            End If
        End If

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ズームコンボキーダウン
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripComboxZoom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles objToolStripComboxZoom.KeyDown
        '' 入力キーがCRの場合
        If e.KeyData = Keys.Enter Then
            ' Enter commits the typed zoom text; the key is still passed on to the canvas below so
            ' its key tracking sees every press.
            Call ZoomInputConfirm()
        End If

        ' Keys typed in the zoom combo are forwarded like the form's own, so the canvas sees
        ' modifier presses even while the combo has focus.
        Call _CaptureImageCanvas.CheckKeyDown(sender, e)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ズームコンボキーアップ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripComboxZoom_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles objToolStripComboxZoom.KeyUp
        ' Key-up is forwarded too, so the canvas gets both halves of each key press wherever the
        ' focus is.
        Call _CaptureImageCanvas.CheckKeyUp(sender, e)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ズームコンボボックスアイテムを選択された
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripComboxZoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles objToolStripComboxZoom.SelectedIndexChanged

        '' 選択項目が変更された場合はエンター入力と同様の処理を行う
        Call ZoomInputConfirm()

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ズームコンボボックスフォーカスが外れた
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub objToolStripComboxZoom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles objToolStripComboxZoom.LostFocus
        ' Leaving the combo commits what was typed; text that does not parse stays in the box and
        ' the zoom is not changed.
        Call ZoomInputConfirm()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' キーダウン
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Form key events go straight to the canvas's key tracker; the form itself does nothing
        ' with them.
        Call _CaptureImageCanvas.CheckKeyDown(sender, e)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' キーアップ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Call _CaptureImageCanvas.CheckKeyUp(sender, e)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' Hot key 処理、終了処理通知
    ''' </summary>
    ''' <param name="m">処理メッセージ</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' The base handler runs first for every message, so normal window behaviour is kept;
        ' m.Result is then overwritten only for the messages handled below.
        MyBase.WndProc(m)
        ' For WM_HOTKEY, WParam carries the ID that was passed to RegisterHotKey, which is one of
        ' the five atoms. Because the atom strings all differ, at most one of the If blocks
        ' matches per message.
        Select Case m.Msg

            '' Hot key 処理
            Case C_WM_HOTKEY

                '' +'Ctrl_Shift_Prtscnキー
                If m.WParam.ToInt64 = _uiHotkeyID_Ctrl_Shift_Prtscn Then
                    '' Ctrl + Shift + PrtScnキーの押下を検出する
                    Call Proc_CtrlShiftPrtScnKey()
                    m.Result = CType(1, IntPtr)
                End If

                '' +Ctrl_Prtscnキー
                If m.WParam.ToInt64 = _uiHotkeyID_Ctrl_Prtscn Then
                    '' Ctrl + PrtScnキーの押下を検出する
                    Call Proc_CtrlPrtScnKey()
                    m.Result = CType(1, IntPtr)
                End If

                '' +Shift_Prtscnキー
                If m.WParam.ToInt64 = _uiHotkeyID_Shift_Prtscn Then
                    '' Shift + PrtScnキーの押下を検出する
                    Call Proc_ShiftPrtScnKey()
                    m.Result = CType(1, IntPtr)
                End If

                '' +Alt_Prtscnキー
                If m.WParam.ToInt64 = _uiHotkeyID_Alt_Prtscn Then
                    '' Alt + PrtScnキーの押下を検出する
                    Call Proc_AltPrtScnKey()
                    m.Result = CType(1, IntPtr)
                End If

                '' +Prtscnキー
                If m.WParam.ToInt64 = _uiHotkeyID_Prtscn Then
                    '' PrtScnキーの押下を検出する
                    Call Proc_PrtScnKey()
                    m.Result = CType(1, IntPtr)
                End If


            ' Returning 1 lets the session end. AppShutdown then closes the form for real, so
            ' FormClosed unregisters the hotkeys and saves the settings before the process goes
            ' away.
            Case C_WM_QUERYENDSESSION
                'Windowsのシャットダウン・サインアウト要求を察知
                '終了する
                m.Result = CType(1, IntPtr)
                Call AppShutdown()

            ' No action is taken; the close started by WM_QUERYENDSESSION has already done the
            ' cleanup.
            Case C_WM_ENDSESSION
                'Windowsのシャットダウン・サインアウト要求を察知
                ' 強制的にシャットダウンする場合

        End Select

    End Sub


#End Region

#Region "ズーム入力確定"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ズームコンボ入力確定
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub ZoomInputConfirm()

        '' コンボボックス入力文字列
        Dim strZoomSrc As String = objToolStripComboxZoom.Text

        '' "%" を取り除く
        strZoomSrc = strZoomSrc.Replace("%", "")

        '' 成功可否フラグ
        Dim blnSeccess As Boolean = True

        '' 数値変換
        Dim intZoom As Integer
        ' Only whole percentages are accepted. "150%" loses its sign, parses to 150 and becomes
        ' 1.5; "12.5%" or "abc" fail Integer.TryParse, which leaves intZoom at 0 and so also fails
        ' the range test.
        Dim decZoom As Decimal

        '---------------------------------------------------------------------
        '' 入力文字変化確認
        '---------------------------------------------------------------------
        If Integer.TryParse(strZoomSrc, intZoom) = False Then blnSeccess = False

        '' 入力値が5(%) ~ 2000(%)の範囲内に収まっているか確認
        If intZoom < 5 Or intZoom > 2000 Then blnSeccess = False

        ' The accepted range of 5 to 2000 percent is 0.05 to 20. The text is rewritten through
        ' GetZoomString, so an entry of " 150 " comes back as "150%", which TryParse allows
        ' because surrounding spaces are accepted.
        If blnSeccess Then

            '' 有効な入力である
            decZoom = CDec(intZoom) / 100

            '' 表示用に再度数値を設定する
            objToolStripComboxZoom.Text = GetZoomString(decZoom)

            '' ズーム指示を行う
            Call _CaptureImageCanvas.ZoomChange(decZoom)
        End If

    End Sub
#End Region

#Region "キャプチャー処理"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' キャプチャー待ちモードに遷移するクリックイベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        '' モードによる分岐
        Select Case _intOpeMode

            ' The same button starts and cancels; SetMode relabels it, but the choice made here
            ' comes from _intOpeMode, not from the text.
            Case EOpeMode.ENon                           '' 待機モード中
                '' キャプチャー待ちモードに遷移する
                Call SetMode(EOpeMode.EWaitCapture, EModeChangeFactors.EStart)

            ' Cancelling returns to ENon with ECancel and then erases the outline still on the
            ' desktop; the timer is already stopped by SetMode, so nothing redraws it.
            Case EOpeMode.EWaitCapture                   '' キャプチャー待ちモード中
                '' キャンセルされる
                Call SetMode(EOpeMode.ENon, EModeChangeFactors.ECancel)

                '' キャンセルされた場合囲い範囲の再表示を行う
                Call _DrawProc.DrawWindowsSelectingRect(False)

        End Select

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択中のウインドウをデスクトップ上に表示するタイマー
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントパラメータオブジェクト</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub tmrDraw_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrDraw.Tick

        '' 演算用1フレーム前Shiftキー押下フラグ
        Static blnOldFrameIsShiftDown As Boolean = False


        '' ローカル変数定義
        Dim blnOneShotUpdateSingle As Boolean = False   '' 単一情報更新のみを行い、矩形のみの表示をマウスポインタの位置に行う
        Dim blnCtrlKeyIsDown As Boolean = False     '' Ctrlキーが押下されているか否
        Dim blnShiftKeyIsDown As Boolean = False    '' Shiftキーが押下されているか否

        ''Shiftキー押下を問い合わせる
        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
            blnShiftKeyIsDown = True
        End If

        ''Ctrlキー押下を問い合わせる
        blnCtrlKeyIsDown = False
        If (Control.ModifierKeys And Keys.Control) <> 0 Then
            blnCtrlKeyIsDown = True
        End If

        '' Toggle判定を行い、ワンショットトリガーを満たしている場合は矩形更新取得要求を真にする
        blnOneShotUpdateSingle = False
        ' blnOneShotUpdateSingle is True only on the tick where Shift changes from up to down.
        ' With ticks every 100 ms, holding Shift for one second sets it on the first tick and
        ' leaves it False on the next nine.
        If blnShiftKeyIsDown And (Not blnOldFrameIsShiftDown) Then
            blnOneShotUpdateSingle = True
        End If

        '' 結果を演算用1フレーム前Shiftキー押下フラグに反映
        blnOldFrameIsShiftDown = blnShiftKeyIsDown

        '' キャプチャー待ちモード中の場合のみ
        If Me._intOpeMode = EOpeMode.EWaitCapture Then
            '' デスクトップの最新状態をメインウインドウに表示する
            Dim objMousePoint As Point = Control.MousePosition      '' マウスポインタ座標位置を取得
            ' The pointer position is kept because CaptureProc, run later from a hotkey, passes it
            ' to GetScreenShot to find the window under the pointer at the last tick.
            _objMousePoint = objMousePoint

            '' マウスポインタが示す位置に有るデスクトップ上表示されているウインドウ一覧を調べ有れば選択状態とする
            '' 次にデスクトップ上に選択中の窓の見かけの囲い範囲リクタングルを表示する
            Call _DrawProc.SelectWindows(objMousePoint.X, objMousePoint.Y)
            ' The screen point goes to SelectWindows and DrawWindowsSelectingRect(True) then draws
            ' the outline on the desktop; repeating this on each tick keeps the outline under the
            ' moving pointer.
            Call _DrawProc.DrawWindowsSelectingRect(True)

        End If

    End Sub
#End Region

#Region "キャプチャーイベント処理"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 表示位置変更通知イベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <remarks></remarks>
    Private Sub _CaptureImageCanvas_EvDisplayPositionChanged(ByVal sender As Object, ByVal DisplayPositioOld As System.Drawing.Point, ByVal DisplayPositioNew As System.Drawing.Point) Handles _CaptureImageCanvas.EvDisplayPositionChanged

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ズーム比率変更通知イベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="DisplayRatioOld">変更前のズーム率</param>
    ''' <param name="DisplayRatioNew">変更後のズーム率</param>
    ''' <remarks></remarks>
    Private Sub _CaptureImageCanvas_EvDisplayRatioChanged(ByVal sender As Object, ByVal DisplayRatioOld As Decimal, ByVal DisplayRatioNew As Decimal) Handles _CaptureImageCanvas.EvDisplayRatioChanged
        '' ズームコンボボックスの表示を変更する
        objToolStripComboxZoom.Text = GetZoomString(DisplayRatioNew)
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 操作形態変更通知イベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="argOperationCondition">操作状況</param>
    ''' <remarks></remarks>
    Private Sub _CaptureImageCanvas_EvOperationConditionChanged(ByVal sender As Object, ByVal argOperationCondition As CCaptureImageCanvas.EEditMode) Handles _CaptureImageCanvas.EvOperationConditionChanged
        ' The checkbox mirrors the canvas state, and the remember button is enabled only in
        ' ESelected, when a finished selection exists to store. Setting Checked from code does not
        ' raise Click, so chkSelectBoxVisible_Click does not call back into the canvas.
        Select Case argOperationCondition
            Case CCaptureImageCanvas.EEditMode.ENormal         '' 通常
                '' 選択解除中
                chkSelectBoxVisible.Checked = False         '' 名択モードチェックボックス
                btnMemorySelectRange.Enabled = False        '' 選択範囲記憶ボタン
                btnCallSelectRange.Enabled = True           '' 選択範囲呼び出しボタン
                btnCallSelectRangeDetail.Enabled = True     '' 選択範囲呼び出し詳細ボタン

            Case CCaptureImageCanvas.EEditMode.ESelecting      '' 選択中
                '' 選択中
                chkSelectBoxVisible.Checked = True          '' 名択モードチェックボックス
                btnMemorySelectRange.Enabled = False        '' 選択範囲記憶ボタン
                btnCallSelectRange.Enabled = True           '' 選択範囲呼び出しボタン
                btnCallSelectRangeDetail.Enabled = True     '' 選択範囲呼び出し詳細ボタン

            Case CCaptureImageCanvas.EEditMode.ESelected       '' 選択済
                '' 選択完了状態
                chkSelectBoxVisible.Checked = True          '' 名択モードチェックボックス
                btnMemorySelectRange.Enabled = True         '' 選択範囲記憶ボタン
                btnCallSelectRange.Enabled = True           '' 選択範囲呼び出しボタン
                btnCallSelectRangeDetail.Enabled = True     '' 選択範囲呼び出し詳細ボタン

            Case Else
                '' 選択解除中
                chkSelectBoxVisible.Checked = False         '' 名択モードチェックボックス
                btnMemorySelectRange.Enabled = False        '' 選択範囲記憶ボタン
                btnCallSelectRange.Enabled = True           '' 選択範囲呼び出しボタン
                btnCallSelectRangeDetail.Enabled = True     '' 選択範囲呼び出し詳細ボタン

        End Select

    End Sub

#End Region

#Region "アプリケーションの終了"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' アプリケーションを終了する
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub AppShutdown()
        '' プログラム終了中フラグを設定する
        _blnAppShutdown = True

        '' フォームを終了する
        Call Me.Close()
    End Sub

#End Region

#Region "設定保存"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' GIF変換設定保存
    ''' </summary>
    ''' <param name="blnConvGifState">設定状態</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Public Sub SetSettings_ConvGif(ByVal blnConvGifState As Boolean)

        '' 多重呼び出しをしないために監視フラグを定義する
        Static blnCalled As Boolean = False

        '' 多重呼び出し中であることを確認
        If blnCalled = False Then

            '' 多重呼び出し中である事を示すフラグを定義する
            blnCalled = True

            '' 設定を更新する
            My.Settings.ConvGif = blnConvGifState

            '' 画面上の両チェックボタンに反映する
            Me.objMenuTransTime_GifConv.Checked = blnConvGifState                   '' メニューチェックエントリー
            ' Setting Checked on either item raises its CheckedChanged, which calls this method
            ' again. The static blnCalled flag makes that nested call return at once, so the
            ' setting and both items are updated once without recursion.
            Me.objNotifyContextMenuStrip_ConvGif.Checked = blnConvGifState          '' 通知エリアメニューエントリー

            '' 多重呼び出し中である事を示すフラグを定義する
            blnCalled = False

        End If
    End Sub

#End Region

#Region "範囲コピー"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択領域部分コピー
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub CopySelectArea()

        ' GetSelectedImage returns Nothing when there is nothing to copy, and the method stops
        ' there. Otherwise this method disposes the returned bitmap after TransToClipBord has
        ' placed it on the clipboard.
        Dim objCopyImage As System.Drawing.Bitmap = _CaptureImageCanvas.GetSelectedImage()

        If objCopyImage Is Nothing Then Return

        '' GIF変換を行いクリップボードに設定する
        Call TransToClipBord(objCopyImage)
        Call objCopyImage.Dispose()
        objCopyImage = Nothing

    End Sub

#End Region


#Region "ファイルオープン"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ファイル開く
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub OpenImageFileToEditForm()

        Dim objCapturee As System.Drawing.Bitmap = Nothing

        ' The dialog is given only the file-name part of the last opened file, and a blank name
        ' clears the field. Any exception while doing this, such as invalid characters in the
        ' stored path, is ignored and the dialog opens as it was.
        Try
            '' 直前に読み込んでいたファイル名取得
            Dim strFullPath As String = objOpenFileDialog_OpenImage.FileName
            '' ファイル名のみ取り出す
            Dim strImageFileName As String = Path.GetFileName(strFullPath)

            '' 空文字を取り除く
            If strImageFileName.Trim() = "" Then
                strImageFileName = ""
            End If
            '' ファイル名を設定する
            objOpenFileDialog_OpenImage.FileName = strImageFileName

        Catch ex As Exception

        End Try

        '' ダイアログを表示する
        If objOpenFileDialog_OpenImage.ShowDialog = Windows.Forms.DialogResult.OK Then
            '' OKボタンを押された場合
            '' イメージを複写
            Try
                ' A Bitmap built from a path keeps the file open for the bitmap's lifetime.
                ' SetSpecImage copies the pixels, so this bitmap can be disposed below and the
                ' file released.
                objCapturee = New System.Drawing.Bitmap(objOpenFileDialog_OpenImage.FileName)
            Catch ex As Exception
                MessageBox.Show(String.Format("画像ファイル ""{0}"" が開けません。", objOpenFileDialog_OpenImage.FileName),
                                Me.Text,
                                MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return
            End Try

            '' 読み取った画像を表示する
            Try
                ' SetSpecImage must run before the disposal below because it reads the loaded
                ' pixels; SetMode with EEnd then enables the editing commands for the new image.
                Call SetSpecImage(objCapturee)
                '' モードを切り替える
                Call SetMode(EOpeMode.ENon, EModeChangeFactors.EEnd)
            Catch ex As Exception
                MessageBox.Show(String.Format("画像ファイル ""{0}"" の読み取りに失敗しました。", objOpenFileDialog_OpenImage.FileName),
                               Me.Text,
                               MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ' The Return skips the shared disposal further down, so the loaded bitmap is
                ' disposed here.
                objCapturee.Dispose()
                Return
            End Try

            ' By this point the canvas has its own copy, so disposing the loaded bitmap only
            ' releases the file; an error here is ignored because the image is already shown.
            Try
                '' 読み込んだ画像オブジェクトを破棄する
                If objCapturee IsNot Nothing Then objCapturee.Dispose()
            Catch ex As Exception

            End Try

            objCapturee = Nothing
        End If


    End Sub


#End Region

#Region "名前を付けて保存"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 名前を付けて保存
    ''' </summary>
    ''' <remarks>
    ''' 保存形式(bmp / jpg,jpeg / gif / png)を拡張子から判断する
    ''' </remarks>
    '------------------------------------------------------------------------------------
    Private Sub SaveAsImageFile()

        '' ビットマップファイル保存オブジェクト
        Dim objCapturee As System.Drawing.Bitmap = _CaptureImageCanvas.GetSelectedImage()

        '' 保存可能なイメージがなければ処理しない
        If objCapturee Is Nothing Then Return

        '' 直前に保存したファイル名
        Dim strImageFileName As String = Nothing
        Dim strFileExtension As String = Nothing
        Dim strFullPath As String = Nothing

        ' The dialog is given only the last file name, or "CaptureImage.bmp" when there is none,
        ' which maps to the BMP branch below. Errors while setting the name are ignored.
        Try
            '' 直前に保存したファイル名取得
            strFullPath = objSaveFileDialog_SaveAsImage.FileName
            '' ファイル名のみ取り出す
            strImageFileName = Path.GetFileName(strFullPath)

            '' 空文字の場合は既定のファイル名とする
            If strImageFileName.Trim() = "" Then
                strImageFileName = "CaptureImage.bmp"
            End If
            '' ファイル名を設定する
            objSaveFileDialog_SaveAsImage.FileName = strImageFileName

        Catch ex As Exception

        End Try


        ' The bitmap from GetSelectedImage is disposed after the dialog in every case: saved,
        ' refused or cancelled.
        If objSaveFileDialog_SaveAsImage.ShowDialog = Windows.Forms.DialogResult.OK Then
            '' OKボタンを押された場合
            '' 保存先のファイル名を取得する
            strFullPath = objSaveFileDialog_SaveAsImage.FileName
            '' 拡張子の取得
            strFileExtension = Path.GetExtension(strFullPath)

            '' 拡張子に応じて保存
            Try
                ' The extension alone picks the encoder, ignoring case: "shot.PNG" is saved as
                ' PNG, and both "shot.jpeg" and "shot.jpg" as JPEG. "shot.tif", or a name with no
                ' extension (an empty extension), gets the unsupported-format message and nothing
                ' is written.
                Select Case strFileExtension.ToLower()
                    Case ".bmp"
                        '' BMP
                        objCapturee.Save(strFullPath, System.Drawing.Imaging.ImageFormat.Bmp)
                    Case ".jpeg", ".jpg"
                        '' JPEG
                        objCapturee.Save(strFullPath, System.Drawing.Imaging.ImageFormat.Jpeg)
                    Case ".gif"
                        '' GIF
                        objCapturee.Save(strFullPath, System.Drawing.Imaging.ImageFormat.Gif)
                    Case ".png"
                        '' PNG
                        objCapturee.Save(strFullPath, System.Drawing.Imaging.ImageFormat.Png)
                    Case Else
                        '' 上記以外の拡張子である場合はエラー判定
                        MessageBox.Show(String.Format("指定ファイルの拡張子 ""{0}"" は対応していない形式です。", strFileExtension), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Select

            Catch ex As Exception
                '' 例外発生時にエラーメッセージを表示して保存処理を中断する
                MessageBox.Show(String.Format("指定ファイル ""{0}"" の保存に失敗しました。", strFullPath), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Try

        End If

        '' イメージ保存オブジェクトを破棄する
        objCapturee.Dispose()
    End Sub

#End Region

#Region "クリップボードを編集画面に反映"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' クリップボードの画像を編集画面に反映する
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Public Sub ClipbordToEditForm()

        '' クリップボードに画像がある場合
        If My.Computer.Clipboard.ContainsImage = True Then

            ' Only a Bitmap from the clipboard is used; any other Image type is ignored without a
            ' message. The Finally disposes the clipboard image in every case, including the early
            ' Return.
            Dim objClipImg As Image = My.Computer.Clipboard.GetImage
            Try
                If Not objClipImg Is Nothing Then
                    If TypeOf objClipImg Is System.Drawing.Bitmap Then
                        Try
                            ' The TypeOf test above guarantees that passing this Image as a Bitmap
                            ' succeeds. SetSpecImage copies the pixels, so the Finally can dispose
                            ' objClipImg afterwards.
                            Call SetSpecImage(objClipImg)
                            '' モードを切り替える
                            Call SetMode(EOpeMode.ENon, EModeChangeFactors.EEnd)
                        Catch ex As Exception
                            ' If display fails, the mode is left as it was and no message is
                            ' shown.
                            Return
                        End Try
                    End If
                End If
            Finally
                Try
                    '' クリップボードから呼び出したオブジェクトを破棄する
                    If objClipImg IsNot Nothing Then objClipImg.Dispose()
                Catch ex As Exception

                End Try
            End Try

        End If

    End Sub

#End Region


#Region "すべて選択"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' すべて選択実行
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Public Sub SelectAll()
        Call _CaptureImageCanvas.SelectAll()
    End Sub


#End Region

#Region "ホットキー処理"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' Ctrl + Shift + PrtScn キー処理
    ''' </summary>
    ''' <remarks>編集画面の表示/最小化を切り替える</remarks>
    '------------------------------------------------------------------------------------
    Private Sub Proc_CtrlShiftPrtScnKey()

        ' Works as a toggle: a minimized form goes to Normal, and a Normal or Maximized form is
        ' minimized.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Minimized
        End If

    End Sub


    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' Ctrl + PrtScn キー処理
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub Proc_CtrlPrtScnKey()
        ' Outside wait mode, Ctrl, Shift or Alt with PrtScn captures the active window at once. In
        ' wait mode it captures the window under the last tracked pointer position through
        ' CaptureProc.
        Select Case _intOpeMode

            Case EOpeMode.ENon  '' 無処理モード
                '' アクティブウインドウのキャプチャー処理を行う
                Dim objActiveWnd As CWindowInfo = CWindowInfoMng.GetActiveWindowBorderRectMng()
                ' When no active window is found nothing is captured, but SetMode with EEnd below
                ' still runs.
                If objActiveWnd IsNot Nothing Then
                    Try
                        ' Passing the window object makes GetScreenShot use its BorderRectangle,
                        ' and the point argument is then not used.
                        Call Me.GetScreenShot(False, objActiveWnd, New Point(0, 0))
                    Catch ex As Exception
                        ' A failed capture shows its message, as CaptureProc does.
                        MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                '' モードを切り替える
                Call SetMode(EOpeMode.ENon, EModeChangeFactors.EEnd)

            ' CaptureProc(False) reads the _objMousePoint recorded by tmrDraw, so the window under
            ' the pointer at the last tick is captured, not the active one.
            Case EOpeMode.EWaitCapture  '' キャプチャー待ちモード
                '' キャプチャー処理を行う
                Call CaptureProc(False)
        End Select

    End Sub


    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' Shift + PrtScn キー処理
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub Proc_ShiftPrtScnKey()

        '' Ctrl + PrtScn と同じ処理とする
        Call Proc_CtrlPrtScnKey()

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' Alt + PrtScn キー処理
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub Proc_AltPrtScnKey()

        '' Ctrl + PrtScn と同じ処理とする
        Call Proc_CtrlPrtScnKey()

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' PrtScn キー処理
    ''' </summary>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub Proc_PrtScnKey()

        Select Case _intOpeMode

            ' Full-screen capture with no window object; the point (0,0) is not used because
            ' blnCaptureAll is True.
            Case EOpeMode.ENon  '' 無処理モード
                '' デスクトップ全体のキャプチャー処理を行う
                Try
                    Call Me.GetScreenShot(True, Nothing, New Point(0, 0))
                Catch ex As Exception
                    ' A failed capture shows its message, as CaptureProc does.
                    MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                '' モードを切り替える
                Call SetMode(EOpeMode.ENon, EModeChangeFactors.EEnd)


            ' In wait mode the plain key also captures the whole desktop, but CaptureProc first
            ' erases the outline and waits before grabbing the screen.
            Case EOpeMode.EWaitCapture  '' キャプチャー待ちモード
                '' キャプチャー処理を行う
                Call CaptureProc(True)
        End Select

    End Sub
#End Region

#Region "キャプチャー処理"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' キャプチャー処理(キャプチャー待ちモードの場合)
    ''' </summary>
    ''' <param name="blnCaptureAll">全体キャプチャー指示</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub CaptureProc(ByVal blnCaptureAll As Boolean)

        '' デスクトップ上の囲い範囲リクタングルを消去する
        Call _DrawProc.DrawWindowsSelectingRect(False)

        '' 1秒待機
        Call Thread.Sleep(1000)

        ' The one-second wait above blocks the UI thread between erasing the outline and grabbing
        ' the screen. On success the form returns to ENon with EEnd and the editor size is
        ' restored. On failure SetMode(EWaitCapture, ECancel) keeps the small wait panel and the
        ' timer running, so another hotkey press can try again, and the message follows.
        Try
            '' 更新されたデスクトップイメージを取得し描画する
            Call GetScreenShot(blnCaptureAll, Nothing, _objMousePoint)

            '' モードを切り替える
            Call SetMode(EOpeMode.ENon, EModeChangeFactors.EEnd)
        Catch ex As Exception
            '' 失敗の場合はメッセージを表示する
            Call SetMode(EOpeMode.EWaitCapture, EModeChangeFactors.ECancel)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

    End Sub

#End Region

#Region "キャプチャー共通処理"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' デスクトップのキャプチャー
    ''' </summary>
    ''' <param name="blnCaptureAll">全体をキャプチャーする場合は真</param>
    ''' <param name="objTargetWnd">キャプチャー対象ウインドウ。Nothingの場合はマウスポインタ位置のウインドウ</param>
    ''' <param name="objMousePoint">マウスポインタ座標</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub GetScreenShot(ByVal blnCaptureAll As Boolean, ByVal objTargetWnd As CWindowInfo, ByVal objMousePoint As Point)

        '' デスクトップイメージのキャプチャー
        Dim objCapturee As System.Drawing.Bitmap = _DrawProc.CaptureAll()
        If objCapturee Is Nothing Then
            ' CaptureProc and the hotkey handlers show this message.
            Throw New Exception("キャプチャに失敗しました。")
        End If

        '' デスクトップの座標取得用ウインドウを取得する
        Dim objDesktopBack As CWindowInfo = CWindowInfoMng.GetDeskTopBackWindowRectangle()

        '' デスクトップの切り出し範囲
        Dim objTargetRect As Rectangle

        '' ウインドウ一覧の取得（全ウインドウ対象）
        Dim objWinInfoList As List(Of CWindowInfo) = CWindowInfoMng.GetWindowInfoList(objDesktopBack.Rectangle.Location, True)


        '' キャプチャー範囲リクタングルを取得する
        If blnCaptureAll = True Then

            ' For a full capture the target is the whole bitmap starting at (0,0), so no desktop
            ' offset applies.
            objTargetRect.X = 0
            objTargetRect.Y = 0
            objTargetRect.Size = objCapturee.Size

        Else
            '' オブジェクトの有効無効でロジックを切り替える
            If objTargetWnd IsNot Nothing Then
                '' オブジェクト指定でリクタングルを取得する
                objTargetRect = objTargetWnd.BorderRectangle
            Else
                '' マウスカーソル座標のウインドウ範囲リクタングルを取得する
                objTargetRect = Me.WindowRectFromPoint(objMousePoint)

            End If

            ' デスクトップ原点で補正する
            objTargetRect.X = objTargetRect.X - objDesktopBack.Rectangle.X
            ' Window rectangles are in screen coordinates, while the bitmap starts at the desktop
            ' back window's corner. Subtracting that corner maps them into the bitmap: a desktop
            ' corner at (-1920, 0) and a window at (100, 50) sized 800x600 give (2020, 50) sized
            ' 800x600.
            objTargetRect.Y = objTargetRect.Y - objDesktopBack.Rectangle.Y

        End If


        '' キャプチャー結果を表示する

        If blnCaptureAll Then
            ' The canvas receives the full capture, the target rectangle in bitmap coordinates and
            ' the window list; the third argument is True only for window captures.
            Call _CaptureImageCanvas.SetDisplayImage(objCapturee,
                                                     objTargetRect,
                                                     False,
                                                     objWinInfoList)
        Else
            Call _CaptureImageCanvas.SetDisplayImage(objCapturee,
                                                     objTargetRect,
                                                     True,
                                                     objWinInfoList)
        End If


        '' コピー用イメージを生成する
        Dim objCopy As Bitmap

        ' The clipboard gets the whole bitmap for a full capture and only the target area
        ' otherwise. A zero width or height makes the Bitmap constructor throw, and that exception
        ' reaches the callers' message boxes.
        If blnCaptureAll Then
            '' 全体キャプチャーの場合はオリジナルの全体画像をコピーに使用する
            objCopy = New Bitmap(objCapturee)
        Else
            '' コピーイメージを生成する
            objCopy = New Bitmap(objTargetRect.Width, objTargetRect.Height)

            '' 対象範囲を描画する
            Using objGrp As Graphics = Graphics.FromImage(objCopy)
                ' This DrawImage overload copies the source rectangle, measured in pixels, to
                ' (0,0) of the new bitmap; a source of (2020, 50) sized 800x600 fills the whole
                ' 800x600 copy.
                objGrp.DrawImage(objCapturee, 0, 0, objTargetRect, GraphicsUnit.Pixel)
            End Using

        End If

        '' クリップボードに転送する
        Call TransToClipBord(objCopy)

        '' コピー用イメージを解放する
        Call objCopy.Dispose()

    End Sub


    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 指定した画像を画面にセットする
    ''' </summary>
    ''' <param name="objSpecImage">貼り付け対象画像</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub SetSpecImage(ByVal objSpecImage As Bitmap)

        '' オリジナルイメージを複写する
        If objSpecImage IsNot Nothing Then

            '' イメージサイズが0*0の場合は描画を行わない
            If objSpecImage.Size.Width <= 0 Then Return
            ' A zero or negative size returns without displaying anything, and the callers still
            ' go on to SetMode with EEnd.
            If objSpecImage.Size.Height <= 0 Then Return

            '' キャプチャー範囲を示す画像ビットマップを作成する
            Dim objCapturee As Bitmap = New Bitmap(objSpecImage.Size.Width, objSpecImage.Size.Height)

            '' オリジナル画像を描画する
            Using objGrp As Graphics = Graphics.FromImage(objCapturee)
                ' Drawing into a new bitmap gives the canvas its own copy, independent of the
                ' caller's bitmap, which the callers then dispose. The copy uses the default
                ' 32-bit ARGB format whatever the source format was.
                objGrp.DrawImage(objSpecImage, 0, 0)
            End Using

            ''------------------------------------------------------------------------------------------
            '' キャプチャー結果を表示するウインドウ情報の構築とキャプチャー結果表示
            ''------------------------------------------------------------------------------------------
            Dim objTargetRect As New Rectangle()                '' キャプチャー矩形
            objTargetRect.X = 0
            objTargetRect.Y = 0
            objTargetRect.Size = objCapturee.Size

            '' 背景画像ウインドウリクタングル一覧の生成を行う
            Dim objDesktopWindoes As List(Of CWindowInfo) = New List(Of CWindowInfo)()

            ''背景データ生成
            ' 画像全体を擬似背景ウインドウとする。
            Dim objWindow As New CWindowInfo(New Rectangle(New Point(0, 0), objSpecImage.Size))
            ' A loaded image has no real windows behind it, so the whole image becomes the one and
            ' only entry in the window list the canvas receives.
            objDesktopWindoes.Add(objWindow)

            '' キャプチャ結果表示
            Call _CaptureImageCanvas.SetDisplayImage(objCapturee,
                                                     objTargetRect,
                                                     False,
                                                     objDesktopWindoes)

        End If

    End Sub

#End Region

#Region "マウスカーソル座標のウインドウ範囲リクタングルを取得する"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' マウスカーソル座標のウインドウ範囲リクタングルを取得する
    ''' </summary>
    ''' <param name="objPoint">デスクトップ座標</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WindowRectFromPoint(ByVal objPoint As Point) As Rectangle
        '' ウインドウ取得済みフラグ
        Dim blnFoundMouseOverWindow As Boolean = False

        '' 現在のデスクトップの背景を示すウインドウリクタングル
        Dim objDesktopBack As CWindowInfo = CWindowInfoMng.GetDeskTopBackWindowRectangle()

        '' デスクトップ上に表示されているウインドウの一覧を取得する
        Dim objWindowList As List(Of CWindowInfo) = CWindowInfoMng.GetWindowInfoList()

        ' The first visible window in list order whose border contains the point is returned; only
        ' the WS_VISIBLE style bit is tested. If none matches, the desktop back rectangle is
        ' returned, so a point on the bare desktop yields the whole desktop area.
        For Each objWindowInfo As CWindowInfo In objWindowList

            '' 表示状態のウインドウのみ対象とする
            If (objWindowInfo.WindowStyles And C_WS_VISIBLE) <> 0 Then

                '' 指定座標がウインドウ上にある場合で且つ前方ウインドウが確定していない場合
                If objWindowInfo.BorderRectangle.Contains(objPoint) And
                   Not blnFoundMouseOverWindow Then
                    '' ウインドウを取得済みフラグを設定する
                    blnFoundMouseOverWindow = True

                    '' 対象ウインドウを特定した場合は処理を終了する
                    Return objWindowInfo.BorderRectangle
                End If

            End If

        Next

        '' 対象ウインドウが見つからない場合はデスクトップ背景の範囲を返す
        Return objDesktopBack.Rectangle
    End Function

#End Region

#Region "キャプチャークリップボード反映処理"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' キャプチャー画像をクリップボードに転送する
    ''' </summary>
    ''' <param name="objCaptureBmp">反映させるキャプーチャ画像</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub TransToClipBord(ByVal objCaptureBmp As Bitmap)

        '' GIF変換する場合
        If My.Settings.ConvGif = True Then
            '' GIF変換する
            Dim objGifBmp As Bitmap = ConvToGif(objCaptureBmp)
            ' ConvToGif returns a new bitmap on both of its paths, so it is disposed here while
            ' the caller keeps and disposes its own bitmap.
            Call My.Computer.Clipboard.SetImage(objGifBmp)

            Call objGifBmp.Dispose()
        Else
            '' BMPのまま設定する
            ' This branch hands over the caller's own bitmap. Both callers dispose it after this
            ' method returns.
            Call My.Computer.Clipboard.SetImage(objCaptureBmp)
        End If

    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' BMPデータ→GIF変換処理
    ''' </summary>
    ''' <param name="objBmp">画像イメージ</param>
    ''' <remarks>
    ''' 一旦一時ファイルにGIF形式で書き込み、読みなおすことで変換する。
    ''' </remarks>
    '------------------------------------------------------------------------------------
    Private Function ConvToGif(ByVal objBmp As Bitmap) As Bitmap

        '' GIFを一度ファイルに固定してから読みなおす
        Dim strTmpFilemame As String = Nothing
        Try
            ' GetTempFileName creates an empty, uniquely named file, and the GIF save then
            ' overwrites it.
            strTmpFilemame = My.Computer.FileSystem.GetTempFileName()
            ' Saving as GIF reduces the image to a GIF palette; reading the file back is how the
            ' reduced colours are turned into a bitmap again.
            objBmp.Save(strTmpFilemame, System.Drawing.Imaging.ImageFormat.Gif)
        Catch ex As Exception
            '' 変換に問題があった場合はbmpの複製を出力するのみとする
            If strTmpFilemame IsNot Nothing Then System.IO.File.Delete(strTmpFilemame)
            ' On failure the temp file is removed if it was created, and an unreduced copy is
            ' returned, so the caller always receives a new bitmap to dispose.
            Return New Bitmap(objBmp)
        End Try

        ' A Bitmap loaded from a file keeps that file locked until it is disposed.
        Dim objGifBmp As New Bitmap(strTmpFilemame)
        ' Copying into a second bitmap and then disposing the first releases the lock on the temp
        ' file, which the Delete below needs.
        Dim objGifBmpTo As New Bitmap(objGifBmp)
        Call objGifBmp.Dispose()
        Dim intTry As Integer
        ' Deletion is tried up to five times with a 500 ms sleep after each failure, at most about
        ' 2.5 seconds on the UI thread. After the fifth failure the loop ends and the file stays.
        For intTry = 1 To 5
            Try
                System.IO.File.Delete(strTmpFilemame)
            Catch ex As Exception
                Thread.Sleep(500)
                Continue For
            End Try
            Exit For
        Next

        Return objGifBmpTo
    End Function

#End Region

#Region "キャプチャーモードの決定"

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' モード変更
    ''' </summary>
    ''' <param name="intOpeMode">遷移する先のモード（EOpeModeより）</param>
    ''' <param name="intModeChangeFactors">モード変更の要因（EModeChangeFactorsより）</param>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Sub SetMode(ByVal intOpeMode As EOpeMode, ByVal intModeChangeFactors As EModeChangeFactors)

        ' ウインドウ状態保存
        Dim intOldWindowState As FormWindowState = WindowState

        '' 前回値を保存
        Dim intOldOpeMode As EOpeMode = _intOpeMode

        '' 最新値を反映
        _intOpeMode = intOpeMode

        '' 遷移するモードによって処理を変更する

        Select Case intOpeMode

            ' Returning to the editor: paste, copy, mosaic and the canvas become visible again and
            ' maximizing is allowed. The size is restored only when leaving EWaitCapture, so
            ' ENon-to-ENon calls, such as EEnd after a hotkey capture in the editor, leave the
            ' size alone.
            Case EOpeMode.ENon                              '' 無動作中状態（通常状態）

                '' ボタン表示制御
                btnPasteFromClipbord.Visible = True         '' クリップボードから貼り付けボタン
                objToolStripMenuItem_FileOpen.Enabled = True        '' メニューの開くエントリー
                objToolStripMenuItem_Paste.Enabled = True            '' メニューの貼り付けエントリー
                btnCopySelect.Visible = True                '' 画像部分コピーボタン
                btnEffectMosic.Visible = True               '' モザイクボタン
                _CaptureImageCanvas.Visible = True          '' 編集画面

                '' 最大化ボタン表示
                MaximizeBox = True


                '''' 前回モードの状態を判定
                If intOldOpeMode = EOpeMode.EWaitCapture Then   '' 前回キャプチャー待ちモード中であった場合

                    '' 通常表示でない場合
                    If intOldWindowState <> FormWindowState.Normal Then
                        '' アニメーションの抑制を行う
                        SuspendLayout()

                        ' The limits and size are applied in the Normal state, and the earlier
                        ' state is set again afterwards; for example, a form minimized while
                        ' waiting is restored, resized and minimized again. SuspendLayout holds
                        ' off control layout during these steps.
                        WindowState = FormWindowState.Normal

                        '' サイズ設定
                        MaximumSize = _intOldMaxSize
                        ' MaximumSize is set before Size because Size is limited by the current
                        ' bounds, and with the wait-mode cap of 640x165 still in place the
                        ' restored size would be cut back. A saved 0x0 maximum means no limit.
                        Size = _intOldFormSize
                        MinimumSize = _intOldMinSize

                        '' 状態をもとに戻す
                        WindowState = intOldWindowState
                        ResumeLayout()

                    Else                                                    '' サイズのみ変更すればよい場合
                        '' サイズ設定
                        MaximumSize = _intOldMaxSize
                        ' When the form was Normal while waiting, only the limits and size are
                        ' reset, in the same order: maximum first, then size, then minimum.
                        Size = _intOldFormSize
                        MinimumSize = _intOldMinSize
                    End If

                End If

                '' 要因ごとに処理を行う
                '''' メッセージを設定する
                Select Case intModeChangeFactors
                    Case EModeChangeFactors.EInit               '' 初期化
                        '' 処理モードメッセージ設定
                        lblMsg.Text = C_MSG_WAIT_START1
                        btnStart.Text = C_BTNTXT_START
                        lblMsg1.Text = C_MSG_LBL_INI_MSG1
                        lblMsg2.Text = C_MSG_LBL_INI_MSG2
                        lblMsg3.Text = ""
                        lblMsg4.Text = ""
                        lblMsg5.Text = ""
                        lblMsg6.Text = ""

                    ' When the canvas already holds an image, a cancel keeps the after-capture
                    ' help text and enables the editing commands; otherwise the startup text is
                    ' shown and the commands stay disabled.
                    Case EModeChangeFactors.ECancel             '' キャンセルによりモード終了
                        '' 編集中の画像が存在しない場合
                        If _CaptureImageCanvas.GUIBitmapImage.ValidImage = False Then
                            '' 処理モードメッセージ設定
                            lblMsg.Text = C_MSG_WAIT_START1
                            btnStart.Text = C_BTNTXT_START
                            lblMsg1.Text = C_MSG_LBL_INI_MSG1
                            lblMsg2.Text = C_MSG_LBL_INI_MSG2
                            lblMsg3.Text = ""
                            lblMsg4.Text = ""
                            lblMsg5.Text = ""
                            lblMsg6.Text = ""

                        Else
                            '' 画像が表示されている状況
                            lblMsg.Text = C_MSG_WAIT_START1
                            btnStart.Text = C_BTNTXT_START
                            lblMsg1.Text = C_MSG_LBL_INI_MSG1
                            lblMsg2.Text = C_MSG_LBL_END_MSG2
                            lblMsg3.Text = C_MSG_LBL_END_MSG3
                            lblMsg4.Text = C_MSG_LBL_END_MSG4
                            lblMsg5.Text = C_MSG_LBL_END_MSG5
                            lblMsg6.Text = C_MSG_LBL_END_MSG6
                            '' 操作系を有効にする
                            btnCopySelect.Enabled = True        '' 画像部分コピーボタン
                            btnEffectMosic.Enabled = True       '' モザイクボタン
                            objToolStripMenuItem_Copy.Enabled = True      '' 範囲コピーエントリー
                            objToolStripMenuItem_SaveAs.Enabled = True    '' 名前を付けて保存エントリー
                            objToolStripMenuItem_Undo.Enabled = True     '' 元に戻す
                            objToolStripMenuItem_Redo.Enabled = True        '' やり直し
                            objToolStripMenuItem_SelectAll.Enabled = True        '' すべてを選択
                            chkSelectBoxVisible.Enabled = True          '' 選択モードチェックボックス
                            btnMemorySelectRange.Enabled = True         '' 選択範囲記憶ボタン
                            btnCallSelectRange.Enabled = True           '' 選択範囲呼び出しボタン
                            btnCallSelectRangeDetail.Enabled = True     '' 選択範囲呼び出し詳細ボタン

                        End If

                    ' An image is now on the canvas, so every image command is enabled and all six
                    ' help lines are shown.
                    Case EModeChangeFactors.EEnd            '' 処理終了
                        '' 処理モードメッセージ設定
                        lblMsg.Text = C_MSG_WAIT_START1
                        btnStart.Text = C_BTNTXT_START
                        lblMsg1.Text = C_MSG_LBL_INI_MSG1
                        lblMsg2.Text = C_MSG_LBL_END_MSG2
                        lblMsg3.Text = C_MSG_LBL_END_MSG3
                        lblMsg4.Text = C_MSG_LBL_END_MSG4
                        lblMsg5.Text = C_MSG_LBL_END_MSG5
                        lblMsg6.Text = C_MSG_LBL_END_MSG6
                        '' 操作系を有効にする
                        btnCopySelect.Enabled = True        '' 画像部分コピーボタン
                        btnEffectMosic.Enabled = True       '' モザイクボタン
                        objToolStripMenuItem_Copy.Enabled = True       '' 範囲コピーエントリー
                        objToolStripMenuItem_SaveAs.Enabled = True     '' 名前を付けて保存エントリー
                        objToolStripMenuItem_Undo.Enabled = True     '' 元に戻す
                        objToolStripMenuItem_Redo.Enabled = True     '' やり直し
                        objToolStripMenuItem_SelectAll.Enabled = True     '' すべてを選択
                        chkSelectBoxVisible.Enabled = True          '' 選択モードチェックボックス
                        btnMemorySelectRange.Enabled = True         '' 選択範囲記憶ボタン
                        btnCallSelectRange.Enabled = True           '' 選択範囲呼び出しボタン
                        btnCallSelectRangeDetail.Enabled = True     '' 選択範囲呼び出し詳細ボタン

                        '' 画面を最小化していない場合のみ
                        If WindowState <> FormWindowState.Minimized Then
                            ' Activate brings the form to the front after a capture, but a
                            ' minimized form is left minimized.
                            Call Activate()
                        End If

                    ' ECont changes no labels or controls; only the timer stop that follows
                    ' applies, and every ENon path ends with that stop.
                    Case EModeChangeFactors.ECont              '' 操作継続

                End Select

                '' タイマーを停止する
                tmrDraw.Enabled = False

            ' Entering wait mode: every image command is disabled and the canvas hidden, so
            ' nothing can be edited while the pointer is being tracked.
            Case EOpeMode.EWaitCapture                      '' キャプチャー待ち合わせ中状態

                '' 操作系を無効にする
                btnPasteFromClipbord.Visible = False        '' クリップボードから貼り付けボタン
                objToolStripMenuItem_FileOpen.Enabled = False        '' メニューの開くエントリー
                objToolStripMenuItem_Copy.Enabled = False      '' 範囲コピーエントリー
                objToolStripMenuItem_SaveAs.Enabled = False    '' 名前を付けて保存エントリー
                objToolStripMenuItem_Undo.Enabled = False     '' 元に戻す
                objToolStripMenuItem_Redo.Enabled = False     '' やり直し
                objToolStripMenuItem_SelectAll.Enabled = False     '' すべてを選択
                chkSelectBoxVisible.Enabled = False          '' 選択モードチェックボックス
                btnMemorySelectRange.Enabled = False         '' 選択範囲記憶ボタン
                btnCallSelectRange.Enabled = False           '' 選択範囲呼び出しボタン
                btnCallSelectRangeDetail.Enabled = False     '' 選択範囲呼び出し詳細ボタン
                objToolStripMenuItem_Paste.Enabled = False            '' メニューの貼り付けエントリー


                '' ウインドウを通常表示にする
                WindowState = FormWindowState.Normal            '' フォームを非表示にしない

                '' キャプチャー待ちであることを通知
                lblMsg.Text = C_MSG_WAIT_CAPTURE
                ' From here tmrDraw ticks every 100 ms, outlining the window under the pointer on
                ' each tick until SetMode returns to ENon and stops it.
                tmrDraw.Interval = 100                          '' タイマーの間隔を設定
                tmrDraw.Enabled = True                          '' タイマーを動作させる
                lblMsg1.Text = ""
                lblMsg2.Text = ""
                lblMsg3.Text = ""
                lblMsg4.Text = ""
                lblMsg5.Text = ""
                lblMsg6.Text = ""
                objToolStripMenuItem_Copy.Enabled = False      '' 範囲コピーエントリー
                objToolStripMenuItem_SaveAs.Enabled = False    '' 名前を付けて保存エントリー
                objToolStripMenuItem_Undo.Enabled = False     '' 元に戻す
                objToolStripMenuItem_Redo.Enabled = False     '' やり直し
                objToolStripMenuItem_SelectAll.Enabled = False     '' すべてを選択
                chkSelectBoxVisible.Enabled = False          '' 選択モードチェックボックス
                btnMemorySelectRange.Enabled = False         '' 選択範囲記憶ボタン
                btnCallSelectRange.Enabled = False           '' 選択範囲呼び出しボタン
                btnCallSelectRangeDetail.Enabled = False     '' 選択範囲呼び出し詳細ボタン

                '' 編集画面関連を非表示にする
                btnCopySelect.Visible = False               '' 画像部分コピーボタン
                btnEffectMosic.Visible = False              '' モザイクボタン
                _CaptureImageCanvas.Visible = False         '' 編集画面
                ' The current limits and size are saved right before shrinking, so returning to
                ' ENon restores the editor to exactly this size. Re-entering wait mode after a
                ' failed capture keeps them, as the form is already pinned.
                If intOldOpeMode <> EOpeMode.EWaitCapture Then
                    _intOldMinSize = MinimumSize
                    _intOldMaxSize = MaximumSize
                    _intOldFormSize = Size
                End If
                ' Equal minimum and maximum pin the form at 640x165. Setting MinimumSize first
                ' lets a smaller form grow to that size, and setting MaximumSize last caps a
                ' larger one; with MaximizeBox off, the form cannot be maximized.
                MaximizeBox = False
                MinimumSize = New Size(C_WAITCAPTURE_MODE_FORM_WIDTH, C_WAITCAPTURE_MODE_FORM_HEIGHT)
                Width = C_WAITCAPTURE_MODE_FORM_WIDTH
                Height = C_WAITCAPTURE_MODE_FORM_HEIGHT
                MaximumSize = New Size(C_WAITCAPTURE_MODE_FORM_WIDTH, C_WAITCAPTURE_MODE_FORM_HEIGHT)
                ' The start button now shows the cancel text; btnStart_Click decides its action
                ' from _intOpeMode, not from this text.
                btnStart.Text = C_BTNTXT_CANCEL

                ''リフレッシュ
                Call Me.Refresh()

        End Select

    End Sub

#End Region

#Region "ZOOM文字"
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' ズーム率を文字列に変換する
    ''' </summary>
    ''' <param name="decRatio">ズーム率data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '------------------------------------------------------------------------------------
    Private Function GetZoomString(ByVal decRatio As Decimal) As String

        ' Decimal.Round with no other arguments rounds half to even: 0.255 gives 25.5 and then
        ' "26%", 0.245 gives 24.5 and then "24%", and 1 gives "100%".
        Return System.Decimal.Round(System.Decimal.Multiply(decRatio, 100D)).ToString() & "%"

    End Function

#End Region

End Class
