' Keeps the user's saved capture selections in My.Settings.SelectionList as tab-separated lines
' and rebuilds them as CSelectionItem objects. LoadFromSetting parses the whole string,
' AddSelection appends with the next record number, and SaveToSetting prunes the oldest
' unprotected entries over the limit before writing every item back. Record numbers are not
' stored: each load renumbers items by position, and NextRecordNumber continues from there. The
' shared helpers run a complete load, add and save on a fresh instance.
Imports System.IO
Public Class CSelectionList
    Inherits List(Of CSelectionItem)

    Public Property NextRecordNumber() As Integer = 0

    ''' <summary> 選択範囲の登録 </summary>
    ''' <param name="objRange">対象の選択範囲</param>
    ''' <remarks></remarks>
    Public Shared Sub RegisterSelectionRectangle(ByVal objRange As Rectangle)

        ' A new list per call keeps no state between calls; the settings string is the only thing
        ' shared.
        Dim objSelectionList As New CSelectionList

        objSelectionList.LoadFromSetting()
        objSelectionList.AddSelection(objRange)
        objSelectionList.SaveToSetting()

    End Sub

    ''' <summary> 直近の選択範囲の取得 </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLastSelectionRectangle() As Rectangle

        Dim objSelectionList As New CSelectionList
        objSelectionList.LoadFromSetting()
        ' Items keep the order they were appended and saved in, so the last one is the most
        ' recently added; an empty list gives Rectangle.Empty.
        If objSelectionList.Count <= 0 Then Return Rectangle.Empty Else Return objSelectionList(objSelectionList.Count - 1).Range

    End Function

    ''' <summary> ユーザー設定からのロード </summary>
    ''' <remarks></remarks>
    Public Sub LoadFromSetting()

        ' Clearing first makes a reload replace the contents rather than append duplicates.
        Me.Clear()

        '----------------------------------
        'My.Settings.SelectionList の文字列を TextFieldParser で読込、項目を生成して保持する。
        '----------------------------------
        Dim strList As String = My.Settings.SelectionList
        ' Fields are split on tabs with surrounding whitespace trimmed; lines with fewer than six
        ' fields are skipped.
        Using stringTextFile As New StringReader(strList)

            Using tfp As New Microsoft.VisualBasic.FileIO.TextFieldParser(stringTextFile)

                tfp.Delimiters = New String() {vbTab}
                tfp.TrimWhiteSpace = True

                Dim flds As String()

                While tfp.EndOfData = False

                    flds = tfp.ReadFields

                    '列数をチェック
                    If flds.Length < 6 Then
                        '読み飛ばして次の行へ
                        Continue While
                    End If

                    Dim intX As Integer
                    Dim intWidth As Integer
                    Dim intY As Integer
                    Dim intHeight As Integer

                    Dim objNewItem As New CSelectionItem

                    Try
                        '番号と登録日をセットする
                        objNewItem.RecordNumber = Count
                        objNewItem.Name = flds(0)
                        ' Failed parses fall back to defaults: Date.MinValue, 0 for each
                        ' coordinate and False for the lock. With exactly six fields, reading
                        ' flds(6) throws and is swallowed, so the item stays unlocked but keeps
                        ' its parsed rectangle.
                        Date.TryParse(flds(1), objNewItem.RecordDate)
                        Integer.TryParse(flds(2), intX)
                        Integer.TryParse(flds(3), intY)
                        Integer.TryParse(flds(4), intWidth)
                        Integer.TryParse(flds(5), intHeight)
                        Boolean.TryParse(flds(6), objNewItem.LockRecord)

                    Catch ex As Exception

                    End Try

                    objNewItem.Range = New Rectangle(intX, intY, intWidth, intHeight)

                    Me.Add(objNewItem)

                End While


                tfp.Close()

            End Using

            stringTextFile.Close()

        End Using

        ' Continues numbering after the loaded items so new additions never repeat a
        ' position-based number.
        NextRecordNumber = Me.Count

    End Sub

    ''' <summary> ユーザー設定への保存 </summary>
    ''' <remarks></remarks>
    Public Sub SaveToSetting()


        '----------------------------------
        '保護していない選択範囲を日時の昇順で並び替え、古いものから削除
        '----------------------------------
        Dim objListOrderByRecordDate = (From objRecord In Me Where objRecord.LockRecord = False Order By objRecord.RecordDate Select objRecord).ToList()
        ' Only the newest SELECTION_LIST_UNLOCK_MAXCOUNT (100) unprotected items are kept. With
        ' 103 they hold indexes 0 to 2, the three oldest, which are removed; locked items have no
        ' limit.
        If objListOrderByRecordDate.Count > CConst.SELECTION_LIST_UNLOCK_MAXCOUNT Then
            For intCnt As Integer = 0 To objListOrderByRecordDate.Count - CConst.SELECTION_LIST_UNLOCK_MAXCOUNT - 1
                Me.Remove(objListOrderByRecordDate(intCnt))
            Next
        End If

        '----------------------------------
        '文字列の生成
        '----------------------------------
        Dim strWriteData As String = ""
        ' Every item becomes one line of seven tab-separated fields ending in CrLf, in the order
        ' LoadFromSetting reads them. The date uses the current culture's ToString and is read
        ' back by Date.TryParse in the same culture.
        For Each objRecord In Me
            strWriteData &= objRecord.Name & vbTab
            strWriteData &= objRecord.RecordDate.ToString & vbTab
            strWriteData &= objRecord.Range.X & vbTab
            strWriteData &= objRecord.Range.Y & vbTab
            strWriteData &= objRecord.Range.Width & vbTab
            strWriteData &= objRecord.Range.Height & vbTab
            strWriteData &= objRecord.LockRecord
            strWriteData &= ControlChars.CrLf
        Next

        '----------------------------------
        'ユーザー設定に保存
        '----------------------------------
        My.Settings.SelectionList = strWriteData

    End Sub

    ''' <summary> レコード削除 </summary>
    ''' <param name="intRecordNumber">対象レコード番号</param>
    ''' <remarks></remarks>
    Public Sub DeleteRecord(ByVal intRecordNumber As Integer)

        ' Walking backwards lets RemoveAt run without skipping the item that slides into the
        ' removed slot.
        For intCnt As Integer = Me.Count - 1 To 0 Step -1

            If Me(intCnt).RecordNumber = intRecordNumber Then

                Me.RemoveAt(intCnt)

            End If

        Next

    End Sub

    ''' <summary> 選択範囲の追加 </summary>
    ''' <param name="objSelectionRange">追加対象の選択範囲</param>
    ''' <remarks></remarks>
    Public Sub AddSelection(ByVal objSelectionRange As Rectangle)

        Dim objNewItem As New CSelectionItem
        objNewItem.RecordDate = DateTime.Now
        ' Names have one-second resolution, so two selections added within the same second share a
        ' name.
        objNewItem.Name = "選択範囲-" & objNewItem.RecordDate.ToString("yyyy/MM/dd HH:mm:ss")
        objNewItem.Range = objSelectionRange
        AddSelection(objNewItem)

    End Sub

    ''' <summary> 選択範囲の登録 </summary>
    ''' <param name="objSelectionItem">追加対象の選択範囲</param>
    ''' <remarks></remarks>
    Public Sub AddSelection(ByVal objSelectionItem As CSelectionItem)

        ' Wraps from Integer.MaxValue to 0 instead of overflowing.
        objSelectionItem.RecordNumber = NextRecordNumber
        If NextRecordNumber = Integer.MaxValue Then
            NextRecordNumber = 0
        Else
            NextRecordNumber = NextRecordNumber + 1
        End If

        Me.Add(objSelectionItem)

    End Sub

End Class
