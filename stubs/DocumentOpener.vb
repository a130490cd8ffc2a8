''' Stand-in for Process.Start(document) in frmMain (ヘルプ > 取扱説明書の表示) under Mono on Linux:
''' Mono 6's shell execute refuses every document that is not a program ('Access denied'), even
''' where the desktop has an opener. Here the document goes to the desktop's opener, xdg-open; a
''' missing file, no xdg-open, or an xdg-open that soon fails (no viewer for the file) throws as the
''' Windows shell does. Compiled into GifCapture when not building on Windows.
Partial Class frmMain

    Private NotInheritable Class Process

        Public Shared Function Start(ByVal strFileName As String) As Diagnostics.Process
            If Not IO.File.Exists(strFileName) Then Throw New IO.FileNotFoundException(Nothing, strFileName)
            Dim objOpener As Diagnostics.Process = Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & strFileName & """") With {.UseShellExecute = False})
            ' A viewer that xdg-open finds runs in its foreground, so only a quick failure is waited for.
            If objOpener.WaitForExit(1000) AndAlso objOpener.ExitCode <> 0 Then Throw New ComponentModel.Win32Exception(1155)
            Return objOpener
        End Function

    End Class

End Class
