<Collection("Program")>
Public Class StartupTests

    Private ReadOnly _Fx As ProgramFixture

    Public Sub New(ByVal fx As ProgramFixture)
        _Fx = fx
    End Sub

    <Fact>
    Public Sub StartsBehindTheGateInTrialIntoTheTray()
        Assert.StartsWith("本製品の試用期間は30日です。", _Fx.GateMessage)
        Assert.Equal("使用開始", _Fx.GateButtonText)
        Assert.True(_Fx.StartedInTray)
        Assert.True(_Fx.Run(Function() _Fx.Main.Visible AndAlso _Fx.Main.WindowState = FormWindowState.Normal))
    End Sub

End Class
