''' <summary>
''' One saved capture selection: a screen rectangle with a name, a timestamp and a lock flag that
''' keeps CSelectionList.SaveToSetting from pruning it. RecordNumber is assigned by CSelectionList.
''' </summary>
Public Class CSelectionItem

    Public Property RecordNumber() As Integer = 0
    Public Property LockRecord() As Boolean = False
    Public Property Name() As String = ""
    ''' <summary>
    ''' Parameterless instances default to midnight today, while the two-argument constructor stamps
    ''' the current time.
    ''' </summary>
    Public Property RecordDate() As DateTime = DateTime.Today
    Public Property Range() As Rectangle = Rectangle.Empty

    Public Sub New()

    End Sub

    Public Sub New(ByVal strName As String, ByVal objRange As Rectangle)

        Me.Name = strName
        Me.RecordDate = DateTime.Now
        Me.Range = objRange

    End Sub

    Public Sub New(ByVal strName As String, ByVal objRecordDate As Date, ByVal objRange As Rectangle)

        Me.Name = strName
        Me.RecordDate = objRecordDate
        Me.Range = objRange

    End Sub

End Class
