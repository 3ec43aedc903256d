''' <summary>
''' Checks how the program starts and ends through RunMain, each test in its own process via
''' InProgram. Proceeding runs frames until the viewport closes, with the debug log showing the
''' engine start and the first screen draw list, and no ERROR line. Closing the beta form ends the
''' run before the viewport gets a handle. Setting every World option leaves a log line for each
''' shader parameter.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub ProceedRunsTheLoopUntilTheViewportCloses()
        If Not InProgram(Me) Then Return
        RunMain(Proceed, Sub() Core.Viewport.Close())
        Dim log As String = DebugLog()
        Assert.Contains("Engine started", log)
        Assert.Contains("Frame: screen [SkyBox, Refracted, Refractor 0] with 11 texts", log)
        Assert.DoesNotContain("ERROR", log)
    End Sub

    <Fact>
    Public Sub ClosingTheFormNeverStartsTheEngine()
        If Not InProgram(Me) Then Return
        RunMain(Sub(form) form.Close())
        Assert.True(Core.StopLoop)
        Assert.False(Core.Viewport.IsHandleCreated)
    End Sub

    <Fact>
    Public Sub TheEffectDeclaresWhatWorldSets()
        If Not InProgram(Me) Then Return
        RunMain(Proceed, Sub()
                             World.ToggleDispersion(False)
                             World.ToggleReflection(False)
                             World.ToggleBackfaces(True)
                             World.ToggleBackfaceStyle(False)
                             World.SetBumpiness(0.0F)
                             World.SetRefractivity(0.0F)
                             World.Update()
                             Core.StopLoop = True
                         End Sub)
        Dim log As String = DebugLog()
        Assert.DoesNotContain("ERROR", log)
        For Each parameter As String In {"dispersion", "reflection", "backfaces", "backfaceStyle", "bumpiness", "refractivity"}
            ' The stub's SetParam logs a parameter's first value and after that only changes, and
            ' it logs ERROR for a name the effect does not declare. Each line found here therefore
            ' shows that the name was both declared and set.
            Assert.Contains("Shader RefractShader: " & parameter & " = ", log)
        Next
    End Sub
End Class
