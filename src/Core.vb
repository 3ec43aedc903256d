' Starts the demo. It creates the shared engine objects and shows a form that collects a username
' and key. It then configures the engine, renderer, input and text, and runs a frame loop until
' StopLoop is set. Every other module reaches the engine through the public fields here, so
' Instanciate must run before Initialize, and Initialize before any World or InputManager call.
' Each frame, the loop pumps window messages, lets InputManager move the camera and read keys, and
' lets World fill its render surfaces. It then clears, draws the scene and overlay text, and
' presents.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports MTV3D65

Module Core

#Region "Variables"
    'Viewports
    Public Viewport As Viewport

    'Variables
    Public Engine As TVEngine
    Public Scene As TVScene
    Public Lights As TVLightEngine

    Public TexFact As TVTextureFactory
    Public MatFact As TVMaterialFactory

    Public Maths As TVMathLibrary
    Public Globals As TVGlobals
    Public Inputs As New TVInputEngine
    Public Camera As TVCamera
    Public Atmosphere As TVAtmosphere
    Public Text2D As TVScreen2DText
    Public Screen2D As TVScreen2DImmediate

    'Loop
    Public StopLoop As Boolean = False

    'Frustrum settings
    Public FrustrumAngle As Single = 60
    ''' <summary>
    ''' The far and near planes, together with FrustrumAngle, define the camera's normal view.
    ''' World.Update reads them too: it replaces the near plane for one pass and then restores
    ''' FrustrumNearPlane.
    ''' </summary>
    Public FrustrumFarPlane As Single = 10000
    Public FrustrumNearPlane As Single = 1

    ''' <summary>
    ''' STAThread is needed for the Windows Forms used by the viewport and the startup form.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        Instanciate()
        Initialize()
        If Not StopLoop Then MainLoop()
    End Sub

    ''' <summary>
    ''' Creates every engine object except Inputs, which its field declaration already creates. All
    ''' of them are assigned before Initialize uses them.
    ''' </summary>
    Private Sub Instanciate()
        Viewport = New Viewport
        Engine = New TVEngine
        Scene = New TVScene
        Lights = New TVLightEngine
        TexFact = New TVTextureFactory
        MatFact = New TVMaterialFactory
        Maths = New TVMathLibrary
        Globals = New TVGlobals
        Camera = New TVCamera
        Atmosphere = New TVAtmosphere
        Text2D = New TVScreen2DText
        Screen2D = New TVScreen2DImmediate
    End Sub

    ''' <summary>
    ''' Initializes the application and the scene
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initialize()

        'Initialize engine
        Application.EnableVisualStyles()
        ' Application.Run blocks until this form closes, so the engine is set up only after the
        ' user has answered it.
        Dim tmpFormBetaInfos As New BetaInfoGetter
        Application.Run(tmpFormBetaInfos)

        ' If the form reports it was closed, startup ends before the engine is initialized, and
        ' StopLoop keeps Main from entering MainLoop.
        If tmpFormBetaInfos.WasClosed Then
            StopLoop = True
            Exit Sub
        End If

        With Engine
            .SetBetaKey(tmpFormBetaInfos.GetBetaUsername, tmpFormBetaInfos.GetBetaKey)
            ' The engine renders into the Viewport form's window handle, although the form itself
            ' is shown only at the end of Initialize.
            .Init3DWindowed(Viewport.Handle)
            ' Degree mode means every angle passed elsewhere is in degrees, such as the 60 degree
            ' field of view and the pitch limits in InputManager.
            .SetAngleSystem(CONST_TV_ANGLE.TV_ANGLE_DEGREE)
            .DisplayFPS(True)
            .SetVSync(False)
            .GetViewport.SetAutoResize(True)
            ' Takes the path up to the last bin folder, with the platform's separator, as the
            ' project root, for example C:\Demo\bin\Release gives C:\Demo\ and /demo/bin/Release
            ' gives /demo/. If the path has no bin folder, LastIndexOf returns -1 and Substring throws.
            .SetSearchDirectory(Application.StartupPath.Substring(0, Application.StartupPath.LastIndexOf(IO.Path.DirectorySeparatorChar & "bin" & IO.Path.DirectorySeparatorChar)) & "\")
            ' Uses the same root as the search directory, so the debug log is written at the
            ' project root.
            .SetDebugFile(Application.StartupPath.Substring(0, Application.StartupPath.LastIndexOf(IO.Path.DirectorySeparatorChar & "bin" & IO.Path.DirectorySeparatorChar)) & "\debug.txt")
        End With

        With Scene
            .SetMaxAnisotropy(16)
            .SetTextureFilter(CONST_TV_TEXTUREFILTER.TV_FILTER_ANISOTROPIC)
        End With

        With Lights
            .SetSpecularLighting(True)
            ' With zero global ambient, the directional light that World adds is the teapot's only
            ' light.
            .SetGlobalAmbient(0.0F, 0.0F, 0.0F)
        End With
        'Textures will be saved as original
        TexFact.SetTextureMode(CONST_TV_TEXTUREMODE.TV_TEXTUREMODE_32BITS)

        'Set defaults camera settings
        Camera.SetViewFrustum(FrustrumAngle, FrustrumFarPlane, FrustrumNearPlane)

        'Initialize inputs
        Inputs.Initialize(True, True)

        'Init text font
        Text2D.TextureFont_Create("Title", "Tahoma", 14, True, False, False, False)

        'Set the 2D filter. BILINEAR to avoid aliasing on text bitmap
        Screen2D.Settings_SetTextureFilter(CONST_TV_TEXTUREFILTER.TV_FILTER_BILINEAR)


        'Initializes the world
        World.Initialize()

        'Display the viewport
        Viewport.Show()
    End Sub

    ''' <summary>
    ''' Engine's main loop. Handles inputs, world and render
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MainLoop()
        'Main loop
        Do
            ' DoEvents lets window, mouse and keyboard messages be processed, since this loop
            ' never hands control back to a message loop.
            Application.DoEvents()

            'Update inputs and world
            InputManager.Update()
            ' InputManager runs first, so the camera is already placed when World renders its
            ' refraction surfaces through it.
            World.Update()

            ' Clearing comes after World.Update, which renders into its own surfaces, and before
            ' World.Render draws the visible scene.
            Engine.Clear()

            World.Render()

            With Text2D
                ' The text is drawn after the scene so it sits on top. The title uses the Title
                ' font created in Initialize. The help lines use the default font, each 14 pixels
                ' below the previous one.
                .TextureFont_DrawText("Talrolin's Refractive Shader", 8, 30, Globals.RGBA(0.8F, 0.8F, 1.0F, 0.6F), Text2D.TextureFont_GetFontByName("Title"))
                .TextureFont_DrawText("Click + Drag : Rotate camera around refractive object", 8, 55, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("Mousewheel : Zoom in/out", 8, 69, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("1 to 4 : Change refractive object", 8, 83, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("5 to 9 : Change refractive object's color", 8, 97, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("D, LeftShift + D : Enable/disable chromatic dispersion", 8, 111, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("R, LeftShift + R : Enable/disable specular highlighting", 8, 125, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("J, K, L : Change bumpiness (0%, 50%, 100%)", 8, 139, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("I, O, P : Change refractivity (0%, 50%, 100%)", 8, 153, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("B, LeftShift + B : Enable/disable backface refractions (outgoing rays)", 8, 167, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
                .TextureFont_DrawText("S, LeftShift + S : Change backface refractions rendering style", 8, 181, Globals.RGBA(1.0F, 1.0F, 1.0F, 0.5F))
            End With

            ' Presents the frame. The loop then checks StopLoop, which InputManager sets when
            ' Escape is pressed.
            Engine.RenderToScreen()

        Loop Until StopLoop
    End Sub

#End Region

End Module
