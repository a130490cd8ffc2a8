' Implements a rectangular selection box on a CGUICanvas that the user can resize with eight edge
' and corner grip handles and move by dragging its body. The box stores four raw edges (_Left,
' _Top, _Right, _Bottom) that may become inverted, for example Left greater than Right, when a
' handle is dragged past the opposite edge. Each handle raises LocationChangingByMouse; the
' matching Handle…Proc copies the handle's new X/Y into the edges, and SetGripHandleCoordFromMe
' then moves all nine handles back into place, picks cursors to suit the orientation and raises
' SizeChanged. Drawing objects built from colors are owned here and released in Dispose or when a
' setter replaces them; pens and brushes passed in by the caller are only referenced.
Imports System.Drawing
Imports System.Windows.Forms

Public Class CBoxSelectBasic
    Inherits CGUIBase
    '継承下クラスでのイベント受信を可能にする為にPublic Eventにした
    Public Event SizeChanged(ByVal sender As CBoxSelectBasic)
    ''' <summary>
    ''' One shared event for all nine handles: the sender is always this box and the mouse arguments
    ''' are forwarded unchanged, so a listener cannot tell which handle was pressed.
    ''' </summary>
    Public Event GripHandleMouseDown(ByVal sender As CBoxSelectBasic, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event GripHandleMouseUp(ByVal sender As CBoxSelectBasic, ByVal e As System.Windows.Forms.MouseEventArgs)


    ''' <summary>
    ''' Declared WithEvents so that assigning a new handle through the Handle… properties moves the
    ''' Handles-clause subscriptions below over to the new object.
    ''' </summary>
    Private WithEvents _HandleTopLeft As CGUIGripHandleBase
    Private WithEvents _HandleTopCenter As CGUIGripHandleBase
    Private WithEvents _HandleTopRight As CGUIGripHandleBase
    Private WithEvents _HandleMiddleLeft As CGUIGripHandleBase
    ''' <summary>
    ''' A single box-shaped handle that covers the whole selection body; dragging it moves the
    ''' selection, and it draws the selection border and fill.
    ''' </summary>
    Private WithEvents _HandleMiddleCenter As CGUIGripHandleBox
    Private WithEvents _HandleMiddleRight As CGUIGripHandleBase
    Private WithEvents _HandleBottomLeft As CGUIGripHandleBase
    Private WithEvents _HandleBottomCenter As CGUIGripHandleBase
    Private WithEvents _HandleBottomRight As CGUIGripHandleBase
    ''' <summary>
    ''' Raw edge coordinates in parent client space. They are not kept ordered, so _Top may be
    ''' greater than _Bottom and _Left greater than _Right; the public Top/Bottom/Left/Right
    ''' properties return the ordered values.
    ''' </summary>
    Private _Top As Integer
    Private _Bottom As Integer
    Private _Left As Integer
    Private _Right As Integer
    ''' <summary>
    ''' Pens and brushes supplied by the caller, either through the Pen/Brush constructor overloads
    ''' or through the matching properties; they are shared with the handles and never disposed by
    ''' this class.
    ''' </summary>
    Private _GripHandlePen As Pen
    Private _GripHandleBrush As Brush
    Private _SelectionPen As Pen
    Private _SelectionBrush As Brush
    Private _ExcludeBrush As Brush
    ''' <summary>
    ''' Pens and brushes created here from colors or defaults. This class owns them: they are
    ''' disposed in Dispose, or as soon as the matching public property replaces them.
    ''' </summary>
    Private _GripHandlePenInner As Pen
    Private _GripHandleBrushInner As Brush
    Private _SelectionPenInner As Pen
    Private _SelectionBrushInner As Brush
    Private _ExcludeBrushInner As Brush
    'カーソル
    Private _CursorTopLeft As Cursor = Nothing
    Private _CursorTopCenter As Cursor = Nothing
    Private _CursorTopRight As Cursor = Nothing
    Private _CursorMiddleLeft As Cursor = Nothing
    Private _CursorMiddleRight As Cursor = Nothing
    Private _CursorBottomLeft As Cursor = Nothing
    Private _CursorBottomCenter As Cursor = Nothing
    Private _CursorBottomRight As Cursor = Nothing
    Private _CursorSelectionBody As Cursor = Nothing
    '現在のグリップハンドルの移動可能な範囲
    Private _MoveArea As Rectangle
    ''' <summary>
    ''' Default look: handles drawn with a black border and white fill, selection with a dotted
    ''' black border and no fill. _MoveArea defaults to the parent's Area.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas)
        MyBase.New(argParent)
        _GripHandlePen = Nothing
        _GripHandleBrush = Nothing
        _SelectionPen = Nothing
        _SelectionBrush = Nothing
        _ExcludeBrush = Nothing
        ' Color.FromArgb(255, 0, 0, 0) is opaque black and (255, 255, 255, 255) is opaque white;
        ' these owned objects are disposed in Dispose.
        _GripHandlePenInner = New Pen(Color.FromArgb(255, 0, 0, 0))
        _GripHandleBrushInner = New SolidBrush(Color.FromArgb(255, 255, 255, 255))
        _SelectionPenInner = New Pen(Color.FromArgb(255, 0, 0, 0))
        _SelectionPenInner.DashStyle = Drawing2D.DashStyle.Dot
        _SelectionBrushInner = Nothing
        _ExcludeBrushInner = Nothing
        ' Only this box's own clamp area is set here; the handles' MoveArea values are left as the
        ' handle classes initialise them, until the MoveArea property is assigned.
        _MoveArea = argParent.Area
        ' The body handle is created before the eight resize handles; all of them share the same
        ' pen and brush instances.
        _HandleMiddleCenter = New CGUIGripHandleBox(argParent, _SelectionPenInner, _SelectionBrushInner)
        _HandleTopLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleTopCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleTopRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleMiddleLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleMiddleRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)

        _CursorTopLeft = Cursors.SizeNWSE
        _CursorTopCenter = Cursors.SizeNS
        _CursorTopRight = Cursors.SizeNESW
        _CursorMiddleLeft = Cursors.SizeWE
        _CursorMiddleRight = Cursors.SizeWE
        _CursorBottomLeft = Cursors.SizeNESW
        _CursorBottomCenter = Cursors.SizeNS
        _CursorBottomRight = Cursors.SizeNWSE
        _CursorSelectionBody = Cursors.SizeAll
        ' All edges are still zero at this point, so Update stacks every handle at the origin,
        ' sets the cursors and refreshes the parent unless layout is suspended.
        Update()
    End Sub
    ''' <summary>
    ''' Same as the default constructor but with caller-chosen colors. The selection border is still
    ''' forced to a dotted dash style, and a solid fill brush is created for the body.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objGripHandleBorderColor As Color, ByVal objGripHandleBackColor As Color, ByVal objSelectionBorderColor As Color, ByVal objSelectionBackColor As Color)
        MyBase.New(argParent)
        _GripHandlePen = Nothing
        _GripHandleBrush = Nothing
        _SelectionPen = Nothing
        _SelectionBrush = Nothing
        _ExcludeBrush = Nothing
        _MoveArea = argParent.Area
        _GripHandlePenInner = New Pen(objGripHandleBorderColor)
        _GripHandleBrushInner = New SolidBrush(objGripHandleBackColor)
        _SelectionPenInner = New Pen(objSelectionBorderColor)
        _SelectionPenInner.DashStyle = Drawing2D.DashStyle.Dot
        _SelectionBrushInner = New SolidBrush(objSelectionBackColor)
        _ExcludeBrushInner = Nothing

        _HandleMiddleCenter = New CGUIGripHandleBox(argParent, _SelectionPenInner, _SelectionBrushInner)
        _HandleTopLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleTopCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleTopRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleMiddleLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleMiddleRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)

        _CursorTopLeft = Cursors.SizeNWSE
        _CursorTopCenter = Cursors.SizeNS
        _CursorTopRight = Cursors.SizeNESW
        _CursorMiddleLeft = Cursors.SizeWE
        _CursorMiddleRight = Cursors.SizeWE
        _CursorBottomLeft = Cursors.SizeNESW
        _CursorBottomCenter = Cursors.SizeNS
        _CursorBottomRight = Cursors.SizeNWSE
        _CursorSelectionBody = Cursors.SizeAll
        Update()
    End Sub
    ''' <summary>
    ''' Adds an exclude color. Its owned brush is passed to the body handle as a fourth argument;
    ''' how that brush is used is decided inside CGUIGripHandleBox.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objGripHandleBorderColor As Color, ByVal objGripHandleBackColor As Color, ByVal objSelectionBorderColor As Color, ByVal objSelectionBackColor As Color, ByVal objExcludeColor As Color)
        MyBase.New(argParent)
        _GripHandlePen = Nothing
        _GripHandleBrush = Nothing
        _SelectionPen = Nothing
        _SelectionBrush = Nothing
        _ExcludeBrush = Nothing
        _MoveArea = argParent.Area
        _GripHandlePenInner = New Pen(objGripHandleBorderColor)
        _GripHandleBrushInner = New SolidBrush(objGripHandleBackColor)
        _SelectionPenInner = New Pen(objSelectionBorderColor)
        _SelectionPenInner.DashStyle = Drawing2D.DashStyle.Dot
        _SelectionBrushInner = New SolidBrush(objSelectionBackColor)
        _ExcludeBrushInner = New SolidBrush(objExcludeColor)

        ' Unlike the two color overloads above, this one hands the exclude brush to the body
        ' handle when it is constructed.
        _HandleMiddleCenter = New CGUIGripHandleBox(argParent, _SelectionPenInner, _SelectionBrushInner, _ExcludeBrushInner)
        _HandleTopLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleTopCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleTopRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleMiddleLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleMiddleRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)
        _HandleBottomRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePenInner, _GripHandleBrushInner)

        _CursorTopLeft = Cursors.SizeNWSE
        _CursorTopCenter = Cursors.SizeNS
        _CursorTopRight = Cursors.SizeNESW
        _CursorMiddleLeft = Cursors.SizeWE
        _CursorMiddleRight = Cursors.SizeWE
        _CursorBottomLeft = Cursors.SizeNESW
        _CursorBottomCenter = Cursors.SizeNS
        _CursorBottomRight = Cursors.SizeNWSE
        _CursorSelectionBody = Cursors.SizeAll
        Update()
    End Sub
    ''' <summary>
    ''' Uses caller-owned drawing objects. All Inner fields stay Nothing, so Dispose and the
    ''' property setters have nothing of their own to free.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objGripHandlePen As Pen, ByVal objGripHandleBrush As Brush, ByVal objSelectionPen As Pen, ByVal objSelectionBrush As Brush)
        MyBase.New(argParent)
        _GripHandlePenInner = Nothing
        _GripHandleBrushInner = Nothing
        _SelectionPenInner = Nothing
        _SelectionBrushInner = Nothing
        _ExcludeBrushInner = Nothing
        _MoveArea = argParent.Area

        ' These references are kept as given. The caller must keep the objects alive while the box
        ' draws and must dispose them itself.
        _GripHandlePen = objGripHandlePen
        _GripHandleBrush = objGripHandleBrush
        _SelectionPen = objSelectionPen
        _SelectionBrush = objSelectionBrush
        _ExcludeBrush = Nothing
        _HandleMiddleCenter = New CGUIGripHandleBox(argParent, _SelectionPen, _SelectionBrush)
        _HandleTopLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleTopCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleTopRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleMiddleLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleMiddleRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleBottomLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleBottomCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleBottomRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)

        _CursorTopLeft = Cursors.SizeNWSE
        _CursorTopCenter = Cursors.SizeNS
        _CursorTopRight = Cursors.SizeNESW
        _CursorMiddleLeft = Cursors.SizeWE
        _CursorMiddleRight = Cursors.SizeWE
        _CursorBottomLeft = Cursors.SizeNESW
        _CursorBottomCenter = Cursors.SizeNS
        _CursorBottomRight = Cursors.SizeNWSE
        _CursorSelectionBody = Cursors.SizeAll
        Update()
    End Sub
    ''' <summary>
    ''' The most complete overload: caller-owned pen/brushes, an exclude brush, and an explicit move
    ''' area instead of the parent's Area.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objGripHandlePen As Pen, ByVal objGripHandleBrush As Brush, ByVal objSelectionPen As Pen, ByVal objSelectionBrush As Brush, ByVal objExcludeBrush As Brush, ByVal objMoveArea As Rectangle)
        MyBase.New(argParent)
        _GripHandlePenInner = Nothing
        _GripHandleBrushInner = Nothing
        _SelectionPenInner = Nothing
        _SelectionBrushInner = Nothing
        _ExcludeBrushInner = Nothing

        _GripHandlePen = objGripHandlePen
        _GripHandleBrush = objGripHandleBrush
        _SelectionPen = objSelectionPen
        _SelectionBrush = objSelectionBrush
        _ExcludeBrush = objExcludeBrush
        _MoveArea = objMoveArea
        _HandleMiddleCenter = New CGUIGripHandleBox(argParent, _SelectionPen, _SelectionBrush, _ExcludeBrush)
        _HandleTopLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleTopCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleTopRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleMiddleLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleMiddleRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleBottomLeft = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleBottomCenter = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)
        _HandleBottomRight = New CGUIGripHandleRoundBox(argParent, _GripHandlePen, _GripHandleBrush)

        ' Unlike the other overloads, the clamp area is also pushed to all nine handles here, so
        ' each handle gets the same bounds as the box's own body-drag clamp.
        _HandleMiddleCenter.MoveArea = objMoveArea
        _HandleTopLeft.MoveArea = objMoveArea
        _HandleTopCenter.MoveArea = objMoveArea
        _HandleTopRight.MoveArea = objMoveArea
        _HandleMiddleLeft.MoveArea = objMoveArea
        _HandleMiddleRight.MoveArea = objMoveArea
        _HandleBottomLeft.MoveArea = objMoveArea
        _HandleBottomCenter.MoveArea = objMoveArea
        _HandleBottomRight.MoveArea = objMoveArea

        _CursorTopLeft = Cursors.SizeNWSE
        _CursorTopCenter = Cursors.SizeNS
        _CursorTopRight = Cursors.SizeNESW
        _CursorMiddleLeft = Cursors.SizeWE
        _CursorMiddleRight = Cursors.SizeWE
        _CursorBottomLeft = Cursors.SizeNESW
        _CursorBottomCenter = Cursors.SizeNS
        _CursorBottomRight = Cursors.SizeNWSE
        _CursorSelectionBody = Cursors.SizeAll
        Update()
    End Sub
#Region "プロパティ"
    ''' <summary>
    ''' Each cursor setter calls Update, because cursors are only applied to the handles inside
    ''' SetGripHandleCoordFromMe. The new cursor therefore shows at once, mapped to whichever handle
    ''' currently plays that role.
    ''' </summary>
    Public Property CursorTopLeft() As Cursor
        Get
            Return _CursorTopLeft
        End Get
        Set(ByVal value As Cursor)
            _CursorTopLeft = value
            Me.Update()
        End Set
    End Property
    Public Property CursorTopCenter() As Cursor
        Get
            Return _CursorTopCenter
        End Get
        Set(ByVal value As Cursor)
            _CursorTopCenter = value
            Me.Update()
        End Set
    End Property
    Public Property CursorTopRight() As Cursor
        Get
            Return _CursorTopRight
        End Get
        Set(ByVal value As Cursor)
            _CursorTopRight = value
            Me.Update()
        End Set
    End Property
    Public Property CursorMiddleLeft() As Cursor
        Get
            Return _CursorMiddleLeft
        End Get
        Set(ByVal value As Cursor)
            _CursorMiddleLeft = value
            Me.Update()
        End Set
    End Property

    Public Property CursorMiddleRight() As Cursor
        Get
            Return _CursorMiddleRight
        End Get
        Set(ByVal value As Cursor)
            _CursorMiddleRight = value
            Me.Update()
        End Set
    End Property
    Public Property CursorBottomLeft() As Cursor
        Get
            Return _CursorBottomLeft
        End Get
        Set(ByVal value As Cursor)
            _CursorBottomLeft = value
            Me.Update()
        End Set
    End Property
    Public Property CursorBottomCenter() As Cursor
        Get
            Return _CursorBottomCenter
        End Get
        Set(ByVal value As Cursor)
            _CursorBottomCenter = value
            Me.Update()
        End Set
    End Property
    Public Property CursorBottomRight() As Cursor
        Get
            Return _CursorBottomRight
        End Get
        Set(ByVal value As Cursor)
            _CursorBottomRight = value
            Me.Update()
        End Set
    End Property
    Public Property CursorSelectionBody() As Cursor
        Get
            Return _CursorSelectionBody
        End Get
        Set(ByVal value As Cursor)
            _CursorSelectionBody = value
            Me.Update()
        End Set
    End Property
    ''' <summary>
    ''' Overloads the base Cursor so that reading or setting this box's cursor goes to the
    ''' selection-body cursor, the one shown over the middle-center handle.
    ''' </summary>
    Public Overloads Property Cursor() As Cursor
        Get
            Return _CursorSelectionBody
        End Get
        Set(ByVal value As Cursor)
            _CursorSelectionBody = value
            Me.Update()
        End Set
    End Property
    ''' <summary>
    ''' Top, Bottom, Left and Right return the edges in order whatever the drag direction. For
    ''' example, with _Top = 80 and _Bottom = 20, Top returns 20 and Bottom returns 80.
    ''' </summary>
    Public ReadOnly Property Top() As Integer
        Get
            If _Top > _Bottom Then
                Return _Bottom
            Else
                Return _Top
            End If
        End Get
    End Property
    Public ReadOnly Property Bottom() As Integer
        Get
            If _Top > _Bottom Then
                Return _Top
            Else
                Return _Bottom
            End If
        End Get
    End Property
    Public ReadOnly Property Left() As Integer
        Get
            If _Left > _Right Then
                Return _Right
            Else
                Return _Left
            End If
        End Get
    End Property
    Public ReadOnly Property Right() As Integer
        Get
            If _Left > _Right Then
                Return _Left
            Else
                Return _Right
            End If
        End Get
    End Property
    ''' <summary>
    ''' Getter returns the ordered top-left corner. The setter moves the box while keeping its width
    ''' and height.
    ''' </summary>
    Public Overrides Property DisplayLocation() As Point
        Get
            Dim x, y As Integer
            If _Left <= _Right Then
                x = _Left
            Else
                x = _Right
            End If
            If _Top <= _Bottom Then
                y = _Top
            Else
                y = _Bottom
            End If
            Return New Point(x, y)
        End Get
        Set(ByVal value As Point)
            ' Width and height are taken as absolute values first, because the setter below
            ' rebuilds the edges in normal order.
            Dim w, h As Integer
            If _Left <= _Right Then
                w = _Right - _Left
            Else
                w = _Left - _Right
            End If
            If _Top <= _Bottom Then
                h = _Bottom - _Top
            Else
                h = _Top - _Bottom
            End If
            ' After this the box is always in normal orientation. For example, _Left = 50, _Right
            ' = 10 and a value of (5, 5) give w = 40, so _Left = 5 and _Right = 45.
            _Left = value.X
            _Top = value.Y
            _Right = _Left + w
            _Bottom = _Top + h
            Me.Update()
        End Set
    End Property
    ''' <summary>
    ''' The getter builds an ordered rectangle from DisplayLocation and the absolute size. The
    ''' setter writes the edges straight from the rectangle, so a negative Width or Height would
    ''' store an inverted box.
    ''' </summary>
    Public Property DisplayRectangle() As Rectangle
        Get
            Dim size As Size
            If _Left >= _Right Then
                size.Width = _Left - _Right
            Else
                size.Width = _Right - _Left
            End If
            If _Top >= _Bottom Then
                size.Height = _Top - _Bottom
            Else
                size.Height = _Bottom - _Top
            End If
            Return New Rectangle(Me.DisplayLocation, size)
        End Get
        Set(ByVal value As Rectangle)
            _Left = value.Location.X
            _Top = value.Location.Y
            _Right = _Left + value.Size.Width
            _Bottom = _Top + value.Size.Height
            Me.Update()
        End Set
    End Property
    ''' <summary>
    ''' The getter is in local coordinates: the origin is always (0, 0) and only the absolute size
    ''' varies.
    ''' </summary>
    Public Overrides Property MouseArea() As Rectangle
        Get
            Dim width, height As Integer
            If _Left <= _Right Then
                width = _Right - _Left
            Else
                width = _Left - _Right
            End If
            If _Top <= _Bottom Then
                height = _Bottom - _Top
            Else
                height = _Top - _Bottom
            End If
            Return New Rectangle(0, 0, width, height)
        End Get
        Set(ByVal value As Rectangle)
            ' The setter ignores value.X and value.Y. It keeps the current ordered top-left corner
            ' and applies only the new width and height, so the result is again in normal
            ' orientation.
            Dim x, y As Integer
            If _Left <= _Right Then
                x = _Left
            Else
                x = _Right
            End If
            If _Top <= _Bottom Then
                y = _Top
            Else
                y = _Bottom
            End If
            _Left = x
            _Top = y
            _Right = x + value.Width
            _Bottom = y + value.Height
            Me.Update()
        End Set
    End Property
    ''' <summary>
    ''' Handle replacement rejects Nothing; the exception message asks for a CGUIGripHandleNon
    ''' instance to disable a handle instead. The setter does not call Update, so the new handle is
    ''' only repositioned and given a cursor at the next Update or drag.
    ''' </summary>
    Public Property HandleTopLeft() As CGUIGripHandleBase
        Get
            Return _HandleTopLeft
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleTopLeft = value
        End Set
    End Property
    Public Property HandleTopCenter() As CGUIGripHandleBase
        Get
            Return _HandleTopCenter
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleTopCenter = value
        End Set
    End Property
    Public Property HandleTopRight() As CGUIGripHandleBase
        Get
            Return _HandleTopRight
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleTopRight = value
        End Set
    End Property
    Public Property HandleMiddleLeft() As CGUIGripHandleBase
        Get
            Return _HandleMiddleLeft
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleMiddleLeft = value
        End Set
    End Property
    '中央4つのグリップハンドルはCGUIGripHandleBoxに統合してある。
    Public Property HandleMiddleCenter() As CGUIGripHandleBase
        Get
            ' The backing field is a CGUIGripHandleBox while the property type is the base class,
            ' so the value assigned here has to be convertible to CGUIGripHandleBox.
            Return _HandleMiddleCenter
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleMiddleCenter = value
        End Set
    End Property
    Public Property HandleMiddleRight() As CGUIGripHandleBase
        Get
            Return _HandleMiddleRight
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleMiddleRight = value
        End Set
    End Property
    Public Property HandleBottomLeft() As CGUIGripHandleBase
        Get
            Return _HandleBottomLeft
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleBottomLeft = value
        End Set
    End Property
    Public Property HandleBottomCenter() As CGUIGripHandleBase
        Get
            Return _HandleBottomCenter
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleBottomCenter = value
        End Set
    End Property
    Public Property HandleBottomRight() As CGUIGripHandleBase
        Get
            Return _HandleBottomRight
        End Get
        Set(ByVal value As CGUIGripHandleBase)
            If value Is Nothing Then
                Throw New Exception("Nothingは指定できません。無効なグリップハンドルを指定する場合はCGUIGripHandleNonクラスインスタンスを指定して下さい。")
            End If
            _HandleBottomRight = value
        End Set
    End Property
    ''' <summary>
    ''' Switches all eight resize handles to the given pen and then refreshes. If a pen had been
    ''' created from a color, it is disposed afterwards and the field cleared.
    ''' </summary>
    Public Property GripHandlePen() As Pen
        Get
            Return _GripHandlePen
        End Get
        Set(ByVal value As Pen)
            _GripHandlePen = value
            _HandleTopLeft.BorderPen = value
            _HandleTopCenter.BorderPen = value
            _HandleTopRight.BorderPen = value
            _HandleMiddleLeft.BorderPen = value
            _HandleMiddleRight.BorderPen = value
            _HandleBottomLeft.BorderPen = value
            _HandleBottomCenter.BorderPen = value
            _HandleBottomRight.BorderPen = value
            ' The owned pen is disposed only after every handle has been pointed at the new pen,
            ' so no handle draws with a disposed object. It is also not freed a second time in
            ' Dispose, because the field becomes Nothing.
            Me.Update()

            'ブラシ設定がある場合
            'ブラシ情報を常に上書きする
            If _GripHandlePenInner IsNot Nothing Then
                _GripHandlePenInner.Dispose()
            End If
            _GripHandlePenInner = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as GripHandlePen, applied to the fill brush of the eight resize handles.
    ''' </summary>
    Public Property GripHandleBrush() As Brush
        Get
            Return _GripHandleBrush
        End Get
        Set(ByVal value As Brush)
            _GripHandleBrush = value
            _HandleTopLeft.BackBrush = value
            _HandleTopCenter.BackBrush = value
            _HandleTopRight.BackBrush = value
            _HandleMiddleLeft.BackBrush = value
            _HandleMiddleRight.BackBrush = value
            _HandleBottomLeft.BackBrush = value
            _HandleBottomCenter.BackBrush = value
            _HandleBottomRight.BackBrush = value
            Me.Update()

            'ブラシ設定がある場合
            'ブラシ情報を常に上書きする
            If _GripHandleBrushInner IsNot Nothing Then
                _GripHandleBrushInner.Dispose()
            End If
            _GripHandleBrushInner = Nothing
        End Set
    End Property
    ''' <summary>
    ''' The selection border belongs only to the middle-center handle, so only that handle is
    ''' updated before the owned default pen is released.
    ''' </summary>
    Public Property SelectionPen() As Pen
        Get
            Return _SelectionPen
        End Get
        Set(ByVal value As Pen)
            _SelectionPen = value
            _HandleMiddleCenter.BorderPen = value
            Me.Update()

            'ブラシ設定がある場合
            'ブラシ情報を常に上書きする
            If _SelectionPenInner IsNot Nothing Then
                _SelectionPenInner.Dispose()
            End If
            _SelectionPenInner = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Replaces the body fill on the middle-center handle and releases the owned fill brush, if
    ''' there was one.
    ''' </summary>
    Public Property SelectionBrush() As Brush
        Get
            Return _SelectionBrush
        End Get
        Set(ByVal value As Brush)
            _SelectionBrush = value
            _HandleMiddleCenter.BackBrush = value
            Me.Update()

            'ブラシ設定がある場合
            'ブラシ情報を常に上書きする
            If _SelectionBrushInner IsNot Nothing Then
                _SelectionBrushInner.Dispose()
            End If
            _SelectionBrushInner = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Replaces the exclude brush on the body handle and then releases the owned brush created by
    ''' the exclude-color constructor.
    ''' </summary>
    Public Property ExcludeBrush() As Brush
        Get
            Return _ExcludeBrush
        End Get
        Set(ByVal value As Brush)
            _ExcludeBrush = value
            _HandleMiddleCenter.ExcludeBrush = value
            Me.Update()

            'ブラシ設定がある場合
            'ブラシ情報を常に上書きする
            If _ExcludeBrushInner IsNot Nothing Then
                _ExcludeBrushInner.Dispose()
            End If
            _ExcludeBrushInner = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Stores the clamp area used by HandleMiddleCenterProc and passes it to all nine handles, so
    ''' the box and its handles all share the same bounds.
    ''' </summary>
    Public Property MoveArea() As Rectangle
        Get
            Return _MoveArea
        End Get
        Set(ByVal value As Rectangle)
            _MoveArea = value
            _HandleTopLeft.MoveArea = value
            _HandleTopCenter.MoveArea = value
            _HandleTopRight.MoveArea = value
            _HandleMiddleLeft.MoveArea = value
            _HandleMiddleRight.MoveArea = value
            _HandleBottomLeft.MoveArea = value
            _HandleBottomCenter.MoveArea = value
            _HandleBottomRight.MoveArea = value
            _HandleMiddleCenter.MoveArea = value
            Me.Update()
        End Set
    End Property
    ''' <summary>
    ''' Sets the visibility of the child handles before the base flag, so hiding the box also hides
    ''' every handle.
    ''' </summary>
    Public Overrides Property Visible() As Boolean
        Get
            Return (MyBase.Visible)
        End Get
        Set(ByVal value As Boolean)
            Me.SetChildVisible(value)
            MyBase.Visible = value
        End Set
    End Property
#End Region
#Region "メソッド"
    '通常使用しない方がよい
    Public Sub SetRectangle(ByVal rect As Rectangle)
        ' Takes the System.Drawing.Rectangle edges directly, where Right = X + Width and Bottom =
        ' Y + Height. A negative size therefore stores an inverted box, which
        ' SetGripHandleCoordFromMe handles through its cursor cases.
        _Left = rect.Left
        _Right = rect.Right
        _Top = rect.Top
        _Bottom = rect.Bottom
        Me.Update()
    End Sub
#End Region
#Region "外部接続イベント取り次ぎ"

    ''' <summary>
    ''' MouseDown from any of the nine handles is forwarded as GripHandleMouseDown with this box as
    ''' the sender.
    ''' </summary>
    Private Sub _HandleTopLeft_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleTopLeft.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleTopCenter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleTopCenter.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleTopRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleTopRight.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleMiddleLeft_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleMiddleLeft.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleMiddleCenter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleMiddleCenter.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleMiddleRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleMiddleRight.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleBottomLeft_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleBottomLeft.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleBottomCenter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleBottomCenter.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub
    Private Sub _HandleBottomRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleBottomRight.MouseDown
        RaiseEvent GripHandleMouseDown(Me, e)
    End Sub

    ''' <summary>
    ''' MouseUp is forwarded in the same way, one handler per handle, all raising the single
    ''' GripHandleMouseUp event.
    ''' </summary>
    Private Sub _HandleTopLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleTopLeft.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleTopCenter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleTopCenter.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleTopRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleTopRight.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleMiddleLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleMiddleLeft.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleMiddleCenter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleMiddleCenter.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleMiddleRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleMiddleRight.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleBottomLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleBottomLeft.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleBottomCenter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleBottomCenter.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
    Private Sub _HandleBottomRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _HandleBottomRight.MouseUp
        RaiseEvent GripHandleMouseUp(Me, e)
    End Sub
#End Region
#Region "グリップハンドルのイベント"
    ''' <summary>
    ''' Each LocationChangingByMouse handler hands off to an overridable Proc, so a derived class
    ''' can change how a handle drag reshapes the box.
    ''' </summary>
    Private Sub _HandleTopLeft_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleTopLeft.LocationChangingByMouse
        Me.HandleTopLeftProc(sender, Location)
    End Sub
    Private Sub _HandleTopCenter_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleTopCenter.LocationChangingByMouse
        Me.HandleTopCenterProc(sender, Location)
    End Sub
    Private Sub _HandleTopRight_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleTopRight.LocationChangingByMouse
        Me.HandleTopRightProc(sender, Location)
    End Sub
    Private Sub _HandleMiddleLeft_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleMiddleLeft.LocationChangingByMouse
        Me.HandleMiddleLeftProc(sender, Location)
    End Sub
    Private Sub _HandleMiddleCenter_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleMiddleCenter.LocationChangingByMouse
        Me.HandleMiddleCenterProc(sender, Location)
    End Sub
    Private Sub _HandleMiddleRight_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleMiddleRight.LocationChangingByMouse
        Me.HandleMiddleRightProc(sender, Location)
    End Sub
    Private Sub _HandleBottomLeft_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleBottomLeft.LocationChangingByMouse
        Me.HandleBottomLeftProc(sender, Location)
    End Sub
    Private Sub _HandleBottomCenter_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleBottomCenter.LocationChangingByMouse
        Me.HandleBottomCenterProc(sender, Location)
    End Sub
    Private Sub _HandleBottomRight_LocationChangingByMouse(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point) Handles _HandleBottomRight.LocationChangingByMouse
        Me.HandleBottomRightProc(sender, Location)
    End Sub
    ''' <summary>
    ''' The handle has already moved when this runs, so the new corner is read from the handle's X/Y
    ''' rather than from Location. SetGripHandleCoordFromMe then recenters the middle handles, which
    ''' depend on this corner.
    ''' </summary>
    Protected Overridable Sub HandleTopLeftProc(ByVal sender As Object, ByVal Location As Object)
        _Left = _HandleTopLeft.X
        _Top = _HandleTopLeft.Y
        Me.SetGripHandleCoordFromMe()
    End Sub
    ''' <summary>
    ''' An edge-center handle changes only one edge. The other coordinate of the dragged handle is
    ''' overwritten by SetGripHandleCoordFromMe, which snaps it back to the center line.
    ''' </summary>
    Protected Overridable Sub HandleTopCenterProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        _Top = _HandleTopCenter.Y
        Me.SetGripHandleCoordFromMe()
    End Sub
    ''' <summary>
    ''' The top-right corner drives _Right and _Top. Dragging it left past _Left makes the box
    ''' inverted, which is allowed here.
    ''' </summary>
    Protected Overridable Sub HandleTopRightProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        _Right = _HandleTopRight.X
        _Top = _HandleTopRight.Y
        Me.SetGripHandleCoordFromMe()
    End Sub
    ''' <summary>
    ''' Only _Left follows the handle; its Y is reset to the vertical center during the
    ''' repositioning step.
    ''' </summary>
    Protected Overridable Sub HandleMiddleLeftProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        _Left = _HandleMiddleLeft.X
        Me.SetGripHandleCoordFromMe()
    End Sub
    ''' <summary>
    ''' Moves the whole box by the distance the body handle moved away from the box's current
    ''' center, clamped so that the box stays inside _MoveArea.
    ''' </summary>
    Protected Overridable Sub HandleMiddleCenterProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        '選択範囲の中央4つのグリップハンドルは中央の１つのCGUIGripHandlebox統合
        '内部コントロール対応の為、LeftよりRightが大きくなる可能性がある点、TopよりBottomが大きくなる本個があるの点に問題がある。
        Dim centerX, centerY As Integer
        Dim moveX, moveY As Integer
        Dim small_X, small_Y As Integer
        Dim large_X, large_Y As Integer
        Dim size_X, size_Y As Integer
        ' The ordered minimum edges are needed because the raw edges may be inverted, and the
        ' center has to be measured from the smaller value.
        Dim minLeft As Integer = _Left
        If minLeft > _Right Then
            minLeft = _Right
        End If
        Dim minTop As Integer = _Top
        If minTop > _Bottom Then
            minTop = _Bottom
        End If

        'サイズX
        If _Left < _Right Then
            size_X = _Right - _Left
        Else
            size_X = _Left - _Right
        End If
        'サイズY
        If _Top < _Bottom Then
            size_Y = _Bottom - _Top
        Else
            size_Y = _Top - _Bottom
        End If
        'センターポイント
        centerX = minLeft + (size_X \ 2)
        ' Integer division truncates, so for an odd size the center rounds toward the smaller
        ' edge. For example, minTop = 20 with a height of 21 gives centerY = 30.
        centerY = minTop + (size_Y \ 2)

        ' The handle's new position minus the old center gives the drag step. For example, with a
        ' box from 10 to 50 horizontally (centerX 30) and the handle now at X = 35, moveX = 5.
        moveX = _HandleMiddleCenter.X - centerX
        moveY = _HandleMiddleCenter.Y - centerY
        '左判定 & 上判定
        If _Left <= _Right Then
            small_X = _Left
            large_X = _Right
        Else
            small_X = _Right
            large_X = _Left
        End If
        If _Top <= _Bottom Then
            small_Y = _Top
            large_Y = _Bottom
        Else
            small_Y = _Bottom
            large_Y = _Top
        End If

        ' Clamp: if the step would push an edge out of the area, it is shortened so that edge
        ' lands exactly on the boundary. For example, with the box 10 to 50, area 0 to 100 and
        ' moveX = 60, large_X would reach 110, so moveX becomes 50 and the box becomes 60 to 100.
        If small_X + moveX < _MoveArea.Left Then
            moveX = _MoveArea.Left - small_X
        ElseIf large_X + moveX >= _MoveArea.Right Then
            moveX = _MoveArea.Right - large_X
        End If

        If small_Y + moveY < _MoveArea.Top Then
            moveY = _MoveArea.Top - small_Y
        ElseIf large_Y + moveY >= _MoveArea.Bottom Then
            moveY = _MoveArea.Bottom - large_Y
        End If
        ' All four raw edges shift by the same amount, so the size and any inversion are
        ' preserved.
        _Left = _Left + moveX
        _Top = _Top + moveY
        _Right = _Right + moveX
        _Bottom = _Bottom + moveY
        Me.SetGripHandleCoordFromMe()
        ' Control.MousePosition is in screen coordinates and is converted into the parent canvas's
        ' client space, the same space as the handle coordinates.
        Dim l_ClientLocation As Point = _Parent.PointToClient(Control.MousePosition)


        ' After clamping, the handle sits at the new center rather than where the mouse dragged
        ' it. Its drag offset is reset to the current mouse-to-handle distance so the offset
        ' matches the clamped position.
        _HandleMiddleCenter.DragStartOffset = New Point(l_ClientLocation.X - _HandleMiddleCenter.X, l_ClientLocation.Y - _HandleMiddleCenter.Y)
    End Sub
    ''' <summary>
    ''' Only _Right follows the handle; a drag past _Left inverts the box horizontally.
    ''' </summary>
    Protected Overridable Sub HandleMiddleRightProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        _Right = _HandleMiddleRight.X
        Me.SetGripHandleCoordFromMe()
    End Sub
    ''' <summary>
    ''' The bottom-left corner drives _Left and _Bottom together.
    ''' </summary>
    Protected Overridable Sub HandleBottomLeftProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        _Left = _HandleBottomLeft.X
        _Bottom = _HandleBottomLeft.Y
        Me.SetGripHandleCoordFromMe()
    End Sub
    Protected Overridable Sub HandleBottomCenterProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        _Bottom = _HandleBottomCenter.Y
        Me.SetGripHandleCoordFromMe()
    End Sub
    ''' <summary>
    ''' The bottom-right corner drives _Right and _Bottom. Only the body drag clamps to _MoveArea;
    ''' this Proc stores the handle's coordinates unchanged.
    ''' </summary>
    Protected Overridable Sub HandleBottomRightProc(ByVal sender As CGUIGripHandleBase, ByVal Location As System.Drawing.Point)
        _Right = _HandleBottomRight.X
        _Bottom = _HandleBottomRight.Y
        Me.SetGripHandleCoordFromMe()
    End Sub

