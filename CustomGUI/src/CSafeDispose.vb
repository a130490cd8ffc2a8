''' <summary>
''' 安全にオブジェクトを Dispose するクラス
''' </summary>
Public Class CSafeDispose

    ''' <summary>オブジェクトが Nothing かを確認してから Dispose メソッドを実行する</summary>
    ''' <param name="DisposeObject">Dispose するオブジェクト</param>
    ''' <remarks>
    ''' 初期化しているかを確認してから Dispose メソッドを実行する
    ''' Dispose メソッドが失敗しても例外は表示しない
    ''' </remarks>
    Public Overloads Shared Sub SafeDispose(ByRef DisposeObject As IDisposable)
        ' Nothing is skipped silently, so calling this twice on the same variable does nothing the
        ' second time.
        If Not DisposeObject Is Nothing Then
            Try
                ' Any exception from Dispose is swallowed, so the caller never learns that
                ' disposal failed.
                DisposeObject.Dispose()
            Catch ex As Exception
            End Try
            ' The parameter is ByRef, so the caller's variable is cleared even when Dispose threw.
            DisposeObject = Nothing
        End If
    End Sub

    ''' <summary>オブジェクトが Nothing かを確認してから Dispose メソッドを実行する</summary>
    ''' <param name="DisposeObject">Dispose するオブジェクト</param>
    ''' <remarks>
    ''' 初期化しているかを確認してから Dispose メソッドを実行する
    ''' Dispose メソッドが失敗しても例外は表示しない
    ''' </remarks>
    Public Overloads Shared Sub SafeDispose(ByRef DisposeObject As [Object])
        If Not DisposeObject Is Nothing Then
            Try
                ' Through the interface, so that a Dispose implemented privately is found too.
                If TypeOf DisposeObject Is IDisposable Then CType(DisposeObject, IDisposable).Dispose() Else DisposeObject.Dispose()
            Catch ex As Exception
            End Try
            ' The caller's variable is cleared whether or not Dispose succeeded.
            DisposeObject = Nothing
        End If
    End Sub
End Class
