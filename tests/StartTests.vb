Public Class StartTests
    <Fact>
    Public Sub ProceedRunsTheLoopUntilTheViewportCloses()
        If Not InProgram(Me) Then Return
        RunMain(Proceed, Sub() Core.Viewport.Close())
        Dim log As String = DebugLog()
        Assert.Contains("Engine started", log)
        Assert.Contains("Frame: screen [SkyBox, Refracted, Refractor 0] with 11 texts", log)
    End Sub

    <Fact>
    Public Sub ClosingTheFormNeverStartsTheEngine()
        If Not InProgram(Me) Then Return
        RunMain(Sub(form) form.Close())
        Assert.True(Core.StopLoop)
        Assert.False(Core.Viewport.IsHandleCreated)
    End Sub
End Class
