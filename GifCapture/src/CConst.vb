''' <summary> 定数クラス </summary>
Public Class CConst

    ''' <summary> モザイクブロック幅 最大 </summary>
    Public Const MOSIC_BLOCK_WIDTH_MAX As Integer = 10000
    ''' <summary> モザイクブロック幅 デフォルト </summary>
    Public Const MOSIC_BLOCK_WIDTH_DEFAULT As Integer = 5
    ''' <summary> モザイクブロック幅 最小 </summary>
    Public Const MOSIC_BLOCK_WIDTH_MIN As Integer = 1
    ''' <summary> モザイクブロック幅 入力値エラーメッセージ </summary>
    Public Shared ReadOnly MOSIC_ERROR_WIDTH As String = String.Format("ブロックの幅は {0}～{1}で指定してください。", MOSIC_BLOCK_WIDTH_MIN, MOSIC_BLOCK_WIDTH_MAX)
    ''' <summary> モザイクブロック幅 テキストボックスの番号入力時メッセージ </summary>
    Public Shared ReadOnly MOSICE_TEXT_MSG_WIDTH As String = String.Format("ブロックの幅 ({0}～{1})", MOSIC_BLOCK_WIDTH_MIN, MOSIC_BLOCK_WIDTH_MAX)
    ''' <summary> モザイクブロック高さ 最大 </summary>
    Public Const MOSIC_BLOCK_HEIGHT_MAX As Integer = 10000
    ''' <summary> モザイクブロック高さ デフォルト </summary>
    Public Const MOSIC_BLOCK_HEIGHT_DEFAULT As Integer = 5
    ''' <summary> モザイクブロック高さ 最小 </summary>
    Public Const MOSIC_BLOCK_HEIGHT_MIN As Integer = 1
    ''' <summary> モザイクブロック高さ 入力値エラーメッセージ </summary>
    Public Shared ReadOnly MOSIC_ERROR_HEIGHT As String = String.Format("ブロックの高さは {0}～{1}で指定してください。", MOSIC_BLOCK_HEIGHT_MIN, MOSIC_BLOCK_HEIGHT_MAX)
    ''' <summary> モザイクブロック高さ テキストボックスの番号入力時メッセージ </summary>
    Public Shared ReadOnly MOSICE_TEXT_MSG_HEIGHT As String = String.Format("ブロックの高さ ({0}～{1})", MOSIC_BLOCK_HEIGHT_MIN, MOSIC_BLOCK_HEIGHT_MAX)
    ''' <summary> モザイクダイアログタイトル </summary>
    Public Const MOSIC_DILOG_TITLE As String = "{0} モザイクの設定"

    ''' <summary> Undo 履歴 最小 </summary>
    Public Const UNDO_MAX_COUNT_MIN As Integer = 1
    ''' <summary> Undo 履歴 最大 </summary>
    Public Const UNDO_MAX_COUNT_MAX As Integer = 100
    ''' <summary> Undo 履歴 エラーメッセージ </summary>
    Public Shared ReadOnly UNDO_MAX_COUNT_ERROR As String = String.Format("Undo履歴保持数は {0}～{1}で指定してください。", UNDO_MAX_COUNT_MIN, UNDO_MAX_COUNT_MAX)

    ''' <summary> キャプチャー時間設定ズーム率 </summary>
    Public Const CAPTURE_TIME_ZOOM_DISP_RATIO As Decimal = 1.2D

    ''' <summary> 設定ダイアログタイトル </summary>
    Public Const SETTING_DIALOG As String = "{0} オプションの設定"

    ''' <summary> キー操作ヘルプのタイトル </summary>
    Public Const KEYASSIGN_TITLE As String = "{0} キー操作"
    ''' <summary> キー操作ヘルプ ファイル名 </summary>
    Public Const KEYASSIGN_HELPFILENAME As String = "キー操作.rtf"
    ''' <summary> キー操作ヘルプ読込エラーメッセージ </summary>
    Public Const KEYASSIGN_HELPFILELOADERROR As String = "キー操作ヘルプファイル""{0}""が見つかりません。"

    ''' <summary> 取扱説明書 ファイル名 </summary>
    Public Const USERMANUAL_FILENAME As String = "GifCapture取扱説明書.pdf"
    ''' <summary> 取扱説明書開封エラーメッセージ </summary>
    Public Const USERMANUAL_ERROR As String = "取扱説明書が開けません。PDF閲覧するソフトがインストールされていないか、取扱説明書ファイル ""{0}"" が見つかりません。"

    ''' <summary> 使用許諾条件書 ファイル名 </summary>
    Public Const LICENSE_FILENAME As String = "GifCapture使用許諾条件書.rtf"
    ''' <summary> 使用許諾条件書 読込エラーメッセージ </summary>
    Public Const LICENSE_HELPFILELOADERROR As String = "使用許諾条件書ファイル ""{0}"" が見つかりません。"
    ''' <summary> 使用許諾条件書 タイトル </summary>
    Public Const LICENSE_TITLE As String = "{0} 使用許諾条件書"

    ''' <summary> 選択範囲呼び出しダイアログ タイトル </summary>
    Public Const SELECTION_LIST_TITLE As String = "{0} 選択範囲呼び出し"
    ''' <summary> 選択範囲呼び出し 保持数 </summary>
    Public Const SELECTION_LIST_UNLOCK_MAXCOUNT As Integer = 100
    ''' <summary> 選択範囲呼び出し 注意事項メッセージ </summary>
    Public Shared ReadOnly SELECTION_LIST_CAUTION As String = String.Format("※保護していない選択範囲が{0}個を超えると古いものから削除されます。", SELECTION_LIST_UNLOCK_MAXCOUNT)

End Class
