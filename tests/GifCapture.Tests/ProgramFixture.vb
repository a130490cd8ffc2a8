Imports System.Threading
Imports System.Reflection
Imports GifCapture

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' GifCapture started once for the whole run, the way the program starts: My.MyApplication.Main
''' on a thread of its own, through the licence gate in trial (blank key, 使用開始), with
''' -minimumform. The run has its own HOME and TMPDIR (see the Makefile), so the gate is fresh.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Public ReadOnly Property Main As frmMain
    Public Property GateMessage As String
    Public Property GateButtonText As String
    ''' <summary>Whether the editor went to the tray (minimized) at start.</summary>
    Public Property StartedInTray As Boolean

    Private ReadOnly _Thread As Thread

    Public Sub New()
        Dim objStarted As New ManualResetEvent(False)
        _Thread = New Thread(Sub()
                                 UiHelper.WhenShown(Of frmLicenceDialog)(Sub(d)
                                                                              GateMessage = d.Message
                                                                              GateButtonText = d.btnOK.Text
                                                                              d.btnOK.PerformClick()
                                                                          End Sub)
                                 UiHelper.WhenShown(Of frmMain)(Sub(f)
                                                                     _Main = f
                                                                     objStarted.Set()
                                                                 End Sub)
                                 GifCapture.My.MyApplication.Main(New String() {"-minimumform"})
                             End Sub)
        _Thread.SetApartmentState(ApartmentState.STA)
        _Thread.IsBackground = True
        _Thread.Start()
        If Not objStarted.WaitOne(60000) Then
            ' A program stuck in a dialog can't be unloaded: the run ends here.
            Console.WriteLine("GifCapture did not open its editor.")
            Environment.Exit(1)
        End If
        StartedInTray = TryWaitFor(Function() Main.WindowState = FormWindowState.Minimized)
        ' Back from the tray, as 編集画面を開く does.
        Run(Sub() Main.objNotifyContextMenuStrip_OpenForm.PerformClick())
        WaitFor(Function() Main.WindowState = FormWindowState.Normal, "the editor to open")
    End Sub

    ''' <summary>Runs the action on the program's UI thread and waits for it.</summary>
    Public Sub Run(ByVal action As Action)
        Main.Invoke(action)
    End Sub

    Public Function Run(Of T)(ByVal func As Func(Of T)) As T
        Return DirectCast(Main.Invoke(func), T)
    End Function

    ''' <summary>Waits, letting the program run, until the condition holds on its UI thread.</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal strWhat As String = "condition")
        If Not TryWaitFor(condition) Then Throw New TimeoutException("Timed out waiting for " & strWhat)
    End Sub

    Public Function TryWaitFor(ByVal condition As Func(Of Boolean), Optional ByVal intSeconds As Integer = 20) As Boolean
        Dim dtmEnd As Date = Date.Now.AddSeconds(intSeconds)
        Do Until Run(condition)
            If Date.Now > dtmEnd Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>The editor's canvas, as frmMain holds it.</summary>
    Public ReadOnly Property Canvas As CCaptureImageCanvas
        Get
            Return Main._CaptureImageCanvas
        End Get
    End Property

    ''' <summary>
    ''' Another program's window: a borderless window of one colour at a known place, in front and
    ''' focused. Closed by the caller.
    ''' </summary>
    Public Function ShowWindow(ByVal objBounds As Rectangle, ByVal objColor As Color) As Form
        Dim objForm As Form = Run(Function()
                                      Dim f As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual,
                                                              .Bounds = objBounds, .BackColor = objColor, .ShowInTaskbar = False, .TopMost = True}
                                      f.Show()
                                      Return f
                                  End Function)
        Dim strId As String = Run(Function() objForm.Handle.ToString())
        Shell("xdotool", "windowfocus --sync " & strId)
        Thread.Sleep(300)
        Return objForm
    End Function

    ''' <summary>Presses keys on the X display and waits for the editor to show a new image.</summary>
    Public Sub PressAndWaitForImage(ByVal strKeys As String)
        Dim objOld As Bitmap = Run(Function() Canvas.GUIBitmapImage.DisplayImage)
        Shell("xdotool", "key " & strKeys)
        WaitFor(Function() Canvas.GUIBitmapImage.DisplayImage IsNot objOld, "a new image in the editor")
    End Sub

    ''' <summary>Puts the image into the editor as a user does: on the clipboard, then 貼り付け.</summary>
    Public Sub LoadImage(ByVal objImage As Bitmap)
        PutOnClipboard(objImage)
        Run(Sub() Main.btnPasteFromClipbord.PerformClick())
        WaitFor(Function() Canvas.GUIBitmapImage.ValidImage AndAlso Canvas.DisplaySize = objImage.Size, "the pasted image")
    End Sub

    ''' <summary>The editor's image as it is now.</summary>
    Public Function EditorImage() As Bitmap
        Return Run(Function() New Bitmap(Canvas.GUIBitmapImage.DisplayImage))
    End Function

    ''' <summary>A point of the editor's image on the screen, at the canvas's zoom.</summary>
    Public Function ScreenPoint(ByVal objImagePoint As Point) As Point
        Return Run(Function() Canvas._GuiCanvas.PointToScreen(Canvas._GuiCanvas.ConvPointImageToDisp(objImagePoint)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing AndAlso Not Main.IsDisposed Then
            Run(Sub() Main.objToolStripMenuItem_Shutdown.PerformClick())
        End If
        _Thread.Join(20000)
    End Sub

End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

''' <summary>Answers the program's dialogs from its own UI thread, and drives X from outside.</summary>
Public Module UiHelper

    ''' <summary>Runs the action once a visible form of type T is open (polled on the calling UI thread).</summary>
    Public Sub WhenShown(Of T As Form)(ByVal action As Action(Of T))
        WhenShown(Function(f) TypeOf f Is T, Sub(f) action(DirectCast(f, T)))
    End Sub

    Public Function WhenShown(ByVal match As Func(Of Form, Boolean), ByVal action As Action(Of Form)) As System.Windows.Forms.Timer
        Dim objTimer As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler objTimer.Tick, Sub()
                                      Dim objForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso match(f))
                                      If objForm IsNot Nothing Then
                                          objTimer.Stop()
                                          objTimer.Dispose()
                                          action(objForm)
                                      End If
                                  End Sub
        objTimer.Start()
        Return objTimer
    End Function

    ''' <summary>Once a message box shows, hands its text to the action and closes it; disposing the watch stops waiting.</summary>
    Public Function WhenMessageBox(ByVal action As Action(Of String)) As System.Windows.Forms.Timer
        Return WhenShown(Function(f) f.GetType().Name = "MessageBoxForm",
                         Sub(f)
                             action(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                             f.Close()
                         End Sub)
    End Function

    ''' <summary>Once the file dialog shows, types the path into its file name box and presses its button.</summary>
    Public Sub WhenFileDialog(ByVal strPath As String)
        WhenShown(Function(f) f.GetType().Name = "DialogForm",
                  Sub(f)
                      Dim objNameLabel As Control = f.Controls.Cast(Of Control)().First(Function(c) c.Text = "File name:")
                      Dim objNameBox As Control = f.Controls.OfType(Of ComboBox)().OrderBy(Function(c) Math.Abs(c.Top - objNameLabel.Top)).First()
                      objNameBox.Text = strPath
                      f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                  End Sub)
    End Sub

    ''' <summary>Runs a command (xdotool, xclip) and returns its standard output.</summary>
    Public Function Shell(ByVal strFile As String, ByVal strArguments As String) As String
        Dim objStart As New ProcessStartInfo(strFile, strArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using objProcess As Process = Process.Start(objStart)
            Dim strOut As String = objProcess.StandardOutput.ReadToEnd()
            objProcess.WaitForExit()
            Return strOut
        End Using
    End Function

    ''' <summary>Puts a PNG image on the X clipboard the way another program does.</summary>
    Public Sub PutOnClipboard(ByVal objImage As Bitmap)
        Dim strFile As String = Path.GetTempFileName()
        objImage.Save(strFile, Imaging.ImageFormat.Png)
        ' xclip leaves a child serving the selection, so its output is not waited for.
        Process.Start(New ProcessStartInfo("xclip", "-selection clipboard -t image/png -i " & strFile) With {.UseShellExecute = False}).WaitForExit()
        Dim dtmEnd As Date = Date.Now.AddSeconds(10)
        Do Until Shell("xclip", "-selection clipboard -t TARGETS -o").Contains("image/png") OrElse Date.Now > dtmEnd
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>The PNG image on the X clipboard, read the way another program reads it.</summary>
    Public Function ReadClipboard() As Bitmap
        Dim objStart As New ProcessStartInfo("xclip", "-selection clipboard -t image/png -o") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using objProcess As Process = Process.Start(objStart), objData As New MemoryStream()
            objProcess.StandardOutput.BaseStream.CopyTo(objData)
            objProcess.WaitForExit()
            If objData.Length = 0 Then Return Nothing
            Return New Bitmap(Image.FromStream(objData))
        End Using
    End Function

    ''' <summary>A bitmap filled with one colour.</summary>
    Public Function Filled(ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal objColor As Color) As Bitmap
        Dim objBitmap As New Bitmap(intWidth, intHeight)
        Using g As Graphics = Graphics.FromImage(objBitmap)
            g.Clear(objColor)
        End Using
        Return objBitmap
    End Function

End Module
