' Plain stand-in for the MTV3D65 engine: a renderer is not rebuilt here. It keeps what the demo
' creates, logs loads and changes to the debug file, and paints each frame's draw lists and
' queued text as plain text in the engine's window.

''' <summary>
''' The one engine's state, shared by the classes: its window, paths, named resources and the
''' draw lists of the frame being built.
''' </summary>
Friend Module EngineState
    Public Window As Control
    Public SearchDirectory As String = ""
    Public AngleInDegrees As Boolean
    Public ShowFps As Boolean
    Public Textures As New List(Of String)
    Public Materials As New List(Of String)
    Public FontNames As New List(Of String)
    Public Fonts As New List(Of Font)
    Public Surfaces As New List(Of TVRenderSurface)
    Public MainCamera As TVCamera
    Public Screen As New List(Of String)
    Public Target As List(Of String) = Screen
    Public Texts As New List(Of Action(Of Graphics))
    Private DebugFile As String
    Private Pending As New List(Of String)

    ''' <summary>A Windows path: "\" and "/" both separate folders.</summary>
    Public Function LocalPath(ByVal path As String) As String
        Return path.Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>Starts the debug file anew with the lines logged before it was set.</summary>
    Public Sub SetDebugFile(ByVal path As String)
        DebugFile = LocalPath(path)
        File.WriteAllLines(DebugFile, Pending)
        Pending.Clear()
    End Sub

    Public Sub Log(ByVal line As String)
        If DebugFile Is Nothing Then
            Pending.Add(line)
        Else
            File.AppendAllText(DebugFile, line & Environment.NewLine)
        End If
    End Sub

    ''' <summary>Finds a file against the search directory; returns its path, or Nothing when it is missing.</summary>
    Public Function Load(ByVal kind As String, ByVal file As String) As String
        Dim full As String = IO.Path.Combine(SearchDirectory, LocalPath(file))
        If IO.File.Exists(full) Then
            Log(kind & " loaded: " & full)
            Return full
        End If
        Log("ERROR: " & kind & " not found: " & full)
        Return Nothing
    End Function

    Public Function ListText(ByVal names As List(Of String)) As String
        Return "[" & String.Join(", ", names) & "]"
    End Function
End Module

Public Class TVEngine
    Private mClock As Stopwatch = Stopwatch.StartNew()
    Private mFrames As Integer
    Private mFps As Integer
    Private mLastFrame As String

    ''' <summary>The stand-in can check no key: it keeps none and reports none as valid.</summary>
    Public Sub SetBetaKey(ByVal user As String, ByVal key As String)
        Log("Beta key given for user """ & user & """ was not verified: the stand-in checks no key")
    End Sub

    Public Sub Init3DWindowed(ByVal handle As IntPtr)
        Window = Control.FromHandle(handle)
        Log("Engine started in window """ & Window.Text & """")
    End Sub

    Public Sub SetAngleSystem(ByVal angle As CONST_TV_ANGLE)
        AngleInDegrees = (angle = CONST_TV_ANGLE.TV_ANGLE_DEGREE)
    End Sub

    Public Sub DisplayFPS(ByVal enable As Boolean)
        ShowFps = enable
    End Sub

    Public Sub SetVSync(ByVal enable As Boolean)
    End Sub

    Public Function GetViewport() As TVViewport
        Return New TVViewport
    End Function

    Public Sub SetSearchDirectory(ByVal path As String)
        SearchDirectory = LocalPath(path)
    End Sub

    Public Sub SetDebugFile(ByVal path As String)
        EngineState.SetDebugFile(path)
    End Sub

    Public Sub Clear()
        Screen.Clear()
        Target = Screen
    End Sub

    ''' <summary>
    ''' Ends the frame: logs its draw lists when they differ from the last frame's, and paints
    ''' the window with the queued text, the FPS and a line of what was drawn.
    ''' </summary>
    Public Sub RenderToScreen()
        mFrames += 1
        If mClock.ElapsedMilliseconds >= 1000 Then
            mFps = CInt(mFrames * 1000 / mClock.ElapsedMilliseconds)
            mFrames = 0
            mClock.Restart()
        End If

        Dim frame As String = "screen " & ListText(Screen) & " with " & Texts.Count & " texts"
        For Each surface As TVRenderSurface In Surfaces
            frame &= "; " & surface.Name & " " & ListText(surface.Drawn)
            surface.Drawn.Clear()
        Next
        If frame <> mLastFrame Then Log("Frame: " & frame)
        mLastFrame = frame

        If Window IsNot Nothing AndAlso Window.Visible AndAlso Window.ClientSize.Height > 0 Then
            Using picture As New Bitmap(Window.ClientSize.Width, Window.ClientSize.Height), g As Graphics = Graphics.FromImage(picture)
                g.Clear(Color.FromArgb(20, 20, 28))
                For Each text As Action(Of Graphics) In Texts
                    text(g)
                Next
                If ShowFps Then g.DrawString("FPS: " & mFps, Control.DefaultFont, Brushes.Yellow, 8, 8)
                Dim camera As TV_3DVECTOR = MainCamera.GetPosition()
                g.DrawString(String.Format("Stand-in drew {0} to the screen, camera at ({1:0.0}, {2:0.0}, {3:0.0})", ListText(Screen), camera.x, camera.y, camera.z), Control.DefaultFont, Brushes.LightGreen, 8, picture.Height - 20)
                Using windowGraphics As Graphics = Window.CreateGraphics()
                    windowGraphics.DrawImageUnscaled(picture, 0, 0)
                End Using
            End Using
        End If
        Texts.Clear()
    End Sub
End Class

Public Class TVViewport
    Public Sub SetAutoResize(ByVal enable As Boolean)
    End Sub
End Class

Public Class TVScreen2DText
    Public Function TextureFont_Create(ByVal name As String, ByVal family As String, ByVal size As Integer, ByVal bold As Boolean, ByVal italic As Boolean, ByVal underline As Boolean, ByVal international As Boolean) As Integer
        Dim style As FontStyle = If(bold, FontStyle.Bold, FontStyle.Regular) Or If(italic, FontStyle.Italic, FontStyle.Regular) Or If(underline, FontStyle.Underline, FontStyle.Regular)
        FontNames.Add(name)
        Fonts.Add(New Font(family, size, style))
        Return Fonts.Count - 1
    End Function

    Public Function TextureFont_GetFontByName(ByVal name As String) As Integer
        Return FontNames.IndexOf(name)
    End Function

    ''' <summary>Queues the text for the frame; without a font, the default one is used.</summary>
    Public Sub TextureFont_DrawText(ByVal text As String, ByVal x As Single, ByVal y As Single, ByVal colour As Integer, Optional ByVal font As Integer = -1)
        Dim face As Font = If(font >= 0, Fonts(font), Control.DefaultFont)
        Texts.Add(Sub(g As Graphics)
                      Using brush As New SolidBrush(Color.FromArgb(colour))
                          g.DrawString(text, face, brush, x, y)
                      End Using
                  End Sub)
    End Sub
End Class

Public Class TVScreen2DImmediate
    Public Sub Settings_SetTextureFilter(ByVal filter As CONST_TV_TEXTUREFILTER)
    End Sub
End Class
