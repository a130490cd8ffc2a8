''' <summary>
''' Loads saved selection rectangles into a grid, lets the user delete unlocked rows, and writes the
''' grid back to settings. On Load, a CSelectionList is filled from settings and each item becomes a
''' nine-cell row, with the last row preselected. Confirm rebuilds the list from the grid rows in
''' display order and saves it. It runs from the Confirm button and again on an OK close. After that
''' save, CurrentSelectionItem is built from the lowest selected row, or set to Nothing if no row or
''' cell is selected.
''' </summary>
Public Class frmSelectionListDialog
    ''' <summary>
    ''' Created on Load; Confirm clears and refills this instance, so Load must run before Confirm.
    ''' </summary>
    Private _objSelectionList As CSelectionList

    ''' <summary>
    ''' Stays Nothing unless the dialog closes with OK while some row or cell is selected.
    ''' </summary>
    Public Property CurrentSelectionItem As CSelectionItem = Nothing

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Takes the same OK path as the OK button, so FormClosed saves and then reads the selection.
    ''' </summary>
    Private Sub dgvSelectionList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSelectionList.CellDoubleClick
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, but only an OK result saves. Confirm must come before
    ''' Refresh_CurrentSelectionItem because it writes the new record numbers into colRecordNumber,
    ''' which the refresh reads back.
    ''' </summary>
    Private Sub frmSelectionListDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Call Confirm()
            Call Refresh_CurrentSelectionItem()

        End If
    End Sub

    Private Sub frmSelectionListDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.lblCaution.Text = CConst.SELECTION_LIST_CAUTION

        _objSelectionList = New CSelectionList
        _objSelectionList.LoadFromSetting()
        Me.dgvSelectionList.Rows.Clear()

        For Each lst As CSelectionItem In _objSelectionList
            ' Nine elements, indexes 0 to 8, in grid column order; cells 5 to 8 keep the raw X, Y,
            ' Width and Height so Confirm can parse them back.
            Dim itm(8) As Object
            itm(0) = lst.RecordNumber
            itm(1) = lst.LockRecord
            itm(2) = lst.Name
            itm(3) = lst.RecordDate
            ' Right and Bottom are exclusive, so the text shows inclusive corners: a range at
            ' (10,20) of size 100x50 reads "(10,20) - (109,69)".
            itm(4) = String.Format("({0},{1}) - ({2},{3})", lst.Range.X.ToString, lst.Range.Y.ToString, (lst.Range.Right - 1).ToString, (lst.Range.Bottom - 1).ToString)
            itm(5) = lst.Range.X.ToString
            itm(6) = lst.Range.Y.ToString
            itm(7) = lst.Range.Width.ToString
            itm(8) = lst.Range.Height.ToString

            Me.dgvSelectionList.Rows.Add(itm)
        Next

        Me.dgvSelectionList.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        If Me.dgvSelectionList.Rows.Count > 0 Then

            ' Clears any selection the grid applied while filling, so only the last row starts
            ' selected.
            For Each row As DataGridViewRow In Me.dgvSelectionList.Rows
                For Each cell As DataGridViewCell In row.Cells
                    cell.Selected = False
                Next
                row.Selected = False
            Next

            Me.dgvSelectionList.Rows(Me.dgvSelectionList.Rows.Count - 1).Selected = True

        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If Me.dgvSelectionList.Rows.Count > 0 Then
            ' Rows are flagged in one pass and removed bottom-up in a second, so each removal
            ' never shifts the index of a row still to be checked.
            Dim liIsDel(Me.dgvSelectionList.Rows.Count - 1) As Boolean

            For i As Integer = Me.dgvSelectionList.Rows.Count - 1 To 0 Step -1
                If Me.dgvSelectionList.Rows(i).Selected Then
                    liIsDel(i) = True
                Else
                    For Each cell As DataGridViewCell In Me.dgvSelectionList.Rows(i).Cells
                        If cell.Selected Then
                            liIsDel(i) = True
                            Exit For
                        End If
                    Next
                End If
            Next

            For i As Integer = Me.dgvSelectionList.Rows.Count - 1 To 0 Step -1
                ' A row goes only if it or any of its cells is selected and its lock cell is
                ' False; locked rows survive.
                If liIsDel(i) And Me.dgvSelectionList.Rows(i).Cells("colLockRecord").Value = False Then
                    Me.dgvSelectionList.Rows.RemoveAt(i)
                End If
            Next
        End If

    End Sub

    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Call Confirm()
    End Sub


    Private Sub Confirm()
        ' The rebuilt list follows grid order, and NextRecordNumber restarts at 0 before the items
        ' are added.
        _objSelectionList.Clear()
        _objSelectionList.NextRecordNumber = 0

        For Each objRow As DataGridViewRow In Me.dgvSelectionList.Rows

            Dim SelectionItem As New CSelectionItem

            ' A failed TryParse leaves the default: False, the default Date, or 0, so a bad
            ' coordinate cell becomes 0 in the Range.
            Boolean.TryParse(CStr(objRow.Cells("colLockRecord").Value), SelectionItem.LockRecord)
            SelectionItem.Name = CStr(objRow.Cells("colName").Value)
            Date.TryParse(CStr(objRow.Cells("colRecordDate").Value), SelectionItem.RecordDate)

            Dim cX As Integer
            Dim cY As Integer
            Dim cWidth As Integer
            Dim cHeight As Integer

            Integer.TryParse(objRow.Cells("colX").Value, cX)
            Integer.TryParse(objRow.Cells("colY").Value, cY)
            Integer.TryParse(objRow.Cells("colWidth").Value, cWidth)
            Integer.TryParse(objRow.Cells("colHeight").Value, cHeight)

            SelectionItem.Range = New Rectangle(cX, cY, cWidth, cHeight)

            Call _objSelectionList.AddSelection(SelectionItem)

            ' Copies the number the item holds after AddSelection back into the grid, keeping the
            ' grid in step with the saved list.
            objRow.Cells("colRecordNumber").Value = SelectionItem.RecordNumber.ToString
        Next

        _objSelectionList.SaveToSetting()
    End Sub


    Private Sub Refresh_CurrentSelectionItem()

        Dim iStartRow As Integer = -1
        ' Scans upward from the last row and stops at the first hit, so the highest-index selected
        ' row wins.
        For i As Integer = Me.dgvSelectionList.Rows.Count - 1 To 0 Step -1
            If Me.dgvSelectionList.Rows(i).Selected Then
                iStartRow = i
            Else
                For Each cell As DataGridViewCell In Me.dgvSelectionList.Rows(i).Cells
                    If cell.Selected Then
                        iStartRow = i
                        Exit For
                    End If
                Next
            End If
            If iStartRow >= 0 Then
                Exit For
            End If
        Next


        If iStartRow < 0 Then
            Me.CurrentSelectionItem = Nothing
            Exit Sub
        End If


        ' Builds a new item from the row's cells instead of taking it from the list, including the
        ' record number that Confirm just wrote.
        Dim SelectionItem As New CSelectionItem
        With Me.dgvSelectionList.Rows(iStartRow)

            Boolean.TryParse(CStr(.Cells("colLockRecord").Value), SelectionItem.LockRecord)
            SelectionItem.Name = CStr(.Cells("colName").Value)
            Date.TryParse(CStr(.Cells("colRecordDate").Value), SelectionItem.RecordDate)

            Dim cX As Integer
            Dim cY As Integer
            Dim cWidth As Integer
            Dim cHeight As Integer

            Integer.TryParse(.Cells("colX").Value, cX)
            Integer.TryParse(.Cells("colY").Value, cY)
            Integer.TryParse(.Cells("colWidth").Value, cWidth)
            Integer.TryParse(.Cells("colHeight").Value, cHeight)

            Integer.TryParse(.Cells("colRecordNumber").Value, SelectionItem.RecordNumber)


            SelectionItem.Range = New Rectangle(cX, cY, cWidth, cHeight)

        End With

        Me.CurrentSelectionItem = SelectionItem
    End Sub

End Class
