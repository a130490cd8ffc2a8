Imports CustomGUI

Public Class CCaptureImageCanvas
    Inherits UserControl

    'UI状態
    Public Enum EEditMode
        ''' <summary>
        ''' No selection: GetSelectedImage and MosaicFilter work on the whole image, and the canvas
        ''' shows the hand cursor.
        ''' </summary>
        ENormal                 '通常
        ''' <summary>
        ''' Set by StartSelectBox while an area drag is in progress; the canvas shows the arrow
        ''' cursor and the selection box is hidden.
        ''' </summary>
        ESelecting              'エリア選択中
        ''' <summary>
        ''' The selection box is visible and _SelectRange is the rectangle that image retrieval and
        ''' filtering use.
        ''' </summary>
        ESelected               'エリア選択解除（トリミング中）
    End Enum

    '=========================================================================
    'イベント
    '=========================================================================
    'Undo、Redoの有効、無効を通知するイベント
    Public Event EvOperationConditionChanged(ByVal sender As Object, ByVal argEditMode As EEditMode)
    'ズーム比率が変わったよイベント
    Public Event EvDisplayRatioChanged(ByVal sender As Object, ByVal DisplayRatioOld As Decimal, ByVal DisplayRatioNew As Decimal)
    'キャンバスの表示イメージポジションが変わったよイベント
    Public Event EvDisplayPositionChanged(ByVal sender As Object, ByVal DisplayPositioOld As Point, ByVal DisplayPositioNew As Point)

    '=========================================================================
    'イメージキャンバス
    '=========================================================================
    Private _SelectBoxGUI_ExcludeBrushVal As Brush = Nothing    'セレクトボックスのExcludeBrushの値（意味不明？）

    'セレクトボックス
    Private WithEvents _SelectBoxGUI As CBoxSelectTriming
    'リセレクト用マーク
    Private WithEvents _ReselectRectangleGUI As CSimpleRectangle
    ''' <summary>
    ''' The pens and brushes are kept in fields so that CCaptureImageCanvas_Disposed can release
    ''' what the constructor created.
    ''' </summary>
    Private _ReselectRectangleGUI_PenVal As Pen = Nothing       'リセレクトマークのPenの値

    'エリア選択用四角
    Private WithEvents _AreaSelectRectanglGUI As CAreaSelectRectangle
    Private _AreaSelectRectanglGUI_PenVal As Pen = Nothing                  'エリア選択四角のPenの値
    Private _AreaSelectRectanglGUI_ExcludeBrushVal As Brush = Nothing       'エリア選択四角のExcludeBrushの値（意味不明？）

    ''' <summary>
    ''' While True, UpdateScrollBar returns at once; CCaptureImageCanvas_Load clears it.
    ''' </summary>
    Private _blnFormLoading As Boolean = True                       'フォームロード時に一回だけ（たぶん）最大化前のイベントが発生する。
    '最大化後の、各処理を行うと、最大化ロード時に設定した内容を上書きする可能性がある。
    Private _ZoomValues() As Decimal                                'ズームアイテム
    ''' <summary>
    ''' Held in image pixels, normalized to a positive size and clipped to the image by
    ''' EnableSelectBox. It keeps its value after DisableSelectBox, and SetNewUndoData stores it
    ''' whatever the mode.
    ''' </summary>
    Private _SelectRange As Rectangle                                      'トリミングされた矩形の、イメージキャンバス内の矩形（Viewの大きさに依存してない）
    Private _EditMode As EEditMode                                           '編集モード
    Private _GUIBitmapImage As CGUIBitmapImage

    ''' <summary>
    ''' Starts True, so RefrashPreviewSub does nothing and the horizontal scrollbar handler does not
    ''' move the canvas until Load clears it; afterwards it also guards RefrashPreviewSub against
    ''' re-entry.
    ''' </summary>
    Private _blnUpdatingPreview As Boolean = True                           'スクロールバーの更新中かどうかをあらわすフラグ

    ''' <summary>
    ''' Last mouse position in canvas display coordinates. The key handlers reuse it because key
    ''' events carry no position. It is set to (-1,-1) when the mouse leaves the canvas.
    ''' </summary>
    Private _pCanvasMousePos As Point                                       'キャンバスのマウス座標
    Private _WindowInfoList As List(Of CWindowInfo)        'ウィンドウ情報リスト
    ''' <summary>
    ''' Image-space rectangle of the window whose reselect mark is shown; X = -1 means no mark, and
    ''' ReselectConfirm tests exactly that.
    ''' </summary>
    Private _objReselectRect As Rectangle                  'フラグ
    ''' <summary>
    ''' Passed to CRecursiveCall.Enter/Leave by both ZoomChangeSub overloads so that a zoom request
    ''' arriving during another one is dropped; exposed through RecallLockObject_ZoomChange.
    ''' </summary>
    Private _RecallLockObject_ZoomChange As New Object      'ズームの再帰処理禁止用ロックオブジェクト
    Private _MoveHandCursor As Cursor                                   '指のカーソル（閉じてる）

    ''' <summary>
    ''' Created with the MaxUndoCount setting; ChangeOption reapplies the limit when the setting
    ''' changes.
    ''' </summary>
    Private _UndoRedoManage As CUndoRedoManage

    ''' <summary>
    ''' Must run, or ZoomValues must be set, before ZoomChange(Point, Integer) is called, because
    ''' that overload indexes this array directly.
    ''' </summary>
    Public Sub Init(ByVal argZoomValues() As Decimal)
        _ZoomValues = argZoomValues
    End Sub
    ''' <summary>
    ''' Builds the bitmap layer and the three overlays on _GuiCanvas. MouseLeave is wired with
    ''' AddHandler because its handler has no Handles clause.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _UndoRedoManage = New CUndoRedoManage(My.Settings.MaxUndoCount)

        ' The cursor is built from the resource's handle and is disposed with the other GDI
        ' objects in the Disposed handler.
        _MoveHandCursor = New Cursor(My.Resources.MoveHandCursor.Handle)

        'キャンバスのイメージの作成
        'キャンバスのメイン
        _GUIBitmapImage = New CGUIBitmapImage(Me._GuiCanvas, Nothing)

        'キャンバスのセレクトボックス
        _SelectBoxGUI = New CBoxSelectTriming(Me._GuiCanvas)
        ' Both checkerboard colors are partly transparent (alpha 128 and 32), so the image stays
        ' visible under whatever area this brush fills.
        _SelectBoxGUI_ExcludeBrushVal = New System.Drawing.Drawing2D.HatchBrush(Drawing.Drawing2D.HatchStyle.LargeCheckerBoard, Color.FromArgb(128, 16, 0, 48), Color.FromArgb(32, 16, 0, 48))
        _SelectBoxGUI.ExcludeBrush = _SelectBoxGUI_ExcludeBrushVal
        ' Stays hidden until EnableSelectBox finds a non-empty rectangle.
        _SelectBoxGUI.Visible = False

        'リセレクトマーク(再選択したときに表示されるやつ)
        _ReselectRectangleGUI = New CSimpleRectangle(Me._GuiCanvas)
        ' DrawReselectWindow shows it only while Shift is held over a recorded window inside the
        ' canvas.
        _ReselectRectangleGUI.Visible = False
        _ReselectRectangleGUI_PenVal = New Pen(Color.FromArgb(255, 255, 0, 255), 5)
        _ReselectRectangleGUI.Pen = _ReselectRectangleGUI_PenVal

        'エリア選択四角
        _AreaSelectRectanglGUI = New CAreaSelectRectangle(Me._GuiCanvas)
        _AreaSelectRectanglGUI_PenVal = New Pen(Color.FromArgb(255, 255, 0, 255), 1)
        _AreaSelectRectanglGUI.Pen = _AreaSelectRectanglGUI_PenVal
        _AreaSelectRectanglGUI.Pen.DashStyle = Drawing.Drawing2D.DashStyle.Dot
        _AreaSelectRectanglGUI_ExcludeBrushVal = New System.Drawing.Drawing2D.HatchBrush(Drawing.Drawing2D.HatchStyle.LargeCheckerBoard, Color.FromArgb(128, 16, 0, 48), Color.FromArgb(32, 16, 0, 48))
        _AreaSelectRectanglGUI.ExcludeBrush = _AreaSelectRectanglGUI_ExcludeBrushVal

        AddHandler _GuiCanvas.MouseLeave, AddressOf _GuiCanvas_MouseLeave
    End Sub

    ''' <summary>
    ''' Call after the settings change so the undo history limit follows MaxUndoCount.
    ''' </summary>
    Public Sub ChangeOption()
        _UndoRedoManage.MaxListCount = My.Settings.MaxUndoCount
    End Sub
    ''' <summary>
    ''' 元にもどす
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Undo()
        UndoSub()
    End Sub
    ''' <summary>
    ''' 元に戻したものをやり直す
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Redo()
        RedoSub()
    End Sub
    ''' <summary>
    ''' モザイクかける
    ''' </summary>
    ''' <param name="intBlockWidth">モザイク処理で使うブロックサイズX</param>
    ''' <param name="intBlockHeight">モザイク処理で使うブロックサイズY</param>
    ''' <remarks></remarks>
    Public Sub MosaicFilter(ByVal intBlockWidth As Integer, ByVal intBlockHeight As Integer)
        Dim objTargetImage As Bitmap
        Dim objTargetRect As Rectangle
        ' Needs a valid image and block sizes at or above the CConst minimums; otherwise nothing
        ' is filtered and no undo entry is added. The And operator evaluates all three tests.
        If _GUIBitmapImage.ValidImage = True And intBlockWidth >= CConst.MOSIC_BLOCK_WIDTH_MIN And intBlockHeight >= CConst.MOSIC_BLOCK_HEIGHT_MIN Then

            'フィルタ処理する範囲を決定
            Select Case _EditMode
                ' Only in ESelected is the filter limited to the selection; ENormal and ESelecting
                ' filter the whole image.
                Case EEditMode.ESelected
                    objTargetRect = Me._SelectRange
                Case Else
                    objTargetRect = New Rectangle(0, 0, _GUIBitmapImage.Size.Width, _GUIBitmapImage.Size.Height)
            End Select

            '描画イメージを取得
            objTargetImage = _GUIBitmapImage.DisplayImage


            'フィルタ処理して、必要部分のみ範囲内にする
            CGDIDraw.CFilter.Mosaic(objTargetImage, objTargetRect, intBlockWidth, intBlockHeight)

            'キャンバスのリフレッシュ
            _GUIBitmapImage.ForceUpdate()

            'Undo用に現在のデータをセット
            Call SetNewUndoData()
        End If

    End Sub
    ''' <summary>キャンバス上から選択矩形内の切り取った画像を取得する</summary>
    Public Function GetSelectedImage() As Bitmap
        ' Returns Nothing when no image has been loaded.
        If Me._GUIBitmapImage.DisplayImage Is Nothing Then
            Return Nothing
        End If
        Dim objTargetRect As Rectangle

        ' Same rectangle rule as MosaicFilter: the selection in ESelected, otherwise the full
        ' image.
        Select Case _EditMode
            Case EEditMode.ESelected
                objTargetRect = Me._SelectRange
            Case Else
                objTargetRect = New Rectangle(0, 0, _GUIBitmapImage.Size.Width, _GUIBitmapImage.Size.Height)
        End Select

        'キャンバskら、該当イメージをクローンして取得
        Return Me._GUIBitmapImage.GetSubImage(objTargetRect)

    End Function

    ''' <summary>イメージをキャンバスにセット、永続性の保持、戻す・戻すの設定が行われる</summary>
    ''' <param name="objDisplayImage">選択時にきりとったbitampimageデータ</param>
    ''' <param name="objSelectRectangle">きりとった時の選択範囲</param>
    ''' <param name="blnSelectEnabled">選択状態かどうか</param>
    ''' <param name="objWindowInfoList">ウィンドウ情報リスト（再選択用）</param>
    ''' <remarks></remarks>
    Public Sub SetDisplayImage(ByVal objDisplayImage As Bitmap, ByVal objSelectRectangle As Rectangle, ByVal blnSelectEnabled As Boolean, ByVal objWindowInfoList As List(Of CWindowInfo))
        ' Display happens first and the snapshot is recorded afterwards from the same arguments,
        ' so the newest undo entry matches what is on screen.
        SetDisplayImage_WithoutUndoRedo(objDisplayImage, objSelectRectangle, blnSelectEnabled, objWindowInfoList)
        'リストに入れる
        _UndoRedoManage.SetNewObject(New CUndoRedoObject(objDisplayImage, objSelectRectangle, blnSelectEnabled, objWindowInfoList))
    End Sub

    ''' <summary>キャンバス上の表示位置と拡大率を同時に変更</summary>
    ''' <param name="objImagePosition">新しいズームの拡大率</param>
    ''' <param name="objScreenPosition">マウスの位置をクライアント座標に変換した座標</param>
    ''' <remarks></remarks>
    Public Sub SetDisplayPosition(ByVal objImagePosition As Point, ByVal objScreenPosition As Point)
        _GuiCanvas.SetDisplayPosition(objImagePosition, objScreenPosition)
    End Sub
    ''' <summary>キャンバス上の表示位置を変更</summary>
    ''' <param name="objImagePosition">新しいズームの拡大率</param>
    ''' <remarks></remarks>
    Public Sub SetDisplayPosition(ByVal objImagePosition As Point)
        _GuiCanvas.SetDisplayPosition(objImagePosition)
    End Sub

    ''' <summary>全体を選択</summary>
    ''' <remarks></remarks>
    Public Sub SelectAll()
        ' The rectangle starts at the origin and has the canvas image size, so the clipping in
        ' EnableSelectBox leaves it unchanged.
        Dim objRect As Rectangle
        If Me._GUIBitmapImage.DisplayImage IsNot Nothing Then
            objRect.X = 0
            objRect.Y = 0
            objRect.Size = _GuiCanvas.ImageSize
            Call EnableSelectBox(objRect)
        End If
    End Sub

    ''' <summary>選択範囲を設定</summary>
    ''' <param name="objSelectionArea">選択範囲</param>
    ''' <remarks></remarks>
    Public Sub SelectArea(ByVal objSelectionArea As Rectangle)
        If Me._GUIBitmapImage.DisplayImage IsNot Nothing Then
            ' The rectangle is in image coordinates and may have a negative width or height;
            ' EnableSelectBox normalizes it. The undo entry is recorded even when clipping empties
            ' it and the box is disabled.
            Call EnableSelectBox(objSelectionArea)
            Call SetNewUndoData()
        End If
    End Sub
    ''' <summary>セレクト操作を開始する</summary>
    ''' <remarks></remarks>
    Public Sub StartSelectOperation()
        Call StartSelectBox()
    End Sub
    ''' <summary>セレクト操作を無効にする</summary>
    ''' <remarks></remarks>
    Public Sub DisableSelectOperation()
        Call DisableSelectBox()
    End Sub
    ''' <summary>ズーム変更（順番に）</summary>
    ''' <param name="objMousePos">クライアント座標におけるマウス位置</param>
    ''' <param name="intMoveIndex">配列の移動回数</param>
    ''' <remarks></remarks>
    Public Sub ZoomChange(ByVal objMousePos As Point, ByVal intMoveIndex As Integer)
        ' intMoveIndex counts steps through _ZoomValues: +1 is the next larger step, -1 the next
        ' smaller.
        Call ZoomChangeSub(objMousePos, intMoveIndex)
    End Sub
    ''' <summary>ズーム変更（任意、実値）</summary>
    ''' <param name="argDisplayRatio">変更後の縮小率</param>
    ''' <remarks></remarks>
    Public Sub ZoomChange(ByVal argDisplayRatio As Decimal)
        Call ZoomChangeSub(argDisplayRatio)
    End Sub

    ''' <summary>プレビューの更新</summary>
    ''' <remarks></remarks>
    Public Sub RefrashPreview()
        Call RefrashPreviewSub()
    End Sub
    ''' <summary>キーダウンイベント発生時再選択判定を行う</summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">_GuiCanvas_KeyDownと同じEventArgs</param>
    ''' <remarks></remarks>
    Public Sub CheckKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Call CheckKeyDownSub(sender, e)
    End Sub
    ''' <summary>キーアップイベント発生時再選択判定を行う</summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">_GuiCanvas_KeyDownと同じEventArgs</param>
    ''' <remarks></remarks>
    Public Sub CheckKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        Call CheckKeyUpSub(sender, e)
    End Sub

    ''' <summary>フォームロードイベント</summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">標準FormLoadeイベント</param>
    ''' <remarks></remarks>
    Private Sub CCaptureImageCanvas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both flags were set during construction; clearing them here enables scrollbar syncing
        ' and preview updates from now on.
        Me._blnUpdatingPreview = False
        Me._blnFormLoading = False
    End Sub


    Private Sub CCaptureImageCanvas_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the pens, brushes, cursor and undo manager created in the constructor.
        Call CSafeDispose.SafeDispose(_SelectBoxGUI_ExcludeBrushVal)
        Call CSafeDispose.SafeDispose(_ReselectRectangleGUI_PenVal)
        Call CSafeDispose.SafeDispose(_AreaSelectRectanglGUI_PenVal)
        Call CSafeDispose.SafeDispose(_AreaSelectRectanglGUI_ExcludeBrushVal)
        Call CSafeDispose.SafeDispose(_MoveHandCursor)
        Call CSafeDispose.SafeDispose(_UndoRedoManage)
    End Sub
    '------------------------------------------------------------------
    'Undoリスト
    '-----------------------------------------------------------------


    'Undoリス関連

    ''' <summary>エリア選択をカンセルした時のイベント（表示位置までもどしたり）</summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="argOperationCondition">エリア選択可能状態かどうか</param>
    ''' <remarks></remarks>
    Private Sub _AreaSelectRectanglGUI_EvOperationModeChanged(ByVal sender As Object, ByVal argOperationCondition As CAreaSelectRectangle.EOperationMode) Handles _AreaSelectRectanglGUI.EvOperationModeChanged
        ' When the area-select rectangle reports ECancelSelectPos, its ImageRectangle becomes the
        ' selection; every other mode is ignored here.
        Select Case argOperationCondition
            Case CAreaSelectRectangle.EOperationMode.ECancelSelectPos
                Call EnableSelectBox(Me._AreaSelectRectanglGUI.ImageRectangle)
        End Select

    End Sub

    ''' <summary>
    ''' キャンバスでズームマウスダウン時に表示位置が変更されたときのイベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="DisplayPositioOld">旧位置</param>
    ''' <param name="DisplayPositioNew">新位置</param>
    ''' <remarks></remarks>
    Private Sub _GuiCanvas_EvDisplayPositionChanged(ByVal sender As Object, ByVal DisplayPositioOld As System.Drawing.Point, ByVal DisplayPositioNew As System.Drawing.Point) Handles _GuiCanvas.EvDisplayPositionChanged
        ' Scrollbars and overlays are resynced before the host hears about the change, so
        ' listeners see a consistent control.
        Call RefrashPreviewSub()
        RaiseEvent EvDisplayPositionChanged(Me, DisplayPositioOld, DisplayPositioNew)
    End Sub
    ''' <summary>
    ''' キャンバスでズーム率（拡大縮小）が変更された時のイベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="DisplayRatioOld">旧拡大率</param>
    ''' <param name="DisplayRatioNew">新拡大率</param>
    ''' <remarks></remarks>
    Private Sub _GuiCanvas_EvDisplayRatioChanged(ByVal sender As Object, ByVal DisplayRatioOld As System.Decimal, ByVal DisplayRatioNew As System.Decimal) Handles _GuiCanvas.EvDisplayRatioChanged
        Call RefrashPreviewSub()
        RaiseEvent EvDisplayRatioChanged(Me, DisplayRatioOld, DisplayRatioNew)
    End Sub

    ''' <summary>キーダウンイベント発生時再選択判定を行う</summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">_GuiCanvas_KeyDownと同じEventArgs</param>
    ''' <remarks></remarks>
    Private Sub _GuiCanvas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _GuiCanvas.KeyDown
        ' Key events re-evaluate the reselect mark at the last mouse position, so pressing or
        ' releasing Shift shows or hides it without the mouse moving.
        Call CheckKeyDownSub(sender, e)
    End Sub
    ''' <summary>キーアップイベント発生時再選択判定を行う</summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">_GuiCanvas_KeyDownと同じEventArgs</param>
    ''' <remarks></remarks>
    Private Sub _GuiCanvas_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _GuiCanvas.KeyUp
        Call CheckKeyUpSub(sender, e)
    End Sub

    Private Sub _GuiCanvas_MouseDown(ByVal sender As Object, ByVal e As CustomGUI.CGUIMouseEventArgs) Handles _GuiCanvas.MouseDownWithCancel
        ' Stored so that the key handlers can use it later.
        _pCanvasMousePos = e.Location
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' A left click commits a shown reselect mark if Shift is down; a right click only
                ' updates the stored position.
                Call ReselectConfirm()
            Case Windows.Forms.MouseButtons.Right
        End Select
    End Sub

    Private Sub _GuiCanvas_MouseMove(ByVal sender As Object, ByVal e As CustomGUI.CGUIMouseEventArgs) Handles _GuiCanvas.MouseMoveWithCancel
        _pCanvasMousePos = e.Location

        '再選択の判定
        ReselectWindowControl(_pCanvasMousePos)
    End Sub

    Private Sub _GuiCanvas_MouseUp(ByVal sender As Object, ByVal e As CustomGUI.CGUIMouseEventArgs) Handles _GuiCanvas.MouseUpWithCancel
        _pCanvasMousePos = e.Location
    End Sub

    ''' <summary>キャンバスからマウスが出た場合は再選択マークを消す</summary>
    Private Sub _GuiCanvas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A position outside the canvas makes DrawReselectWindow hide the mark.
        _pCanvasMousePos = New Point(-1, -1)
        Call ReselectWindowControl(_pCanvasMousePos)
    End Sub

    ''' <summary>キャンバスのサイズが変わったら</summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">サイズ変更イベント</param>
    ''' <remarks></remarks>
    Private Sub _GuiCanvas_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _GuiCanvas.SizeChanged
        ' A new canvas size changes how much image is visible, so scrollbar ranges and visibility
        ' must be recomputed.
        Call RefrashPreview()
    End Sub

    ''' <summary>セレクトボックスのサイズ、ポジションが変わった場合</summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">マウスイベント</param>
    ''' <remarks></remarks>
    Private Sub _TrimBox_GripHandleMouseUp(ByVal sender As CBoxSelectBasic, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _SelectBoxGUI.GripHandleMouseUp
        ' Only a left-button release commits the resized box.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim objCanvasDispRect As Rectangle      'キャンバス上の表示上の枠
            Dim objCanvasImageRect As Rectangle     'キャンバス上のイメージデータでの枠
            ' The box reports display pixels, but _SelectRange must stay in image pixels. The
            ' rectangle is converted, and the box is then redrawn from the converted value so that
            ' box and range agree.
            objCanvasDispRect = _SelectBoxGUI.GetAbsMouseArea
            'キャンバス上のイメージの位置に変換
            objCanvasImageRect = _GuiCanvas.ConvRectangleDispToImage(objCanvasDispRect, _GuiCanvas.DisplayRatio)
            '変換された矩形を再度変換して、小数点面の誤差を統一
            objCanvasDispRect = _GuiCanvas.ConvRectangleImageToDisp(objCanvasImageRect, _GuiCanvas.DisplayRatio)
            'セットする
            _SelectBoxGUI.SetRectangle(objCanvasDispRect)
            'キャプチャー範囲の変更
            Me._SelectRange = objCanvasImageRect
            'プレビューも変更
            RefrashPreviewSub()
            'undo登録
            Call SetNewUndoData()

        End If

    End Sub
    ''' <summary>横スクロールバーのスクロールバー変更時</summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">API標準のイベントハンドラ</param>
    ''' <remarks></remarks>
    Private Sub objHScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles objHScrollBar.ValueChanged
        ' The flag check keeps the Value changes that UpdateScrollBar makes from being fed back
        ' into the canvas position.
        If Me._blnUpdatingPreview = False Then
            'キャンバスの表示位置を移動
            Me._GuiCanvas.SetDisplayPosition(New Point(Me.objHScrollBar.Value, Me.objVScrollBar.Value))
        End If
    End Sub
    ''' <summary>縦スクロールバーのスクロールバー変更時</summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">API標準のイベントハンドラ</param>
    ''' <remarks></remarks>
    Private Sub objVScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles objVScrollBar.Scroll
        ' The vertical bar listens to Scroll, which fires on user scrolling but not when code sets
        ' Value. It fires before Value changes, so the new position is the event's NewValue.
        If Me._blnUpdatingPreview = False Then
            'キャンバスの表示位置を移動
            Me._GuiCanvas.SetDisplayPosition(New Point(Me.objHScrollBar.Value, e.NewValue))
        End If
    End Sub

    ''' <summary>イメージをキャンバスにセット、永続性の保持、戻す・戻すの設定は行われない</summary>
    ''' <param name="objDisplayImage">選択時にきりとったbitampimageデータ</param>
    ''' <param name="objSelectRectangle">きりとった時の選択範囲</param>
    ''' <param name="blnSelectEnabled">選択状態かどうか</param>
    ''' <param name="objWindowInfoList">ウィンドウ情報リスト（再選択用）</param>
    ''' <remarks></remarks>
    Private Sub SetDisplayImage_WithoutUndoRedo(ByVal objDisplayImage As Bitmap, ByVal objSelectRectangle As Rectangle, ByVal blnSelectEnabled As Boolean, ByVal objWindowInfoList As List(Of CWindowInfo))
        'イメージのURURUをクリア
        SetDisplayImageCore(objDisplayImage, objSelectRectangle, blnSelectEnabled, objWindowInfoList)

        'スクロールバーの値を初期化(キャンバスの表示位置にはまだ移動しない）
        Me.objHScrollBar.Value = 0
        ' Both bars are reset before the new zoom is applied. Only the horizontal handler listens
        ' to ValueChanged, so only these code-driven writes can reach it; the final
        ' SetDisplayPosition call sets the actual position either way.
        Me.objVScrollBar.Value = 0

        Me.objHScrollBar.LargeChange = 0
        Me.objVScrollBar.LargeChange = 0

        '仮にtrueにしないとスクロールバーを変更できない
        Me.objVScrollBar.Enabled = True
        Me.objHScrollBar.Enabled = True

        'イメージの縮小率の設定（イメージが範囲内に収まるか、取得範囲のイメージが大きくなるように）
        Dim decDisplayRatio As Decimal
        Dim decXRatio As Decimal
        Dim decYRatio As Decimal
        Dim intImagePosX As Integer
        Dim intImagePosY As Integer

        ' Fits the whole image when there is no selection or when CaptureTimeZoomAll is on;
        ' otherwise it zooms onto the selection.
        If blnSelectEnabled = False Or My.Settings.CaptureTimeZoomAll = True Then   'ブロックの分異す箇所にこの処理があって上んだが仕方がない

            'イメージ全体を内側に収める場合
            decXRatio = _GuiCanvas.ScreenSize.Width / objDisplayImage.Width
            decYRatio = _GuiCanvas.ScreenSize.Height / objDisplayImage.Height
            ' The smaller ratio is taken so both dimensions fit. For example, an 800x600 screen
            ' and a 1600x900 image give 0.5 and about 0.667, so 0.5 is used and the image is drawn
            ' at 800x450.
            If decXRatio < decYRatio Then
                decDisplayRatio = decXRatio
            Else
                decDisplayRatio = decYRatio
            End If
            intImagePosX = 0
            intImagePosY = 0
        Else

            '選択されている場所が大きくなる場合
            decXRatio = _GuiCanvas.ScreenSize.Width / (objSelectRectangle.Width * CConst.CAPTURE_TIME_ZOOM_DISP_RATIO)
            decYRatio = _GuiCanvas.ScreenSize.Height / (objSelectRectangle.Height * CConst.CAPTURE_TIME_ZOOM_DISP_RATIO)
            If decXRatio < decYRatio Then
                decDisplayRatio = decXRatio
            Else
                decDisplayRatio = decYRatio
            End If

            ' ScreenSize divided by the ratio is the visible extent in image pixels. Half of what
            ' is left around the selection is taken from its left edge, which centers it. At ratio
            ' 1 with an 800-wide screen and a selection at Left 500, Width 200: 500 - (800-200)/2
            ' = 200. The result is converted to Integer.
            intImagePosX = objSelectRectangle.Left - (((_GuiCanvas.ScreenSize.Width / decDisplayRatio) - objSelectRectangle.Width) / 2)
            intImagePosY = objSelectRectangle.Top - (((_GuiCanvas.ScreenSize.Height / decDisplayRatio) - objSelectRectangle.Height) / 2)
            'Minusの場合の変換
            If intImagePosX < 0 Then intImagePosX = 0
            ' Only negative values are clamped here.
            If intImagePosY < 0 Then intImagePosY = 0
        End If

        'キャンバスの表示位置を移動
        _GuiCanvas.SetDisplayPosition(New Point(intImagePosX, intImagePosY), decDisplayRatio)

    End Sub
    ''' <summary>イメージをキャンバスにセット</summary>
    ''' <param name="objDisplayImage">選択時にきりとったbitampimageデータ</param>
    ''' <param name="objSelectRectangle">きりとった時の選択範囲</param>
    ''' <param name="blnSelectEnabled">選択状態かどうか</param>
    ''' <param name="objWindowInfoList">ウィンドウ情報リスト（再選択用）</param>
    ''' <remarks></remarks>
    Private Sub SetDisplayImageCore(ByVal objDisplayImage As Bitmap, ByVal objSelectRectangle As Rectangle, ByVal blnSelectEnabled As Boolean, ByVal objWindowInfoList As List(Of CWindowInfo))


        '再選択カーソルに戻す
        Me._GuiCanvas.Cursor = _MoveHandCursor
        'イメージのクリア

        If objDisplayImage Is Nothing Then   'キャンバスにキャプチャしたイメージを描画
            ' A Nothing image only hides the bitmap layer; DisplayImage and ImageSize are not
            ' reassigned.
            _GUIBitmapImage.Visible = False
        Else
            _GUIBitmapImage.DisplayImage = objDisplayImage
            _GUIBitmapImage.DisplayLocation = New Point(0, 0)
            _GUIBitmapImage.Visible = True
            ' The canvas image size follows the bitmap, and all clipping and scrollbar
            ' calculations read it.
            _GuiCanvas.ImageSize = _GUIBitmapImage.Size
        End If

        '表示しているイメージより範囲外にExitしている場合
        If Me._GuiCanvas.ImagePosition.X >= _GuiCanvas.ImageSize.Width Or Me._GuiCanvas.ImagePosition.Y >= _GuiCanvas.ImageSize.Height Then
            _GuiCanvas.SetDisplayPosition(New Point(0, 0))
        End If

        '再選択イメージを初期化
        Me._objReselectRect.X = -1

        'ウィンドウ情報リストを更新
        Me._WindowInfoList = objWindowInfoList

        '選択範囲を表示する場合
        If blnSelectEnabled = True Then
            '選択範囲のセット
            Call Me.EnableSelectBox(objSelectRectangle)
        Else
            '選択解除の場合
            Call Me.DisableSelectBox()
        End If
    End Sub

    ''' <summary>Undoデータのセットのページがわ操作</summary>
    Private Sub SetNewUndoData()

        ' ESelecting counts as unselected, so a snapshot taken during an area drag restores with
        ' no selection box.
        Dim blnSelected As Boolean
        Select Case Me._EditMode
            Case EEditMode.ENormal, EEditMode.ESelecting
                blnSelected = False
            Case EEditMode.ESelected
                blnSelected = True
        End Select
        ' The snapshot holds the current DisplayImage reference, _SelectRange, the selected flag
        ' and the window list.
        Dim objUndoRedoData As CUndoRedoObject = New CUndoRedoObject(Me._GUIBitmapImage.DisplayImage, Me._SelectRange, blnSelected, Me._WindowInfoList)
        _UndoRedoManage.SetNewObject(objUndoRedoData)
    End Sub

    Private Sub UndoSub()

        Dim objUndoRedoData As CUndoRedoObject
        Dim blnResult As Boolean

        ' Undo reports success through the ByRef flag; when it is False (nothing to undo), the
        ' display is left untouched.
        objUndoRedoData = _UndoRedoManage.Undo(blnResult)
        If blnResult = True Then


            'Undoデータを反映
            Call SetDisplayImageCore _
            (objUndoRedoData.BitmapImage, objUndoRedoData.SelectRectangle, objUndoRedoData.SelectRectangleEnabled, objUndoRedoData.WindowInfoList)
        End If
    End Sub

    Private Sub RedoSub()


        Dim objUndoRedoData As CUndoRedoObject
        Dim blnResult As Boolean

        ' Same pattern as UndoSub: a False flag means nothing to redo, and replay goes through
        ' SetDisplayImageCore.
        objUndoRedoData = _UndoRedoManage.Redo(blnResult)

        If blnResult = True Then

            'Undoデータを反映
            Call SetDisplayImageCore _
            (objUndoRedoData.BitmapImage, objUndoRedoData.SelectRectangle, objUndoRedoData.SelectRectangleEnabled, objUndoRedoData.WindowInfoList)
        End If
    End Sub


    ''' <summary>エリア選択操作を開始する</summary>
    Private Sub StartSelectBox()

        '通常のイメージ上のセレクトボックスは表示しないようにする
        _SelectBoxGUI.Visible = False

        'エリア選択を開始し、プレビューの更新をおこなう

        'エリア選択を開始
        Me._AreaSelectRectanglGUI.Start()

        'プレビューを更新
        Call RefrashPreview()

        'エリア選択が可能な状態なので、編集モードを変更
        Call Me.SetEditMode(EEditMode.ESelecting)
    End Sub

    ''' <summary>
    ''' Normalizes the rectangle to a positive size, clips it to the image, then either shows the
    ''' box in ESelected or falls back to ENormal when nothing remains.
    ''' </summary>
    Private Sub EnableSelectBox(ByVal objSelectBoxRect As Rectangle)

        'レイアウト処理の抑止
        Me._GuiCanvas.SuspendLayout()

        'エリア選択表示を非表示にする
        _AreaSelectRectanglGUI.Cancel()


        '選択範囲をセット（左上を原点とする）
        If objSelectBoxRect.Width < 0 Then      '幅がマイナスの場合
            ' Negative width means the rectangle was dragged leftward. For example, X=100 and
            ' Width=-40 become X=60 and Width=40.
            _SelectRange.X = objSelectBoxRect.X - (0 - objSelectBoxRect.Width)
            _SelectRange.Width = 0 - objSelectBoxRect.Width
        Else
            _SelectRange.X = objSelectBoxRect.X
            _SelectRange.Width = objSelectBoxRect.Width
        End If

        If objSelectBoxRect.Height < 0 Then      '幅がマイナスの場合
            _SelectRange.Y = objSelectBoxRect.Y - (0 - objSelectBoxRect.Height)
            _SelectRange.Height = 0 - objSelectBoxRect.Height
        Else
            _SelectRange.Y = objSelectBoxRect.Y
            _SelectRange.Height = objSelectBoxRect.Height
        End If


        ' Clipping on the left: with X=-10 and Width=50, the 10 pixels outside are removed, giving
        ' X=0 and Width=40.
        If _SelectRange.X < 0 Then
            _SelectRange.Width = _SelectRange.Width - (0 - _SelectRange.X)
            _SelectRange.X = 0
        End If

        ' Clipping on the right, for an image 200 wide: X=250 gives Width 0, and X=180 with Width
        ' 50 becomes Width 20.
        If _SelectRange.X >= _GuiCanvas.ImageSize.Width Then
            _SelectRange.Width = 0
        ElseIf (_SelectRange.X + _SelectRange.Width) > _GuiCanvas.ImageSize.Width Then
            _SelectRange.Width = _GuiCanvas.ImageSize.Width - _SelectRange.X
        End If

        If _SelectRange.Y < 0 Then
            _SelectRange.Height = _SelectRange.Height - (0 - _SelectRange.Y)
            _SelectRange.Y = 0
        End If

        If _SelectRange.Y >= _GuiCanvas.ImageSize.Height Then
            _SelectRange.Height = 0
        ElseIf (_SelectRange.Y + _SelectRange.Height) > _GuiCanvas.ImageSize.Height Then
            _SelectRange.Height = _GuiCanvas.ImageSize.Height - _SelectRange.Y
        End If

        ' A rectangle with no area after clipping disables the selection instead of showing an
        ' empty box.
        If _SelectRange.Width <= 0 Or _SelectRange.Height <= 0 Then
            DisableSelectBox()
        Else
            _SelectBoxGUI.Visible = True
            'プレビューを更新
            Call RefrashPreview()

            '選択されている状態なので、編集モードを変更
            Call Me.SetEditMode(EEditMode.ESelected)
        End If

        'レイアウト処理の再開
        Me._GuiCanvas.ResumeLayout()
    End Sub


    ''' <summary>エリア選択を無効にする</summary>
    Private Sub DisableSelectBox()

        ' _SelectRange is not cleared, so GetSelectedImage and MosaicFilter switch back to the
        ' whole image only through the ENormal mode.
        _SelectBoxGUI.Visible = False       'セレクトボックスを非表示にする


        'プレビューを更新
        Call RefrashPreview()

        '選択されていない状態なので、編集モードを変更
        Call Me.SetEditMode(EEditMode.ENormal)

    End Sub


    ''' <summary>ズーム変更</summary>
    ''' <param name="objMousePos">クライアント座標におけるマウス位置</param>
    ''' <param name="intMoveIndex">配列の移動回数</param>
    ''' <remarks></remarks>
    Private Sub ZoomChangeSub(ByVal objMousePos As Point, ByVal intMoveIndex As Integer)

        '再帰処理を禁止する
        If CRecursiveCall.Enter(_RecallLockObject_ZoomChange) = True Then


            Dim decZoomRatio As Decimal
            Dim decZoomTargetRatio As Decimal



            Dim intZoomItemCount As Integer     '縮小率選択配列の数
            Dim intMovePos As Integer           '配列の変更前の位置

            'シチュボタンの縮小率とズームアイテムの一致
            intMovePos = _ZoomValues.Length - 1
            ' Finds the first step at or above the current ratio, which assumes ascending order.
            ' With {0.25, 0.5, 1, 2} and a current ratio of 0.75, the index is 2; +1 gives 2 and
            ' -1 gives 0.5.
            For intZoomItemCount = 0 To _ZoomValues.Length - 1
                decZoomRatio = _ZoomValues(intZoomItemCount)
                If decZoomRatio >= Me._GuiCanvas.DisplayRatio Then
                    intMovePos = intZoomItemCount
                    Exit For
                End If
            Next

            '移動する
            intMovePos += intMoveIndex

            ' The result is clamped to the array, so a move of -5 from index 2 stops at index 0.
            If intMovePos < 0 Then
                intMovePos = 0
            ElseIf intMovePos >= _ZoomValues.Length Then
                intMovePos = _ZoomValues.Length - 1
            End If


            '新しい縮小率と座標を取得
            '縮小率
            decZoomTargetRatio = _ZoomValues(intMovePos)


            Call _GuiCanvas.SetDisplayRatio(objMousePos, decZoomTargetRatio)

            '再帰抑止をはずす
            Call CRecursiveCall.Leave(_RecallLockObject_ZoomChange)
        End If


    End Sub

    ''' <summary>ズーム変更</summary>
    ''' <param name="argDisplayRatio">変更後の縮小率</param>
    ''' <remarks></remarks>
    Private Sub ZoomChangeSub(ByVal argDisplayRatio As Decimal)

        '再帰処理を禁止する
        If CRecursiveCall.Enter(_RecallLockObject_ZoomChange) = True Then

            Dim objClientCenterPoint As Point           'クライアント座標におけるクライアントの真ん中
            Dim objImagePositionCenterPoint As Point    'イメージ座標におけるクライアントの真ん中
            ' The center of the control's client area is the fixed point for this zoom.
            objClientCenterPoint.X = CInt(_GuiCanvas.Width / 2)
            objClientCenterPoint.Y = CInt(_GuiCanvas.Height / 2)
            ' Image point under that center, computed at the current ratio.
            objImagePositionCenterPoint = _GuiCanvas.ConvPointDispToImage(objClientCenterPoint, _GuiCanvas.DisplayRatio)

            ' The same image point is placed at the same client point under the new ratio, so the
            ' zoom is centered. For example, if image point (1000,700) sits at client (400,300) at
            ' ratio 1, it stays there at ratio 2.
            Call _GuiCanvas.SetDisplayPosition(objImagePositionCenterPoint, objClientCenterPoint, argDisplayRatio)

            '再帰抑止をはずす
            Call CRecursiveCall.Leave(_RecallLockObject_ZoomChange)
        End If


    End Sub

    ''' <summary> プレビューの更新処理 </summary>
    Private Sub RefrashPreviewSub()
        ' A scrollbar write can move the canvas, which raises the position event and calls this
        ' method again; the flag drops that nested call.
        If Me._blnUpdatingPreview = False Then
            '再帰を禁止
            Me._blnUpdatingPreview = True

            ' Finally clears the flag even if an update throws, so later refreshes are not
            ' blocked.
            Try

                'スクロールバーの表示を更新
                Call Me.UpdateScrollBar()


                'キャンバスのイメージを再描画
                Call Me.RefreshImageCanvas()


            Finally
                Me._blnUpdatingPreview = False
            End Try
        End If
    End Sub


    ''' <summary>スクロールバーの表示を更新</summary>
    Private Sub UpdateScrollBar()
        Dim objDispSize As Size

        'フォームがロード中の場合は処理しない
        If Me._blnFormLoading = True Then
            Exit Sub
        End If
        '描画中のイメージがない場合
        If Me._GUIBitmapImage.DisplayImage Is Nothing Then
            Exit Sub
        End If

        ' Visible area in image pixels: an 800-pixel-wide screen at ratio 0.5 shows 1600 image
        ' pixels.
        objDispSize = _GuiCanvas.ConvSizeDispToImage(_GuiCanvas.ScreenSize, _GuiCanvas.DisplayRatio)


        '横スクロールバーの再設定
        objHScrollBar.Value = 0
        ' LargeChange equal to the visible extent makes the thumb proportional to the visible part
        ' of the image.
        objHScrollBar.LargeChange = objDispSize.Width
        ' User scrolling stops at Maximum - LargeChange + 1, here ImageSize.Width - visible width
        ' + 2.
        objHScrollBar.Maximum = _GuiCanvas.ImageSize.Width + 1
        objHScrollBar.Value = _GuiCanvas.ImagePosition.X
        ' The bar is hidden when the whole width is already visible.
        If _GuiCanvas.ImageSize.Width <= objDispSize.Width Then
            objHScrollBar.Visible = False
        Else
            objHScrollBar.Visible = True
        End If

        '縦スクロールバーの再設定
        objVScrollBar.Value = 0
        objVScrollBar.LargeChange = objDispSize.Height
        objVScrollBar.Maximum = _GuiCanvas.ImageSize.Height + 1
        ' Set while _blnUpdatingPreview is True, so the scrollbar handlers ignore this write.
        objVScrollBar.Value = _GuiCanvas.ImagePosition.Y
        If _GuiCanvas.ImageSize.Height <= objDispSize.Height Then
            objVScrollBar.Visible = False
        Else
            objVScrollBar.Visible = True
        End If

    End Sub


    ''' <summary>キャンバスのGUIイメージを再描画</summary>
    Private Sub RefreshImageCanvas()
        '描画中のイメージがない場合
        If Me._GUIBitmapImage.DisplayImage Is Nothing Then
            Exit Sub
        End If

        'セレクトボックスを更新
        If _SelectBoxGUI.Visible = True Then

            'セレクト処理
            'コンバート処理
            Dim objMoveArea As Rectangle
            Dim objRect As Rectangle
            objMoveArea.Location = _GuiCanvas.ConvPointImageToDisp(New Point(0, 0))
            objMoveArea.Size = _GuiCanvas.ConvSizeImageToDisp(_GuiCanvas.ImageSize)
            objRect = _GuiCanvas.ConvRectangleImageToDisp(_SelectRange)
            _SelectBoxGUI.MoveArea = objMoveArea
            _SelectBoxGUI.SetRectangle(objRect)
        End If
        'キャンバスのリフレッシュ
        _GuiCanvas.Refresh()

    End Sub

    ''' <summary>キーダウンイベント発生時再選択判定を行う</summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">_GuiCanvas_KeyDownと同じEventArgs</param>
    ''' <remarks></remarks>
    Private Sub CheckKeyDownSub(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Uses the stored mouse position because KeyEventArgs carries none.
        Call ReselectWindowControl(_pCanvasMousePos)
    End Sub
    ''' <summary>キーアップイベント発生時再選択判定を行う</summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">_GuiCanvas_KeyDownと同じEventArgs</param>
    ''' <remarks></remarks>
    Private Sub CheckKeyUpSub(ByVal sender As Object, ByVal e As KeyEventArgs)
        Call ReselectWindowControl(_pCanvasMousePos)
    End Sub

    ''' <summary>再選択処理</summary>
    ''' <param name="objPointDisp">表示座標</param>
    ''' <remarks></remarks>
    Private Sub ReselectWindowControl(ByVal objPointDisp As Point)
        ' All three EEditMode values reach DrawReselectWindow.
        Select Case Me._EditMode
            Case EEditMode.ENormal, EEditMode.ESelecting, EEditMode.ESelected
                Call DrawReselectWindow(_pCanvasMousePos)
        End Select
    End Sub

    ''' <summary>
    ''' 再選択ウィンドウの描画
    ''' </summary>
    ''' <param name="objPointDisp">クライアント座標</param>
    Private Sub DrawReselectWindow(ByVal objPointDisp As Point)
        ' Static locals in an instance method persist per instance across calls. They remember the
        ' last decision and display rectangle, so the overlay is touched only when either changes.
        Static blnFlag As Boolean = False
        Static objDispRectOld As Rectangle = Nothing
        Dim objDispRect As Rectangle

        With Me
            ' Runs only with a non-empty window list and a loaded image.
            If .WindowInfoList IsNot Nothing AndAlso .WindowInfoList.Count > 0 AndAlso _GUIBitmapImage.DisplayImage IsNot Nothing Then

                'イメージ座標取得
                Dim objPointImage As Point = _GuiCanvas.ConvPointDispToImage(objPointDisp, _GuiCanvas.DisplayRatio)
                '選択エリアの取得
                Dim objImageRect As Rectangle = .PrevImageRectFromPoint(objPointImage)
                'キャプチャイメージの大きさでコーナーカット
                '４分の１等で表示されて着る場合幅がますなのでその値を四捨五入しないとだめ

                If objImageRect.X < 0 Then
                    objImageRect.Width = objImageRect.Width - (0 - objImageRect.X)
                    objImageRect.X = 0
                End If

                If objImageRect.X >= _GuiCanvas.ImageSize.Width Then
                    objImageRect.Width = 0
                ElseIf (objImageRect.X + objImageRect.Width) > _GuiCanvas.ImageSize.Width Then
                    objImageRect.Width = _GuiCanvas.ImageSize.Width - objImageRect.X
                End If

                If objImageRect.Y < 0 Then
                    objImageRect.Height = objImageRect.Height - (0 - objImageRect.Y)
                    objImageRect.Y = 0
                End If

                If objImageRect.Y >= _GuiCanvas.ImageSize.Height Then
                    objImageRect.Height = 0
                ElseIf (objImageRect.Y + objImageRect.Height) > _GuiCanvas.ImageSize.Height Then
                    objImageRect.Height = _GuiCanvas.ImageSize.Height - objImageRect.Y
                End If
                Dim blnPrevRectFlag As Boolean 'リセレクト矩形を表示するかどうかのフラグ
                ' The mark is shown only when all three hold: the clipped rectangle has area, the
                ' pointer is inside the canvas, and Shift is held.
                If objImageRect.Width <= 0 Or objImageRect.Height <= 0 Then
                    blnPrevRectFlag = False
                Else
                    '表示座標を取得

                    objDispRect = _GuiCanvas.ConvRectangleImageToDisp(objImageRect, _GuiCanvas.DisplayRatio)

                    ' The (-1,-1) set on MouseLeave fails this test, which hides the mark.
                    If objPointDisp.X < 0 Or objPointDisp.Y < 0 Or objPointDisp.X >= _GuiCanvas.Size.Width Or objPointDisp.Y >= _GuiCanvas.Size.Height Then
                        blnPrevRectFlag = False
                    Else


                        '再選択イメージ表示フラグON
                        If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                            blnPrevRectFlag = True
                        Else
                            blnPrevRectFlag = False
                        End If
                    End If
                End If

                'キャプチャーウィンドウ再度表示
                If blnPrevRectFlag <> blnFlag Or objDispRect <> objDispRectOld Then
                    If blnPrevRectFlag = True Then
                        ' Stored for ReselectConfirm, which turns it into the selection on a
                        ' Shift-click.
                        Me._objReselectRect = objImageRect

                        '現在のオブジェクトより大きい矩形（Width,Heightがオブジェクトのと違う）もしくは現在表示されていない場合
                        If Me._ReselectRectangleGUI.Rectangle <> objDispRect Or Me._ReselectRectangleGUI.Visible = False Then
                            'キャンバスに表示
                            Me._ReselectRectangleGUI.Rectangle = objDispRect
                            Me._ReselectRectangleGUI.Visible = True
                            Me._ReselectRectangleGUI.Refresh()
                        End If
                    Else
                        ' X = -1 tells ReselectConfirm there is nothing to commit.
                        Me._objReselectRect.X = -1

                        '表示されている場合
                        If Me._ReselectRectangleGUI.Visible = True Then
                            'キャンバスから表示を消す
                            Me._ReselectRectangleGUI.Visible = False
                            Me._ReselectRectangleGUI.Refresh()
                        End If
                    End If
                End If
                ' Remembered for the next comparison whether or not anything was redrawn.
                blnFlag = blnPrevRectFlag
                objDispRectOld = objDispRect
            End If


        End With

    End Sub

    Private Sub ReselectConfirm()

        Select Case Me._EditMode
            Case EEditMode.ENormal, EEditMode.ESelecting, EEditMode.ESelected

                ' Shift must still be down at click time, not just while the mark was drawn.
                If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                    ' X >= 0 means DrawReselectWindow showed a mark at its last evaluation.
                    If Me._objReselectRect.X >= 0 Then
                        ' The recorded window's image rectangle becomes the selection and an undo
                        ' entry is added.
                        Call EnableSelectBox(Me._objReselectRect)
                        Call SetNewUndoData()
                        Call RefrashPreview()

                    End If

                End If
        End Select

    End Sub

    ''' <summary>
    ''' 再選択用矩形の取得（クライアント座標）
    ''' </summary>
    ''' <param name="objPoint">クライアント座標系</param>
    ''' <returns>Rectangle</returns>
    ''' <remarks></remarks>
    Private Function PrevImageRectFromPoint(ByVal objPoint As Point) As Rectangle
        ' Receives image coordinates from DrawReselectWindow, and the returned BorderRectangle is
        ' treated as an image rectangle there.
        If Me._WindowInfoList IsNot Nothing Then
            Dim blnFoundMouseOverWindow As Boolean = False
            ' The Win32 WS_VISIBLE style bit; windows without it are skipped.
            Const WS_VISIBLE As Integer = &H10000000
            For Each objWindowInfoVal As CWindowInfo In Me._WindowInfoList
                If (objWindowInfoVal.WindowStyles And WS_VISIBLE) <> 0 Then
                    ' The first visible window in list order that contains the point wins, so list
                    ' order decides between overlapping windows.
                    If objWindowInfoVal.BorderRectangle.Contains(objPoint) = True And blnFoundMouseOverWindow = False Then
                        blnFoundMouseOverWindow = True
                        Return objWindowInfoVal.BorderRectangle
                    End If
                End If
            Next
        End If

        ' Nothing for a Rectangle structure is the empty rectangle (0,0,0,0).
        Return Nothing
    End Function

    ''' <summary>編集モードの変更</summary>
    ''' <param name="intEditMode">編集モード</param>
    ''' <remarks></remarks>
    Public Sub SetEditMode(ByVal intEditMode As EEditMode)

        Dim intEditModeOld As EEditMode

        intEditModeOld = _EditMode

        _EditMode = intEditMode

        ' The cursor and EvOperationConditionChanged change only on an actual mode change; setting
        ' the same mode again does nothing.
        If _EditMode <> intEditModeOld Then
            Select Case _EditMode
                Case EEditMode.ESelecting       '矢印カーソル
                    _GuiCanvas.Cursor = Cursors.Arrow
                Case Else
                    _GuiCanvas.Cursor = _MoveHandCursor
            End Select
            'イベント送信
            RaiseEvent EvOperationConditionChanged(Me, _EditMode)
        End If
    End Sub

    ''' <summary>
    ''' Backs the same field as Init, so either can supply the zoom steps.
    ''' </summary>
    Public Property ZoomValues() As Decimal()
        Get
            Return _ZoomValues
        End Get
        Set(ByVal Value As Decimal())
            _ZoomValues = Value
        End Set
    End Property

    ''' <summary>
    ''' Image-pixel coordinates, independent of zoom and scroll.
    ''' </summary>
    Public ReadOnly Property SelectRange() As Rectangle
        Get
            Return _SelectRange
        End Get
    End Property

    Public ReadOnly Property GUIBitmapImage() As CGUIBitmapImage
        Get
            Return _GUIBitmapImage
        End Get
    End Property

    Public ReadOnly Property EditMode() As EEditMode
        Get
            Return _EditMode
        End Get
    End Property

    Public ReadOnly Property WindowInfoList() As List(Of CWindowInfo)
        Get
            Return _WindowInfoList
        End Get
    End Property


    ''' <summary>
    ''' The canvas display area in the parent's coordinates: this control's Location plus the
    ''' canvas's Location inside it, with the size set to ScreenSize.
    ''' </summary>
    Public ReadOnly Property ImageDispRectangleAtParent() As Rectangle
        Get
            Dim objRect As New Rectangle
            ' Point + Size is the defined operator, hence the CType of the canvas location.
            objRect.Location = Me.Location + CType(Me._GuiCanvas.Location, Size)
            objRect.Size = Me._GuiCanvas.ScreenSize
            Return objRect
        End Get
    End Property

    Public ReadOnly Property RecallLockObject_ZoomChange() As Object
        Get
            Return _RecallLockObject_ZoomChange
        End Get
    End Property

    ''' <summary>
    ''' Top-left image point currently shown, read directly from the inner canvas.
    ''' </summary>
    Public ReadOnly Property DisplayPosition() As Point
        Get
            Return _GuiCanvas.ImagePosition
        End Get
    End Property
    Public ReadOnly Property DisplayRatio() As Decimal
        Get
            Return _GuiCanvas.DisplayRatio
        End Get
    End Property

    Public ReadOnly Property DisplaySize() As Size
        Get
            Return _GuiCanvas.ImageSize
        End Get
    End Property
End Class
