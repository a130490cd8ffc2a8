''' <summary>
''' A process-wide re-entry guard keyed by any object. Enter records the object in a shared
''' dictionary and returns True, or returns False if it is already recorded. Leave removes it and
''' does nothing when it is absent. Each True from Enter needs a matching Leave, or that object
''' stays locked out.
''' </summary>
Public Class CRecursiveCall

    '**************************************************************************
    '* メンバー変数.
    '**************************************************************************
    ''' <summary>ロック判定用のオブジェクト</summary>
    Private Shared _objObjectDictionary As New Dictionary(Of Object, Object)

    ''' <summary>
    ''' 再入判定用ロックを掛ける.
    ''' </summary>
    Public Shared Function Enter(ByVal LockObject As Object) As Boolean
        If _objObjectDictionary.ContainsKey(LockObject) Then
            Return False
        Else
            _objObjectDictionary.Add(LockObject, LockObject)
            Return True
        End If
    End Function

    ''' <summary>
    ''' ロックを解除する.
    ''' </summary>
    Public Shared Sub Leave(ByVal LockObject As Object)
        If _objObjectDictionary.ContainsKey(LockObject) Then
            _objObjectDictionary.Remove(LockObject)
        End If
    End Sub

End Class
