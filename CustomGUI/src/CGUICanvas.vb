' Implements a canvas control that hosts lightweight CGUIBase elements, converts points, sizes and
' rectangles between display pixels and image coordinates, and pans the view by dragging with the
' left button. Each mouse override first consults the element recorded by JudgeAreaEneterLeave,
' which hit-tests GUICollection from the end; while an element is entered, the event goes to it
' instead of the canvas's own handlers and cancelable events. Pressing a button freezes that
' choice until all buttons are up. Panning and zooming both end in SetDisplayPosition, which
' clamps ImagePosition to the image, stores the ratio and position together, raises change events
' and repaints once. Painting draws visible elements in list order, so later entries cover earlier
' ones, matching the hit-test order.
Imports System.ComponentModel

Partial Public Class CGUICanvas

    '--------------------------------------------------------------------------------
    Public Event EvDisplayRatioChanged(ByVal sender As Object, ByVal DisplayRatioOld As Decimal, ByVal DisplayRatioNew As Decimal)
    ''' <summary>
    ''' Both change events come only from SetDisplayPosition, after the new ratio and position are
    ''' both stored, ratio event first; each fires only when its own value actually changed.
    ''' </summary>
    Public Event EvDisplayPositionChanged(ByVal sender As Object, ByVal DisplayPositioOld As Point, ByVal DisplayPositioNew As Point)

    ''' <summary>
    ''' Raised at the end of every OnPaint, even when the elements were skipped as a repeated paint
    ''' inside one Refresh, so handlers can always draw on top.
    ''' </summary>
    Public Event AfterPaint(ByVal sender As Object, ByVal e As PaintEventArgs)

    ''' <summary>
    ''' Each WithCancel event is raised only when no element is entered, right after the matching
    ''' base event; setting Canceled skips the canvas's own handling, such as starting or following
    ''' a pan.
    ''' </summary>
    Public Event MouseClickWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs)
    Public Event MouseDoubleClickWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs)
    Public Event MouseDownWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs)
    Public Event MouseUpWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs)
    Public Event MouseMoveWithCancel(ByVal sender As Object, ByVal e As CGUIMouseEventArgs)

    '--------------------------------------------------------------------------------
    Private Enum EOperationMode As Integer
        ''' <summary>
        ''' ENormal is the default of _OperationMode; a left press switches to EMove in
        ''' MouseDown_Proc and a left release returns to ENormal in MouseUp_Proc. The mouse handlers
        ''' here leave the two selection states untouched.
        ''' </summary>
        ENormal = 0
        EMove = 1
        ESelectArea_WaitLBtn = 2
        ESelectArea_Selecting = 3
    End Enum
    '--------------------------------------------------------------------------------

    Private _OperationMode As EOperationMode
    ''' <summary>
    ''' Image point that was under the cursor when the drag began; kept in image units so it stays
    ''' fixed while ImagePosition changes during the drag.
    ''' </summary>
    Private _MouseMode_Move_MoveStartImagePos As Point

    ''' <summary>
    ''' Key handed to CRecursiveCall.Enter and Leave around the body of SetDisplayPosition; exposed
    ''' read-only so other code can use the same key.
    ''' </summary>
    Private _LockObject_SetDisplayPosition As New Object()

    ''' <summary>
    ''' Element order is z-order: the last entry is painted last and hit-tested first. Elements
    ''' still in the list are disposed together with the canvas.
    ''' </summary>
    Private _GUICollection As New List(Of CGUIBase)   ' 任意のコントロールを保持するためのコレクション変数。

    Public ReadOnly Property LockObject_SetDisplayPosition() As Object
        Get
            Return _LockObject_SetDisplayPosition
        End Get
    End Property

    '--------------------------------------------------------------------------------
    '任意のコントロールを保持するためのコレクション
    Public ReadOnly Property GUICollection() As List(Of CGUIBase)
        Get
            Return _GUICollection
        End Get
    End Property

    ''' <summary>
    ''' Client area in display pixels, origin at its top-left corner.
    ''' </summary>
    Public ReadOnly Property Area() As Rectangle
        Get
            Return Me.ClientRectangle
        End Get
    End Property

    '----------------------------------------------------------------------
    <Description("描画時にダブルバッファーを有効とするかどうかを示します。"), Category("動作")> _
    <DefaultValue(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overloads Property DoubleBuffered() As Boolean
        Get
            ' Makes the protected Control.DoubleBuffered public and visible to the designer; the
            ' value itself lives in the base control.
            Return MyBase.DoubleBuffered
        End Get
        Set(ByVal Value As Boolean)
            MyBase.DoubleBuffered = Value
        End Set
    End Property

    '----------------------------------------------------------------------
    Private _objMouseEnteredObject As CGUIBase = Nothing ' マウスが入っているコントロールを記憶する
    ''' <summary>
    ''' While True, JudgeAreaEneterLeave keeps the entered element unchanged, so a drag that starts
    ''' on an element keeps reaching it even off its bounds.
    ''' </summary>
    Private _blnOnButton As Boolean = False              ' マウスがどこかのボタンを押しているかどうか
    Private Sub CGUICanvas_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' 任意のコントロールを保持するコレクションの内容を破棄する
        For Each objGUI As CGUIBase In _GUICollection
            ' Each element is disposed in list order; the list itself is not cleared.
            CSafeDispose.SafeDispose(objGUI)
        Next
    End Sub

    '----------------------------------------------------------------------
    '''複数回の再描画を行う前(Refresh)に呼ぶ
    Public Sub SuspendLayout()
        ' Only sets the flag that makes Refresh skip repainting. Calls do not nest: one
        ' ResumeLayout undoes any number of SuspendLayout calls.
        Me.LayoutSuspened = True
    End Sub
    Public Sub ResumeLayout()
        Me.LayoutSuspened = False
        ' Goes straight to the base Refresh, bypassing the override, so _RefreshDupCount stays -1
        ' and every paint it triggers draws the elements.
        MyBase.Refresh()
    End Sub

    '----------------------------------------------------------------------
    Private _RefreshDupCount As Integer = -1  ' Refresh の重複を避けるため。-1に設定しておき、0で重複を計測。1以上だと重複と判断

    '----------------------------------------------------------------------
    Private _ActiveSize As Size  ' 最後に取得したユーザ表示可能範囲サイズを記憶する
    ''' <summary>
    ''' Remembers only sizes with both sides positive, giving ScreenSize a fallback while the
    ''' control is collapsed.
    ''' </summary>
    Private Sub CGUICanvas_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If Me.Size.Width > 0 And Me.Size.Height > 0 Then
            _ActiveSize = Me.Size
        End If
    End Sub
    ''' <summary>
    ''' Example: a 0x0 control that was last 800x600 reports 800x600; one that never had a positive
    ''' size reports 1024x768. Width and height fall back separately, so the result is always
    ''' positive.
    ''' </summary>
    Public ReadOnly Property ScreenSize() As Size
        Get
            Dim objSize As Size = Me.Size
            If (objSize.Width <= 0) Or (objSize.Height <= 0) Then
                '画面に表示できない幅、高さとなる場合(最小化など)、最後に表示できていた幅、高さを使う
                objSize = _ActiveSize
            End If
            If objSize.Width <= 0 Then
                '初期値用。デザイナサイズ、フォームへの貼付時など
                objSize.Width = 1024
            End If
            If objSize.Height <= 0 Then
                objSize.Height = 768
            End If
            Return objSize
        End Get
    End Property

    '----------------------------------------------------------------------
    Public Property ImagePosition() As Point

    ''' <summary>
    ''' ImagePosition is the image point shown at the canvas's top-left; ImageSize is the full image
    ''' extent in image units and, with ScreenSize and the ratio, bounds how far SetDisplayPosition
    ''' lets ImagePosition go.
    ''' </summary>
    Public Property ImageSize() As Size

    ''' <summary>
    ''' Display pixels per image unit: 2 shows the image at double size. Must be non-zero, since the
    ''' DispToImage conversions divide by it. Assigning the property directly skips clamping and
    ''' change events.
    ''' </summary>
    Public Property DisplayRatio() As Decimal = New Decimal(1)

    ''' <summary>
    ''' When True, Refresh does nothing; Overridable so a derived class can add its own condition.
    ''' </summary>
    Public Overridable Property LayoutSuspened() As Boolean = False

    '''----------------------------------------------------------------------
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' An entered element alone gets the click; the base event, MouseClickWithCancel and
        ' MouseClick_Proc run only over bare canvas.
        If _objMouseEnteredObject IsNot Nothing Then
            _objMouseEnteredObject.OnMouseClick(Me, e)
        Else
            MyBase.OnMouseClick(e)
            Dim objGUIMouseEventArgs As New CGUIMouseEventArgs(e)
            RaiseEvent MouseClickWithCancel(Me, objGUIMouseEventArgs)
            If objGUIMouseEventArgs.Canceled = False Then
                MouseClick_Proc(e)
            End If
        End If
    End Sub

    '''----------------------------------------------------------------------
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Same routing as OnMouseClick.
        If _objMouseEnteredObject IsNot Nothing Then
            _objMouseEnteredObject.OnMouseDoubleClick(Me, e)
        Else
            MyBase.OnMouseDoubleClick(e)
            Dim objGUIMouseEventArgs As New CGUIMouseEventArgs(e)
            RaiseEvent MouseDoubleClickWithCancel(Me, objGUIMouseEventArgs)
            If objGUIMouseEventArgs.Canceled = False Then
                MouseDoubleClick_Proc(e)
            End If
        End If
    End Sub

    '''----------------------------------------------------------------------
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' Hit-test before setting _blnOnButton, so the element under the press becomes the entered
        ' one and is then held until all buttons are released.
        JudgeAreaEneterLeave(e)

        If e.Button <> System.Windows.Forms.MouseButtons.None Then
            ' マウスのボタンのうち、何かが押された場合
            _blnOnButton = True   ' マウスボタン中フラグをセット
        End If

        ' マウスのボタンが押された。通常処理
        If _objMouseEnteredObject IsNot Nothing Then
            _objMouseEnteredObject.OnMouseDown(Me, e)
        Else
            MyBase.OnMouseDown(e)             ' 親クラスのOnMouseDown関数を呼び出します
            Dim objGUIMouseEventArgs As New CGUIMouseEventArgs(e)
            RaiseEvent MouseDownWithCancel(Me, objGUIMouseEventArgs)
            If objGUIMouseEventArgs.Canceled = False Then
                MouseDown_Proc(e)
            End If
        End If
    End Sub

    '''----------------------------------------------------------------------
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Control.MouseButtons reads the live button state, so releasing one of two held buttons
        ' keeps the capture.
        If Control.MouseButtons = Windows.Forms.MouseButtons.None Then
            ' 全てのボタンが離されている場合は、ボタン中フラグをクリア
            _blnOnButton = False
        End If

        If _objMouseEnteredObject IsNot Nothing Then
            _objMouseEnteredObject.OnMouseUp(Me, e)
        Else
            MyBase.OnMouseUp(e)
            Dim objGUIMouseEventArgs As New CGUIMouseEventArgs(e)
            RaiseEvent MouseUpWithCancel(Me, objGUIMouseEventArgs)
            If objGUIMouseEventArgs.Canceled = False Then
                MouseUp_Proc(e)
            End If
        End If

        ' Hit-test again after the flag may have cleared, so an element left during the drag gets
        ' its leave and the one now under the pointer its enter.
        JudgeAreaEneterLeave(e)
    End Sub

    '''----------------------------------------------------------------------
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        If _objMouseEnteredObject IsNot Nothing Then
            _objMouseEnteredObject.OnMouseEnter(Me, e)
        Else
            MyBase.OnMouseEnter(e)
        End If
    End Sub

    '''----------------------------------------------------------------------
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        ' Leaving the control ends any capture and forgets the entered element, so the next move
        ' hit-tests from scratch.
        _blnOnButton = False    ' マウスがＣｏｎｔｒｏｌから離れた場合には、ボタンは押されていない
        If _objMouseEnteredObject IsNot Nothing Then
            _objMouseEnteredObject.OnMouseLeave(Me, e)
        Else
            MyBase.OnMouseLeave(e)
        End If
        _objMouseEnteredObject = Nothing
    End Sub

    '''----------------------------------------------------------------------
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Hit-test first so the move reaches the element now under the pointer, or the captured
        ' one while a button is held.
        JudgeAreaEneterLeave(e)

        If _objMouseEnteredObject IsNot Nothing Then
            _objMouseEnteredObject.OnMouseMove(Me, e)
        Else
            MyBase.OnMouseMove(e)             ' 親クラスのOnMouseMove関数を呼び出します

            Dim objGUIMouseEventArgs As New CGUIMouseEventArgs(e)
            RaiseEvent MouseMoveWithCancel(Me, objGUIMouseEventArgs)
            If objGUIMouseEventArgs.Canceled = False Then
                MouseMove_Proc(e)
            End If
        End If
    End Sub

    '''----------------------------------------------------------------------
    Private Sub MouseClick_Proc(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    '''----------------------------------------------------------------------
    Private Sub MouseDoubleClick_Proc(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    '''----------------------------------------------------------------------
    Private Sub MouseDown_Proc(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button changes state; the right-button case is empty.
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                '左クリックされた
                '-------------------------------
                Select Case _OperationMode
                    Case EOperationMode.ENormal, EOperationMode.EMove
                        ' A second left press while already in EMove restarts the drag from the
                        ' new point.
                        _OperationMode = EOperationMode.EMove
                        _MouseMode_Move_MoveStartImagePos = ConvPointDispToImage(e.Location)
                End Select

            Case System.Windows.Forms.MouseButtons.Right
                '右クリックされた
                '-------------------------------

        End Select
    End Sub

    '''----------------------------------------------------------------------
    Public Sub MouseMove_Proc(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' No button check here: the view follows the pointer for as long as _OperationMode stays
        ' EMove.
        Select Case _OperationMode
            Case EOperationMode.EMove
                'Moveモードだったとき
                '-------------------------------
                Dim objImgae_MoveEndPos As Point = ConvPointDispToImage(e.Location)
                ' Both points are computed with the current ImagePosition. Example at ratio 1:
                ' ImagePosition (100,100), press at display (10,10) gives start (110,110); moving
                ' to (30,10) gives end (130,110), difference (20,0).
                Dim objImgae_MoveTotalSize As Size = objImgae_MoveEndPos - _MouseMode_Move_MoveStartImagePos

                If objImgae_MoveTotalSize.IsEmpty = False Then
                    ' Continuing the example, the new position is (80,100), and display (30,10)
                    ' again maps to image (110,110), so the grabbed point stays under the cursor
                    ' (before clamping).
                    Dim objImagePos As Point = Me.ImagePosition - objImgae_MoveTotalSize
                    Me.SetDisplayPosition(objImagePos)
                End If
        End Select
    End Sub

    '''----------------------------------------------------------------------
    Private Sub MouseUp_Proc(ByVal e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                '左クリックを離された
                '-------------------------------
                Select Case _OperationMode
                    Case EOperationMode.EMove
                        ' Ends the pan; the image keeps the position reached during the drag.
                        _OperationMode = EOperationMode.ENormal
                End Select

            Case System.Windows.Forms.MouseButtons.Right
                '右クリックを離された
                '-------------------------------

        End Select
    End Sub

    '''----------------------------------------------------------------------
    '''指定座標上に存在するオブジェクトのうち最も前面に配置されているオブジェクトを求める。  
    '''GUICollectionの末尾ほど前面に配置されたものとみなす。  
    '''指定座標と前回座標上に存在するオブジェクトが異なる場合、マウスの出入り処理をコール。  
    Public Sub JudgeAreaEneterLeave(ByVal e As MouseEventArgs)
        ' While any button is held the entered element stays as it is, even if the pointer crosses
        ' onto another element.
        If _blnOnButton = False Then
            '何れかのボタンを押下中であればエリアの判定はしない
            Dim objHitObject As CGUIBase = Nothing
            Dim blnHit As Boolean
            ' Scan from the end so the topmost element wins; hidden elements and those with
            ' MouseEnable off are skipped. e.Location, in canvas display pixels, is passed to
            ' Contains unchanged.
            For i As Integer = _GUICollection.Count - 1 To 0 Step -1
                ' 後のほうが新しく作成されたコントロール
                Dim objCell As CGUIBase = _GUICollection(i)
                If (objCell.Visible = True) And (objCell.MouseEnable = True) Then
                    blnHit = objCell.Contains(e.Location)
                    If blnHit = True Then
                        objHitObject = objCell
                        Exit For
                    End If
                End If
            Next

            ' No calls when nothing is hit in both states or the same element is hit again; leave
            ' then enter when the pointer crosses directly from one element to another.
            If (_objMouseEnteredObject Is Nothing) And (objHitObject Is Nothing) Then
                ' 何もキャプチャしていなかった場合(マウスはどのコントロールの上にもいなかった)で、
                ' オブジェクトが存在しない場合
                ' 何もしない
            ElseIf (_objMouseEnteredObject Is Nothing) And (objHitObject IsNot Nothing) Then
                ' 何のコントロールもキャプチャしていなかった場合に、オブジェクトに入ってきた
                objHitObject.OnMouseEnter(Me, e)
            ElseIf (_objMouseEnteredObject IsNot Nothing) And (objHitObject Is Nothing) Then
                ' 何かのコントロールをキャプチャしていた場合に、オブジェクトから出て行った
                _objMouseEnteredObject.OnMouseLeave(Me, e)
            ElseIf (_objMouseEnteredObject IsNot Nothing) And (objHitObject IsNot Nothing) And _
                   (_objMouseEnteredObject IsNot objHitObject) Then
                ' 何かのコントロールをキャプチャしていたが、別のオブジェクトに入ってきた
                _objMouseEnteredObject.OnMouseLeave(Me, e)
                objHitObject.OnMouseEnter(Me, e)
            Else
                ' 何かのコントロールをキャプチャしていた。かつ、別のオブジェクトに入ってきたが、
                ' 本来のキャプチャオブジェクトに戻ってきた
            End If

            ' Recorded even when Nothing, so every mouse override goes back to the canvas's own
            ' handling.
            _objMouseEnteredObject = objHitObject
        Else
            ' 何かをキャプチャしているときは、出入りの判断は何もしない
        End If
    End Sub

    '''----------------------------------------------------------------------
    ''' OnPaint時に発生するPaintイベントを受けて描画実行する。
    ''' 
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' PaintイベントをCallする
        MyBase.OnPaint(e)

        ' _RefreshDupCount is -1 outside Refresh and stays so. Inside Refresh it starts at 0: the
        ' first paint makes it 1 and draws the elements; any further paint in the same Refresh
        ' makes it 2 or more and skips them.
        If _RefreshDupCount >= 0 Then
            _RefreshDupCount += 1
        End If

        If _RefreshDupCount <= 1 Then
            For i As Integer = 0 To _GUICollection.Count - 1
                Dim objCell As CGUIBase = _GUICollection(i)
                ' コントロールを描画する処理を呼び出す
                If objCell.Visible Then
                    objCell.InvokePaint(Me, e)
                End If
            Next
        End If

        ' Raised even when the element loop was skipped.
        RaiseEvent AfterPaint(Me, e)
    End Sub

    Public Overrides Sub Refresh()
        ' refresh対応中は、OnPaintを繰り返すとTooMuchStackUsedが発生
        _RefreshDupCount = 0
        ' While suspended nothing is painted here; ResumeLayout paints later.
        If Me.LayoutSuspened = False Then
            MyBase.Refresh()
        End If
        ' Back to -1 so paints from invalidation or ResumeLayout always draw the elements.
        _RefreshDupCount = -1
    End Sub

    '----------------------------------------------------------------------
    ''Screen座標をImage座標に変換する
    Public Function ConvPointDispToImage(ByVal objDispPos As Point) As Point
        ' The one-argument overloads use the current DisplayRatio; the two-argument forms accept
        ' any ratio but always use the current ImagePosition.
        Return ConvPointDispToImage(objDispPos, _DisplayRatio)
    End Function
    Public Function ConvPointDispToImage(ByVal objDispPos As Point, ByVal decDisplayRatio As Decimal) As Point
        Dim objImagePos As Point = New Point
        ' image = ImagePosition + display / ratio, computed in Decimal and rounded to Integer on
        ' assignment. Example: ImagePosition.X 100, display X 50, ratio 4 gives 112.5, stored as
        ' 112 (ties round to even).
        objImagePos.X = _ImagePosition.X + CDec(objDispPos.X) / decDisplayRatio
        objImagePos.Y = _ImagePosition.Y + CDec(objDispPos.Y) / decDisplayRatio
        Return objImagePos
    End Function

    'Screenのサイズ系をImageのサイズに変換する
    Public Function ConvSizeDispToImage(ByVal objDispSize As Size) As Size
        Return ConvSizeDispToImage(objDispSize, _DisplayRatio)
    End Function
    Public Function ConvSizeDispToImage(ByVal objDispSize As Size, ByVal decDisplayRatio As Decimal) As Size
        Dim objImageSize As Size = New Size
        ' Sizes ignore ImagePosition: 300 display pixels at ratio 1.5 give 200 image units.
        objImageSize.Width = CDec(objDispSize.Width) / decDisplayRatio
        objImageSize.Height = CDec(objDispSize.Height) / decDisplayRatio
        Return objImageSize
    End Function

    'ScreenのRectangleをImageのRectangleに変換する
    Public Function ConvRectangleDispToImage(ByVal objDispRect As Rectangle) As Rectangle
        Return ConvRectangleDispToImage(objDispRect, _DisplayRatio)
    End Function
    Public Function ConvRectangleDispToImage(ByVal objDispRect As Rectangle, ByVal decDisplayRatio As Decimal) As Rectangle
        Dim objImageRect As Rectangle = New Rectangle
        ' Location shifts by ImagePosition while Size only scales, so the rectangle keeps its
        ' extent relative to its own corner.
        objImageRect.Location = ConvPointDispToImage(objDispRect.Location, decDisplayRatio)
        objImageRect.Size = ConvSizeDispToImage(objDispRect.Size, decDisplayRatio)
        Return objImageRect
    End Function

    '----------------------------------------------------------------------
    ''Image座標をScreen座標に変換する
    Public Function ConvPointImageToDisp(ByVal objImagePos As Point) As Point
        Return ConvPointImageToDisp(objImagePos, _DisplayRatio)
    End Function
    Public Function ConvPointImageToDisp(ByVal objImagePos As Point, ByVal decDisplayRatio As Decimal) As Point
        Dim objDispPos As Point = New Point
        ' Inverse of ConvPointDispToImage: display = (image - ImagePosition) * ratio. Example:
        ' image X 112, ImagePosition.X 100, ratio 4 gives 48, not the original 50, because of
        ' earlier rounding.
        objDispPos.X = CDec(objImagePos.X - _ImagePosition.X) * decDisplayRatio
        objDispPos.Y = CDec(objImagePos.Y - _ImagePosition.Y) * decDisplayRatio
        Return objDispPos
    End Function

    'Imageのサイズ系をScreenのサイズに変換する
    Public Function ConvSizeImageToDisp(ByVal objImageSize As Size) As Size
        Return ConvSizeImageToDisp(objImageSize, _DisplayRatio)
    End Function
    Public Function ConvSizeImageToDisp(ByVal objImageSize As Size, ByVal decDisplayRatio As Decimal) As Size
        Dim objDispSize As Size = New Size
        objDispSize.Width = CDec(objImageSize.Width) * decDisplayRatio
        objDispSize.Height = CDec(objImageSize.Height) * decDisplayRatio
        Return objDispSize
    End Function

    'ImageのRectangleをScreenのRectangleに変換する
    Public Function ConvRectangleImageToDisp(ByVal objImageRect As Rectangle) As Rectangle
        Return ConvRectangleImageToDisp(objImageRect, _DisplayRatio)
    End Function
    Public Function ConvRectangleImageToDisp(ByVal objImageRect As Rectangle, ByVal decDisplayRatio As Decimal) As Rectangle
        Dim objDispRect As Rectangle = New Rectangle
        objDispRect.Location = ConvPointImageToDisp(objImageRect.Location, decDisplayRatio)
        objDispRect.Size = ConvSizeImageToDisp(objImageRect.Size, decDisplayRatio)
        Return objDispRect
    End Function

    '----------------------------------------------------------------------
    ''表示比率を設定する
    Public Sub SetDisplayRatio(ByVal objMousePos As Point, ByVal argNewDisplayRatio As Decimal)
        ' Zooms around the mouse point: the image point under the cursor at the old ratio is kept
        ' under the cursor at the new ratio, subject to clamping. An unchanged ratio does nothing.
        If argNewDisplayRatio <> _DisplayRatio Then
            Dim objImagePosition As Point = ConvPointDispToImage(objMousePos, _DisplayRatio)
            ' Example: ratio 1, ImagePosition (0,0), mouse (100,50) gives image (100,50); at ratio
            ' 2 the offset is (50,25), so ImagePosition becomes (50,25), and 50 + 100/2 = 100
            ' keeps the point under the mouse.
            SetDisplayPosition(objImagePosition, objMousePos, argNewDisplayRatio)
        End If
    End Sub

    ''表示位置を設定する
    Public Sub SetDisplayPosition(ByVal objImagePosition As Point)
        SetDisplayPosition(objImagePosition, _DisplayRatio)
    End Sub
    Public Sub SetDisplayPosition(ByVal objImagePosition As Point, ByVal objScreenPosition As Point)
        SetDisplayPosition(objImagePosition, objScreenPosition, _DisplayRatio)
    End Sub
    Public Sub SetDisplayPosition(ByVal objImagePosition As Point, ByVal objScreenPosition As Point, _
                                  ByVal argNewDisplayRatio As Decimal)
        ' The screen position, converted as a size at the new ratio, is the image distance from
        ' the top-left corner to the anchor; subtracting it places objImagePosition under
        ' objScreenPosition.
        Dim objImageSize As Size = ConvSizeDispToImage(objScreenPosition, argNewDisplayRatio)
        Dim objSetImagePos As Point = objImagePosition - objImageSize
        SetDisplayPosition(objSetImagePos, argNewDisplayRatio)
    End Sub
    Public Sub SetDisplayPosition(ByVal objImagePosition As Point, ByVal argNewDisplayRatio As Decimal)
        '描画処理と競合するのでスレッド間排他制御する
        If CRecursiveCall.Enter(_LockObject_SetDisplayPosition) = True Then
            ' Refresh calls from event handlers below do not repaint. ResumeLayout then repaints
            ' once after both values are stored, unless the caller had suspended the layout: its
            ' own ResumeLayout repaints then.
            Dim blnCallerSuspended As Boolean = Me.LayoutSuspened
            ' Suspended even when the caller already suspended, so that Refresh calls from event
            ' handlers stay silent.
            SuspendLayout()
            ' 指定された表示倍率に合わせて表示できるサイズを求める
            ' 画面に表示されているイメージサイズと表示可能な画面サイズの差を求める
            Dim objMoveMaxPoint As Point = _ImageSize - ConvSizeDispToImage(ScreenSize, argNewDisplayRatio)

            ' 設定する座標にマイナス値が入っていれば0に変換する
            If objMoveMaxPoint.X < 0 Then
                ' A negative maximum means the whole image fits in the view at this ratio, so the
                ' only allowed position on that axis is 0.
                objMoveMaxPoint.X = 0
            End If
            If objMoveMaxPoint.Y < 0 Then
                objMoveMaxPoint.Y = 0
            End If

            ' 設定する座標にマイナス値が入っていれば0に変換する
            ' 設定する座標が差よりも大きい場合、差に変換する
            Dim objStorePoint As Point = objImagePosition
            ' Lower bound first, then upper, so when the maximum is 0 the result is 0. Example:
            ' ImageSize 2000x1000, ScreenSize 1024x768, ratio 2 shows 512x384 image units, maximum
            ' (1488,616); a request of (-10,700) becomes (0,616).
            If objStorePoint.X < 0 Then
                objStorePoint.X = 0
            End If
            If objStorePoint.X >= objMoveMaxPoint.X Then
                objStorePoint.X = objMoveMaxPoint.X
            End If
            If objStorePoint.Y < 0 Then
                objStorePoint.Y = 0
            End If
            If objStorePoint.Y >= objMoveMaxPoint.Y Then
                objStorePoint.Y = objMoveMaxPoint.Y
            End If

            ' 比率の変更を設定
            Dim decOldDisplayRatio As Decimal = _DisplayRatio
            ' Ratio and position are both stored before any event is raised, so handlers see a
            ' consistent pair.
            _DisplayRatio = argNewDisplayRatio

            ' 表示座標の変更を設定
            Dim objOldImagePosition As Point = _ImagePosition
            _ImagePosition = objStorePoint

            If _DisplayRatio <> decOldDisplayRatio Then
                RaiseEvent EvDisplayRatioChanged(Me, decOldDisplayRatio, _DisplayRatio)
            End If
            If _ImagePosition <> objOldImagePosition Then
                RaiseEvent EvDisplayPositionChanged(Me, objOldImagePosition, _ImagePosition)
            End If
            ' Only the suspension made here is undone; a caller's own SuspendLayout stays in force
            ' until its ResumeLayout.
            If blnCallerSuspended = False Then
                ResumeLayout()
            End If
            ' Paired with the successful Enter above; when Enter returns False the whole body is
            ' skipped and nothing changes.
            CRecursiveCall.Leave(_LockObject_SetDisplayPosition)
        End If
    End Sub


End Class
