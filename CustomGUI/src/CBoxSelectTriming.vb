' Sets up a box-selection overlay on a CGUICanvas on top of CBoxSelectBasic. It turns off mouse
' input on the box and its center handle, and swaps the eight edge and corner grip handles for
' CGUIGripHandleBox instances sized from the constants below. Every constructor follows the same
' order: base construction, drawing objects, removing the old handles from the parent's
' GUICollection, building new handles with the grip pen and brush, then ResumeLayout and Update.
' Pens and brushes this class creates sit in the _..._Defualt fields so Dispose can release them.
' When the center handle is processed, the box coordinates are pushed to the handles before the
' drag offset is measured.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class CBoxSelectTriming
    Inherits CBoxSelectBasic

    ''' <summary>
    ''' Each offset is minus the integer half of a handle side: 7 \ 2 = 3 and 17 \ 2 = 8. A 7-pixel
    ''' side therefore spans -3 to +3 around zero, and a 17-pixel side spans -8 to +8. Corner
    ''' handles use C_GRIP_OFFSET_X on both axes.
    ''' </summary>
    Private Const C_GRIP_OFFSET_X As Int32 = -3
    Private Const C_GRIP_OFFSET_X_REV As Int32 = -3
    Private Const C_GRIP_OFFSET_Y As Int32 = -8
    Private Const C_GRIP_WIDTH As Int32 = 7
    Private Const C_GRIP_HEIGHT As Int32 = 17

    ''' <summary>
    ''' Default grip handles use an opaque white outline and an opaque black fill. The exclude color
    ''' has alpha 128, so it is drawn half transparent.
    ''' </summary>
    Private ReadOnly C_GRIP_HANDLE_PEN_DEFAULT_COLOR As Color = Color.FromArgb(255, 255, 255, 255)
    Private ReadOnly C_GRIP_HANDLE_BRUSH_DEFAULT_COLOR As Color = Color.FromArgb(255, 0, 0, 0)
    Private ReadOnly C_EXCLUDE_DEFAULT_COLOR As Color = Color.FromArgb(128, 16, 0, 48)

    ''' <summary>
    ''' Every instance builds its own default pen and brushes from the colors above, and Dispose
    ''' releases whatever these fields hold at that time. The selection defaults start as Nothing.
    ''' </summary>
    Private _GripHandlePen_Defualt As Pen = New Pen(C_GRIP_HANDLE_PEN_DEFAULT_COLOR)
    Private _GripHandleBrush_Defualt As Brush = New SolidBrush(C_GRIP_HANDLE_BRUSH_DEFAULT_COLOR)
    Private _SelectionPen_Defualt As Pen = Nothing
    Private _SelectionBrush_Defualt As Brush = Nothing
    Private _ExcludeBrush_Defualt As Brush = New SolidBrush(C_EXCLUDE_DEFAULT_COLOR)

    ''' <summary>
    ''' Uses the default grip, selection and exclude objects. The selection pen and brush stay
    ''' Nothing here, because their default fields are never filled by this constructor.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas)
        MyBase.New(argParent)

        SuspendLayout()

        ' Mouse input is turned off for the box itself and, further down, for its center handle.
        MouseEnable = False

        ' The grip pen and brush must be assigned before the new handles are built, because each
        ' handle constructor receives GripHandlePen and GripHandleBrush.
        GripHandlePen = _GripHandlePen_Defualt
        GripHandleBrush = _GripHandleBrush_Defualt
        SelectionPen = _SelectionPen_Defualt
        SelectionBrush = _SelectionBrush_Defualt
        ExcludeBrush = _ExcludeBrush_Defualt

        HandleMiddleCenter.MouseEnable = False

        ' The handles present after the base constructor are taken out of the parent's collection
        ' before the properties are reassigned. Without this, the discarded boxes would stay in
        ' that collection.
        Parent.GUICollection.Remove(HandleTopLeft)
        Parent.GUICollection.Remove(HandleTopCenter)
        Parent.GUICollection.Remove(HandleTopRight)
        Parent.GUICollection.Remove(HandleMiddleLeft)
        Parent.GUICollection.Remove(HandleMiddleRight)
        Parent.GUICollection.Remove(HandleBottomLeft)
        Parent.GUICollection.Remove(HandleBottomCenter)
        Parent.GUICollection.Remove(HandleBottomRight)

        ' Corner boxes are 7 by 7 at (-3, -3). Top and bottom center boxes are 17 wide and 7 high
        ' at (-8, -3). Middle left and right boxes are 7 wide and 17 high at (-3, -8).
        HandleTopLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleTopCenter = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_Y, C_GRIP_OFFSET_X), New Size(C_GRIP_HEIGHT, C_GRIP_WIDTH)))
        HandleTopRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleMiddleLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_Y), New Size(C_GRIP_WIDTH, C_GRIP_HEIGHT)))
        HandleMiddleRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_Y), New Size(C_GRIP_WIDTH, C_GRIP_HEIGHT)))
        HandleBottomLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleBottomCenter = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_Y, C_GRIP_OFFSET_X), New Size(C_GRIP_HEIGHT, C_GRIP_WIDTH)))
        HandleBottomRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))


        ' Update runs only after layout resumes, so it sees the finished set of handles and
        ' drawing objects.
        ResumeLayout()

        Update()
    End Sub

    ''' <summary>
    ''' Builds the selection pen from the given border color with a dotted dash style. The selection
    ''' brush stays Nothing, and the exclude brush is rebuilt from the given color.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objSelectionBorderColor As Color, ByVal objExcludeColor As Color)
        MyBase.New(argParent)

        SuspendLayout()

        MouseEnable = False

        GripHandlePen = _GripHandlePen_Defualt
        GripHandleBrush = _GripHandleBrush_Defualt
        ' The new pen is kept in the default field so that Dispose releases it.
        _SelectionPen_Defualt = New Pen(objSelectionBorderColor)
        SelectionPen = _SelectionPen_Defualt
        SelectionPen.DashStyle = DashStyle.Dot
        SelectionBrush = _SelectionBrush_Defualt
        ' Kept in the field so that Dispose releases the brush this constructor created. The
        ' field's own first brush is released here, as it is replaced.
        CSafeDispose.SafeDispose(_ExcludeBrush_Defualt)
        _ExcludeBrush_Defualt = New SolidBrush(objExcludeColor)
        ExcludeBrush = _ExcludeBrush_Defualt

        HandleMiddleCenter.MouseEnable = False

        Parent.GUICollection.Remove(HandleTopLeft)
        Parent.GUICollection.Remove(HandleTopCenter)
        Parent.GUICollection.Remove(HandleTopRight)
        Parent.GUICollection.Remove(HandleMiddleLeft)
        Parent.GUICollection.Remove(HandleMiddleRight)
        Parent.GUICollection.Remove(HandleBottomLeft)
        Parent.GUICollection.Remove(HandleBottomCenter)
        Parent.GUICollection.Remove(HandleBottomRight)

        HandleTopLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleTopCenter = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_Y, C_GRIP_OFFSET_X), New Size(C_GRIP_HEIGHT, C_GRIP_WIDTH)))
        HandleTopRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleMiddleLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_Y), New Size(C_GRIP_WIDTH, C_GRIP_HEIGHT)))
        HandleMiddleRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_Y), New Size(C_GRIP_WIDTH, C_GRIP_HEIGHT)))
        HandleBottomLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleBottomCenter = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_Y, C_GRIP_OFFSET_X), New Size(C_GRIP_HEIGHT, C_GRIP_WIDTH)))
        HandleBottomRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))


        ResumeLayout()

        Update()
    End Sub

    ''' <summary>
    ''' Assigns caller-supplied drawing objects directly. Dispose releases only the _..._Defualt
    ''' fields, so these objects are not released by this class's Dispose, while the default grip
    ''' and exclude objects made by the field initializers still are.
    ''' </summary>
    Public Sub New(ByVal argParent As CGUICanvas, ByVal objGripHandlePen As Pen, ByVal objGripHandleBrush As Brush, ByVal objSelectionPen As Pen, ByVal objSelectionBrush As Brush, ByVal objExcludeBrush As Brush)
        MyBase.New(argParent)

        SuspendLayout()

        MouseEnable = False

        GripHandlePen = objGripHandlePen
        GripHandleBrush = objGripHandleBrush
        SelectionPen = objSelectionPen
        ' This sets the dash style on the caller's own Pen object, so the change is visible
        ' wherever that pen is used. objSelectionPen must not be Nothing, or this line throws
        ' NullReferenceException.
        SelectionPen.DashStyle = DashStyle.Dot
        SelectionBrush = objSelectionBrush
        ExcludeBrush = objExcludeBrush


        HandleMiddleCenter.MouseEnable = False

        Parent.GUICollection.Remove(HandleTopLeft)
        Parent.GUICollection.Remove(HandleTopCenter)
        Parent.GUICollection.Remove(HandleTopRight)
        Parent.GUICollection.Remove(HandleMiddleLeft)
        Parent.GUICollection.Remove(HandleMiddleRight)
        Parent.GUICollection.Remove(HandleBottomLeft)
        Parent.GUICollection.Remove(HandleBottomCenter)
        Parent.GUICollection.Remove(HandleBottomRight)

        ' The handle layout matches the other two constructors, using the caller's grip pen and
        ' brush as assigned above.
        HandleTopLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleTopCenter = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_Y, C_GRIP_OFFSET_X), New Size(C_GRIP_HEIGHT, C_GRIP_WIDTH)))
        HandleTopRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleMiddleLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_Y), New Size(C_GRIP_WIDTH, C_GRIP_HEIGHT)))
        HandleMiddleRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_Y), New Size(C_GRIP_WIDTH, C_GRIP_HEIGHT)))
        HandleBottomLeft = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))
        HandleBottomCenter = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_Y, C_GRIP_OFFSET_X), New Size(C_GRIP_HEIGHT, C_GRIP_WIDTH)))
        HandleBottomRight = New CGUIGripHandleBox(argParent,
                                        GripHandlePen,
                                        GripHandleBrush,
                                        New Rectangle(New Point(C_GRIP_OFFSET_X, C_GRIP_OFFSET_X), New Size(C_GRIP_WIDTH, C_GRIP_WIDTH)))


        ResumeLayout()

        Update()
    End Sub

    ''' <summary>
    ''' Releases the default pen and brushes whatever the value of disposing. Exceptions from
    ''' releasing them are swallowed, and the Finally block makes sure the base Dispose still runs.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            CSafeDispose.SafeDispose(_GripHandlePen_Defualt)
            CSafeDispose.SafeDispose(_GripHandleBrush_Defualt)
            CSafeDispose.SafeDispose(_SelectionPen_Defualt)
            CSafeDispose.SafeDispose(_SelectionBrush_Defualt)
            CSafeDispose.SafeDispose(_ExcludeBrush_Defualt)
        Catch ex As Exception

        Finally
            MyBase.Dispose(disposing)
        End Try


    End Sub

    ''' <summary>
    ''' Calls SetGripHandleCoordFromMe first so the center handle's X and Y reflect the box's
    ''' current position. Then it stores how far the cursor is from that handle's origin.
    ''' </summary>
    Protected Overrides Sub HandleMiddleCenterProc(sender As CGUIGripHandleBase, Location As Point)
        SetGripHandleCoordFromMe()

        ' Control.MousePosition is in screen coordinates. PointToClient converts it to the
        ' parent's client coordinates, the same space as the handle's X and Y.
        Dim objCurPos As Point = _Parent.PointToClient(Control.MousePosition)

        ' Example: a cursor at (150, 90) and a handle at (100, 60) give a DragStartOffset of (50,
        ' 30).
        HandleMiddleCenter.DragStartOffset = New Point(objCurPos.X - HandleMiddleCenter.X, objCurPos.Y - HandleMiddleCenter.Y)
    End Sub

End Class
