<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Program
    ''' <summary>Proceeds without saving, so the user's own saved file is left alone.</summary>
    Public ReadOnly Proceed As Action(Of BetaInfoGetter) = Sub(form)
                                                               form.chkSave.Checked = False
                                                               form.btnProceed.PerformClick()
                                                           End Sub

    ''' <summary>Runs one test of this assembly in this process: Refraction.Tests.exe Class Method.</summary>
    Public Function Main(ByVal args As String()) As Integer
        Dim fixture As Type = Type.GetType(args(0))
        Try
            fixture.GetMethod(args(1)).Invoke(Activator.CreateInstance(fixture), Nothing)
            Return 0
        Catch ex As Reflection.TargetInvocationException
            Console.Error.WriteLine(ex.InnerException)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Core takes the project root from the path of the program that runs, and the test host
    ''' lies outside any bin folder. So in the test host this runs the calling test again in a
    ''' process of its own, started from src/bin as the program is, and returns False; in that
    ''' process it returns True.
    ''' </summary>
    Public Function InProgram(ByVal fixture As Object, <Runtime.CompilerServices.CallerMemberName> Optional ByVal test As String = Nothing) As Boolean
        If Reflection.Assembly.GetEntryAssembly() Is GetType(Program).Assembly Then Return True
        Dim start As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, String.Format("""{0}"" {1} {2}", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Refraction.Tests.exe"), fixture.GetType().FullName, test)) With {.UseShellExecute = False, .RedirectStandardError = True}
        Using child As Process = Process.Start(start)
            Dim errors As Threading.Tasks.Task(Of String) = child.StandardError.ReadToEndAsync()
            Dim ended As Boolean = child.WaitForExit(90000)
            If Not ended Then child.Kill()
            Assert.True(ended AndAlso child.ExitCode = 0, errors.Result)
        End Using
        Return False
    End Function

    ''' <summary>Raises one of the Viewport window's input events, as the window system would.</summary>
    Public Sub Raise(ByVal handler As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Core.Viewport, {e})
    End Sub

    Private mHeld As Keys() = {}

    ''' <summary>Releases the keys held, then holds these.</summary>
    Public Sub Hold(ByVal ParamArray keys As Keys())
        For Each key As Keys In mHeld
            Raise("OnKeyUp", New KeyEventArgs(key))
        Next
        mHeld = keys
        For Each key As Keys In keys
            Raise("OnKeyDown", New KeyEventArgs(key))
        Next
    End Sub

    Public Function DebugLog() As String
        Dim root As String = Application.StartupPath.Substring(0, Application.StartupPath.LastIndexOf(Path.DirectorySeparatorChar & "bin" & Path.DirectorySeparatorChar))
        Return File.ReadAllText(Path.Combine(root, "debug.txt"))
    End Function

    ''' <summary>
    ''' Runs the program as a user would: answers the beta form, then, once a frame is drawn,
    ''' takes one step a timer tick while the main loop runs, each once the camera has come to
    ''' rest (the camera eases over frames, and a slow machine draws few a tick), until the
    ''' last step ends it.
    ''' </summary>
    Public Sub RunMain(ByVal answer As Action(Of BetaInfoGetter), ByVal ParamArray steps As Action())
        Dim clock As Stopwatch = Stopwatch.StartNew(), nextStep As Integer = 0, timedOut As Boolean = False, camera As TV_3DVECTOR
        Using timer As New Timer With {.Interval = 250}
            AddHandler timer.Tick, Sub()
                                       If clock.Elapsed.TotalSeconds > 60 Then
                                           timedOut = True
                                           Core.StopLoop = True
                                           For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
                                               form.Close()
                                           Next
                                       ElseIf Application.OpenForms.OfType(Of BetaInfoGetter).Any() Then
                                           answer(Application.OpenForms.OfType(Of BetaInfoGetter).First())
                                       ElseIf nextStep < steps.Length AndAlso Core.Viewport.Visible AndAlso DebugLog().Contains("Frame:") Then
                                           Dim moved As TV_3DVECTOR = camera
                                           camera = Core.Camera.GetPosition()
                                           If Core.Maths.TVVec3Distance(moved, camera) > 0.01 Then Return
                                           nextStep += 1
                                           steps(nextStep - 1)()
                                       End If
                                   End Sub
            timer.Start()
            Core.Main()
        End Using
        Assert.False(timedOut, "the program did not end")
    End Sub
End Module
