''' <summary>
''' Drives the running program with simulated keys and mouse events through RunMain, each test in a
''' process of its own. The key test holds one key or combination per step and ends with Escape. It
''' then expects given lines of the stub's debug log to appear in that order. The mouse test reads
''' the camera position between steps, each step run once the camera has stopped easing.
''' </summary>
Public Class ControlsTests
    <Fact>
    Public Sub KeysChangeWhatTheProgramShowsAndEscapeEndsIt()
        If Not InProgram(Me) Then Return
        RunMain(Proceed, Sub() Hold(Keys.D2), Sub() Hold(Keys.D7), Sub() Hold(Keys.K), Sub() Hold(Keys.O),
                Sub() Hold(Keys.D), Sub() Hold(Keys.ShiftKey, Keys.D), Sub() Hold(Keys.B), Sub() Hold(Keys.ShiftKey, Keys.B),
                Sub() Hold(Keys.S), Sub() Hold(Keys.ShiftKey, Keys.S), Sub() Hold(Keys.Escape))
        Dim log As String = DebugLog(), at As Integer = 0
        For Each shown As String In {"screen [SkyBox, Refracted, Refractor 1]", "Material Glass diffuse (0.8, 0.8, 1, 1)", "bumpiness = 0.5", "refractivity = 0.5",
                                     "dispersion = False", "dispersion = True", "RenderSurface2 []", "RenderSurface2 [Refractor 1]", "backfaceStyle = 1", "backfaceStyle = 0"}
            ' The search starts where the previous line was found, so a line that is logged only
            ' before an earlier one fails the check.
            at = log.IndexOf(shown, at)
            Assert.True(at >= 0, shown & " is not shown in turn")
        Next
    End Sub

    <Fact>
    Public Sub DragTurnsTheCameraAndTheWheelMovesItAway()
        If Not InProgram(Me) Then Return
        Dim start, before, turned As TV_3DVECTOR
        RunMain(Proceed,
                Sub()
                    start = Core.Camera.GetPosition()
                    Raise("OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 10 * 120))
                End Sub,
                Sub()
                    ' Read one step after the wheel event, because RunMain waits for the camera to
                    ' stop moving, so the whole wheel move has taken effect.
                    before = Core.Camera.GetPosition()
                    Raise("OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
                    ' The mouse-down at x 100 sets the input stub's last point, so this move
                    ' counts as 80 pixels in x with the left button held.
                    Raise("OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 180, 100, 0))
                End Sub,
                Sub() Raise("OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 180, 100, 0)),
                Sub()
                    turned = Core.Camera.GetPosition()
                    Hold(Keys.Escape)
                End Sub)
        Dim distance As Func(Of TV_3DVECTOR, Double) = Function(v) Math.Sqrt(v.x * v.x + v.y * v.y + v.z * v.z)
        ' The camera comes to rest 100 units from the origin; ten notches move it 120 farther and
        ' 80 pixels turn it 10 degrees.
        Assert.Equal(100, distance(start), 0)
        Assert.Equal(220, distance(before), 0)
        Assert.Equal(distance(before), distance(turned), 0)
        Dim cosine As Double = (before.x * turned.x + before.y * turned.y + before.z * turned.z) / (distance(before) * distance(turned))
        Assert.Equal(10, Math.Acos(cosine) * 180 / Math.PI, 0)
    End Sub
End Class
