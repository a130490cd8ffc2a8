''' Stand-in for My.Computer.Clipboard's image members (SetImage, ContainsImage, GetImage) under
''' Mono on X11, where Mono's own clipboard loses images: it keeps the image on the X CLIPBOARD
''' selection as image/png through xclip, so other programs can read what GifCapture copies and
''' GifCapture can paste what they copy. Compiled into GifCapture when not building on Windows.
Imports System.IO

Namespace My

    Partial Friend Class MyComputer

        Private ReadOnly _XClipboard As New XClipboard()

        Public Shadows ReadOnly Property Clipboard() As XClipboard
            Get
                Return _XClipboard
            End Get
        End Property

    End Class

    Friend Class XClipboard

        Private Const C_IMAGE_TYPE As String = "image/png"

        ''' <summary>The image goes on the clipboard as PNG; xclip stays behind to serve it.</summary>
        Public Sub SetImage(ByVal objImage As Image)
            Dim strFile As String = Path.GetTempFileName()
            Try
                objImage.Save(strFile, Imaging.ImageFormat.Png)
                ' xclip reads the file, then leaves a child process that owns the selection; only
                ' the parent is waited for, and none of its output is read.
                Using objXclip As Process = StartXclip("-i -t " & C_IMAGE_TYPE & " """ & strFile & """", False)
                    objXclip.WaitForExit()
                End Using
            Finally
                File.Delete(strFile)
            End Try
        End Sub

        Public Function ContainsImage() As Boolean
            Using objXclip As Process = StartXclip("-o -t TARGETS", True)
                Dim strTargets As String = objXclip.StandardOutput.ReadToEnd()
                objXclip.WaitForExit()
                Return objXclip.ExitCode = 0 AndAlso strTargets.Split(ControlChars.Lf).Any(Function(s) s.Trim() = C_IMAGE_TYPE)
            End Using
        End Function

        ''' <summary>The clipboard's PNG image as a Bitmap, or Nothing when there is none.</summary>
        Public Function GetImage() As Image
            Using objXclip As Process = StartXclip("-o -t " & C_IMAGE_TYPE, True)
                Using objData As New MemoryStream()
                    objXclip.StandardOutput.BaseStream.CopyTo(objData)
                    objXclip.WaitForExit()
                    If objXclip.ExitCode <> 0 OrElse objData.Length = 0 Then Return Nothing
                    Try
                        Using objImage As Image = Image.FromStream(objData)
                            Return New Bitmap(objImage)
                        End Using
                    Catch ex As ArgumentException
                        Return Nothing
                    End Try
                End Using
            End Using
        End Function

        Private Shared Function StartXclip(ByVal strArguments As String, ByVal blnReadOutput As Boolean) As Process
            Dim objStartInfo As New ProcessStartInfo("xclip", "-selection clipboard " & strArguments)
            objStartInfo.UseShellExecute = False
            objStartInfo.RedirectStandardOutput = blnReadOutput
            objStartInfo.RedirectStandardError = blnReadOutput
            Return Process.Start(objStartInfo)
        End Function

    End Class

End Namespace