#End Region
#Region "制限事項"
    ''' <summary>
    ''' Called by every setter that changes geometry, cursors or drawing objects. Handles are always
    ''' repositioned, but the parent is repainted only when layout is not suspended.
    ''' </summary>
    Protected Overridable Sub Update()
        Me.SetGripHandleCoordFromMe()
        If Not LayoutSuspened Then
            _Parent.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Derives the position and cursor of every handle from the four raw edges, then raises
    ''' SizeChanged. All the drag Procs rely on this to put the handles they did not drive back into
    ''' place.
    ''' </summary>
    Protected Overridable Sub SetGripHandleCoordFromMe()
        Dim centerX, centerY As Integer
        Dim width, height As Integer
        Dim minLeft As Integer = _Left
        If minLeft > _Right Then
            minLeft = _Right
        End If
        Dim minTop As Integer = _Top
        If minTop > _Bottom Then
            minTop = _Bottom
        End If
        If _Left < _Right Then
            width = _Right - _Left
        Else
            width = _Left - _Right
        End If
        If _Top < _Bottom Then
            height = _Bottom - _Top
        Else
            height = _Top - _Bottom
        End If
        'センターポイント
        centerX = minLeft + (width \ 2)
        centerY = minTop + (height \ 2)
        ' The corner and edge handles use the raw edges, not the ordered ones. In an inverted box
        ' the TopLeft handle therefore sits at the visually bottom-right corner, and the cursor
        ' cases below compensate for this.
        _HandleTopLeft.X = _Left
        _HandleTopLeft.Y = _Top
        _HandleTopCenter.X = centerX
        _HandleTopCenter.Y = _Top
        _HandleTopRight.X = _Right
        _HandleTopRight.Y = _Top
        _HandleMiddleLeft.X = _Left
        _HandleMiddleLeft.Y = centerY
        _HandleMiddleRight.X = _Right
        _HandleMiddleRight.Y = centerY
        _HandleBottomLeft.X = _Left
        _HandleBottomLeft.Y = _Bottom
        _HandleBottomCenter.X = centerX
        _HandleBottomCenter.Y = _Bottom
        _HandleBottomRight.X = _Right
        _HandleBottomRight.Y = _Bottom


        ' The body handle sits at the center, and its mouse area is offset so that it covers the
        ' whole box. For example, width 40 and height 20 give X = -20, Y = -10; with width 41,
        ' (-41) \ 2 = -20, so the area still starts at minLeft.
        Dim middleCenterMouseArea As New Rectangle
        middleCenterMouseArea.X = (-1 * width) \ 2
        middleCenterMouseArea.Y = (-1 * height) \ 2
        middleCenterMouseArea.Width = width
        middleCenterMouseArea.Height = height
        _HandleMiddleCenter.X = centerX
        _HandleMiddleCenter.Y = centerY
        _HandleMiddleCenter.MouseArea = middleCenterMouseArea


        ' Four cases cover the orientations. In the normal case each handle gets its own cursor;
        ' when an axis is inverted, the handles on that axis swap cursors so each one shows the
        ' arrow of its visual position. For example, with _Top > _Bottom the TopLeft handle is
        ' visually bottom-left and gets _CursorBottomLeft.
        If (_Left <= _Right And _Top <= _Bottom) Then
            'topLeft
            'topCenter
            'topRight
            'middleLeft
            'middleCenter
            'middleRight
            'bottomLeft
            'bottomCenter
            'bottomRight
            _HandleTopLeft.Cursor = _CursorTopLeft
            _HandleTopCenter.Cursor = _CursorTopCenter
            _HandleTopRight.Cursor = _CursorTopRight
            _HandleMiddleLeft.Cursor = _CursorMiddleLeft
            _HandleMiddleRight.Cursor = _CursorMiddleRight
            _HandleBottomLeft.Cursor = _CursorBottomLeft
            _HandleBottomCenter.Cursor = _CursorBottomCenter
            _HandleBottomRight.Cursor = _CursorBottomRight
            _HandleMiddleCenter.Cursor = _CursorSelectionBody
        ElseIf (_Left <= _Right And _Top > _Bottom) Then
            'bottomLeft
            'bottomCenter
            'bottomRight
            'middleLeft
            'middleCenter
            'middleRight
            'topLeft
            'topCenter
            'topRight
            _HandleTopLeft.Cursor = _CursorBottomLeft
            _HandleTopCenter.Cursor = _CursorBottomCenter
            _HandleTopRight.Cursor = _CursorBottomRight
            _HandleMiddleLeft.Cursor = _CursorMiddleLeft
            _HandleMiddleRight.Cursor = _CursorMiddleRight
            _HandleBottomLeft.Cursor = _CursorTopLeft
            _HandleBottomCenter.Cursor = _CursorTopCenter
            _HandleBottomRight.Cursor = _CursorTopRight
            _HandleMiddleCenter.Cursor = _CursorSelectionBody
        ElseIf (_Left > _Right And _Top <= _Bottom) Then
            'topRight
            'topCenter
            'topLeft
            'middleRight
            'middleCenter
            'middleLeft
            'bottomRight
            'bottomCenter
            'bottomLeft
            _HandleTopLeft.Cursor = _CursorTopRight
            ' Horizontal inversion: left and right swap, while the top/bottom roles and the
            ' center-column cursors stay as they are.
            _HandleTopCenter.Cursor = _CursorTopCenter
            _HandleTopRight.Cursor = _CursorTopLeft
            _HandleMiddleLeft.Cursor = _CursorMiddleRight
            _HandleMiddleRight.Cursor = _CursorMiddleLeft
            _HandleBottomLeft.Cursor = _CursorBottomRight
            _HandleBottomCenter.Cursor = _CursorBottomCenter
            _HandleBottomRight.Cursor = _CursorBottomLeft
            _HandleMiddleCenter.Cursor = _CursorSelectionBody
        Else
            'bottomRight
            'bottomCenter
            'bottomLeft
            'middleRight
            'middleCenter
            'middleLeft
            'topRight
            'topCenter
            'topLeft
            _HandleTopLeft.Cursor = _CursorBottomRight
            ' Both axes inverted: every corner takes the cursor of the diagonally opposite role,
            ' and the middle-left and middle-right handles swap.
            _HandleTopCenter.Cursor = _CursorBottomCenter
            _HandleTopRight.Cursor = _CursorBottomLeft
            _HandleMiddleLeft.Cursor = _CursorMiddleRight
            _HandleMiddleRight.Cursor = _CursorMiddleLeft
            _HandleBottomLeft.Cursor = _CursorTopRight
            _HandleBottomCenter.Cursor = _CursorTopCenter
            _HandleBottomRight.Cursor = _CursorTopLeft
            _HandleMiddleCenter.Cursor = _CursorSelectionBody
        End If
        ' Raised even during construction, from the Update call in each constructor, before any
        ' caller could have subscribed.
        RaiseEvent SizeChanged(Me)
    End Sub

    ''' <summary>
    ''' Sets Visible on each handle reached through the public properties, skipping any that are
    ''' Nothing. The updates run between ResumeLayout and SuspendLayout, and the box is refreshed
    ''' afterwards.
    ''' </summary>
    Private Sub SetChildVisible(ByVal childVisible As Boolean)
        Me.ResumeLayout()
        If Not (Me.HandleTopLeft Is Nothing) Then
            Me.HandleTopLeft.Visible = childVisible
        End If
        If Not (Me.HandleTopCenter Is Nothing) Then
            Me.HandleTopCenter.Visible = childVisible
        End If
        If Not (Me.HandleTopRight Is Nothing) Then
            Me.HandleTopRight.Visible = childVisible
        End If

        If Not (Me.HandleMiddleLeft Is Nothing) Then
            Me.HandleMiddleLeft.Visible = childVisible
        End If
        If Not (Me.HandleMiddleCenter Is Nothing) Then
            Me.HandleMiddleCenter.Visible = childVisible
        End If
        If Not (Me.HandleMiddleRight Is Nothing) Then
            Me.HandleMiddleRight.Visible = childVisible
        End If
        If Not (Me.HandleBottomLeft Is Nothing) Then
            Me.HandleBottomLeft.Visible = childVisible
        End If
        If Not (Me.HandleBottomCenter Is Nothing) Then
            Me.HandleBottomCenter.Visible = childVisible
        End If
        If Not (Me.HandleBottomRight Is Nothing) Then
            Me.HandleBottomRight.Visible = childVisible
        End If
        Me.SuspendLayout()

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Only the Inner drawing objects created by this class are freed; caller-supplied pens and
    ''' brushes are left to their owner. Finally makes sure the base dispose runs even if releasing
    ''' one of them throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Fields already cleared by a property setter are Nothing at this point and are passed
            ' to CSafeDispose.SafeDispose in that state.
            CSafeDispose.SafeDispose(_GripHandlePenInner)
            CSafeDispose.SafeDispose(_GripHandleBrushInner)
            CSafeDispose.SafeDispose(_SelectionPenInner)
            CSafeDispose.SafeDispose(_SelectionBrushInner)
            CSafeDispose.SafeDispose(_ExcludeBrushInner)
        Finally

            MyBase.Dispose(disposing)

        End Try
    End Sub

#End Region
End Class
