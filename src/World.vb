' Builds and draws the refraction scene: a teapot lit by one directional light, a skybox, and four
' glass refractors, of which only the one at ActiveRefractor is drawn. Each frame, Update first
' renders the skybox and teapot into mRefractRS. When backfaces are on, it also renders the
' refractor's back faces into mBackfacesRS. Render then draws the scene, and the refractor's
' shader samples those two surfaces through texture stages 1 and 2. The Toggle and Set methods
' only write shader parameters, except ToggleBackfaces, which also switches the extra pass.
' Initialize must run once before any other member.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports MTV3D65

Module World

#Region "Variables"

    'Meshes
    Private mRefracted As TVMesh
    ''' <summary>
    ''' Four meshes with indices 0 to 3, selected by the number keys in InputManager. They all share
    ''' one shader, one material and one set of textures.
    ''' </summary>
    Private mRefractors As TVMesh()

    'Shader
    Private mRefractShader As TVShader

    'Refract render surface
    Private mRefractRS As TVRenderSurface
    Private mBackfacesRS As TVRenderSurface

#End Region

#Region "Properties"

    ''' <summary>
    ''' Must stay between 0 and 3, the bounds of mRefractors, because Update and Render index the
    ''' array with it.
    ''' </summary>
    Public ActiveRefractor As Integer = 0

    ''' <summary>
    ''' Mirrors the shader's backfaces parameter so that Update can skip the back-face pass. It
    ''' starts as True.
    ''' </summary>
    Private mBackfaces As Boolean = True

#End Region

#Region "Functions"

    ''' <summary>
    ''' Initialize all object and variables for the scene
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Initialize()

        'Create the default material
        Dim tmpMat As Integer
        With Core.MatFact
            ' Materials are created first because the meshes below look them up by name through
            ' Globals.GetMat.
            tmpMat = .CreateMaterial("Default")
            .SetAmbient(tmpMat, 0.3F, 0.3F, 0.3F, 1.0F)
            .SetDiffuse(tmpMat, 0.6F, 0.6F, 0.6F, 1.0F)
            .SetEmissive(tmpMat, 0.0F, 0.0F, 0.0F, 1.0F)
            .SetSpecular(tmpMat, 1.0F, 1.0F, 1.0F, 1.0F)
            .SetOpacity(tmpMat, 1.0F)

            'Create the glass material
            tmpMat = .CreateMaterial("Glass")
            ' All refractors share Glass, and InputManager's keys 5 to 9 recolor it. Its starting
            ' tint is the same one key 5 sets.
            .SetDiffuse(tmpMat, 1.0F, 0.8F, 0.8F, 1.0F)
            .SetSpecular(tmpMat, 1.0F, 1.0F, 1.0F, 1.0F)
            .SetPower(tmpMat, 25)


        End With
        'Create the object that will be refracted
        mRefracted = Core.Scene.CreateMeshBuilder("Refracted")
        With mRefracted
            .CreateTeapot()
            .SetScale(50, 50, 50)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(Core.Globals.GetMat("Default"))
        End With

        'Create the light to light the refracted object
        Dim tmpLight As Integer
        With Core.Lights
            ' The light points straight down, so the teapot is lit from above.
            tmpLight = .CreateDirectionalLight(New TV_3DVECTOR(0, -1, 0), 1, 1, 1)
            .EnableLight(tmpLight, True)
        End With
        'Create the refractive shader
        mRefractShader = Core.Scene.CreateShader("RefractShader")
        With mRefractShader
            .CreateFromEffectFile(IO.Path.Combine("Shaders", "Refract.fx"))
            ' Pass 0 is the normal draw. Pass 1 is enabled only while Update renders back faces.
            .SetPassEnable(0, True)
            .SetPassEnable(1, False)
        End With

        'Create refraction render surface
        mRefractRS = Core.Scene.CreateRenderSurfaceEx(1024, 1024, CONST_TV_RENDERSURFACEFORMAT.TV_TEXTUREFORMAT_X8R8G8B8, False)

        With mRefractRS
            ' Both surfaces render through the main camera, so their images are taken from the
            ' same viewpoint the refractor is drawn from.
            .SetNewCamera(Core.Camera)
        End With

        'Create backfaces render surface
        mBackfacesRS = Core.Scene.CreateRenderSurfaceEx(1024, 1024, CONST_TV_RENDERSURFACEFORMAT.TV_TEXTUREFORMAT_X8R8G8B8, False)
        With mBackfacesRS
            .SetNewCamera(Core.Camera)
        End With

        'Load required textures
        With Core.TexFact
            ' Each texture is registered under a name that Globals.GetTex looks up below, so it
            ' must load before the skybox and the refractors use it.
            .LoadTexture(IO.Path.Combine("Textures", "GlassNormal.dds"), "GlassNormal")
            .LoadTexture(IO.Path.Combine("Textures", "lobbyxneg.JPG"), "XNeg")
            .LoadTexture(IO.Path.Combine("Textures", "lobbyxpos.JPG"), "XPos")
            .LoadTexture(IO.Path.Combine("Textures", "lobbyyneg.JPG"), "YNeg")
            .LoadTexture(IO.Path.Combine("Textures", "lobbyypos.JPG"), "YPos")
            .LoadTexture(IO.Path.Combine("Textures", "lobbyzneg.JPG"), "ZNeg")
            .LoadTexture(IO.Path.Combine("Textures", "lobbyzpos.JPG"), "ZPos")
        End With

        'Create the skybox
        Core.Atmosphere.SkyBox_Enable(True)
        With Core.Globals
            Core.Atmosphere.SkyBox_SetTexture(.GetTex("XPos"), .GetTex("XNeg"), .GetTex("ZNeg"), .GetTex("ZPos"), .GetTex("YPos"), .GetTex("YNeg"))
        End With


        'Create the meshes that will be the "lens(es)"
        ReDim mRefractors(3)

        ' Each mesh gets a unique name built from its index. Only the shape setup differs between
        ' cases; everything after the Select is shared.
        For i As Integer = 0 To 3
            mRefractors(i) = Core.Scene.CreateMeshBuilder("Refractor " & i)

            With mRefractors(i)
                Select Case i
                    Case 0  'Flat lens
                        .LoadTVM("Models\FlatLens.tvm")
                        .ComputeNormalsEx()
                    Case 1  'Sphere
                        .CreateSphere(50, 100, 100)
                    Case 2  'Teapot
                        .CreateTeapot()
                        .SetScale(50, 50, 50)
                    Case 3  'Boat
                        .LoadXFile(IO.Path.Combine("Models", "bigship1.x"), False, False)
                        .RotateY(90)
                        .SetScale(5, 5, 5)
                        .WeldVertices()
                        .ComputeNormalsEx()
                End Select

                .SetMeshFormat(19)
                ' All four meshes sit at the same position, so switching refractors keeps the same
                ' view.
                .SetPosition(0, 0, 200)
                .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

                .SetMaterial(Core.Globals.GetMat("Glass"))
                .SetShader(mRefractShader)

                ' Stage 0 holds the normal map, stage 1 the refraction image and stage 2 the
                ' back-face image. The render-surface textures are bound once here and refilled
                ' every frame by Update.
                .SetTextureEx(0, Core.Globals.GetTex("GlassNormal"))
                .SetTextureEx(1, mRefractRS.GetTexture())
                .SetTextureEx(2, mBackfacesRS.GetTexture())
            End With
        Next
    End Sub

    Public Sub ToggleDispersion(ByVal enable As Boolean)
        mRefractShader.SetEffectParamBoolean("dispersion", enable)
    End Sub


    Public Sub ToggleReflection(ByVal enable As Boolean)
        mRefractShader.SetEffectParamBoolean("reflection", enable)
    End Sub


    Public Sub ToggleBackfaces(ByVal enable As Boolean)
        mRefractShader.SetEffectParamBoolean("backfaces", enable)
        mBackfaces = enable
    End Sub

    Public Sub ToggleBackfaceStyle(ByVal style As Boolean)
        ' True sends 0 and False sends 1, so the shader's integer style is the inverse of the
        ' flag.
        mRefractShader.SetEffectParamInteger("backfaceStyle", IIf(style, 0, 1))
    End Sub

    Public Sub SetBumpiness(ByVal level As Single)
        mRefractShader.SetEffectParamFloat("bumpiness", level)
    End Sub

    Public Sub SetRefractivity(ByVal level As Single)
        mRefractShader.SetEffectParamFloat("refractivity", level)
    End Sub

    ''' <summary>
    ''' Updates the world
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Update()
        'Render the refracted object in the render surface
        mRefractRS.StartRender()
        Core.Atmosphere.SkyBox_Render()
        ' Sets the near plane to the camera's distance from the refractor's position, so geometry
        ' closer to the camera than that is clipped from the refraction image. For example, a
        ' camera at (0,0,-100) with the refractor at (0,0,200) gives a near plane of 300. The
        ' skybox above is rendered before this change, with the normal frustum.
        Core.Camera.SetViewFrustum(Core.FrustrumAngle, Core.FrustrumFarPlane, Core.Maths.TVVec3Distance(mRefractors(ActiveRefractor).GetPosition(), Core.Camera.GetPosition()))

        mRefracted.Render()
        mRefractRS.EndRender()
        ' Restores the normal frustum before the back-face pass and the main render.
        Core.Camera.SetViewFrustum(Core.FrustrumAngle, Core.FrustrumFarPlane, Core.FrustrumNearPlane)
        If mBackfaces = True Then
            'Render the backfaces of the refractor in the backfaces render surface
            mRefractors(ActiveRefractor).SetCullMode(CONST_TV_CULLING.TV_FRONT_CULL)
            mRefractShader.SetPassEnable(0, False)
            mRefractShader.SetPassEnable(1, True)

            mBackfacesRS.StartRender()
            mRefractors(ActiveRefractor).Render()
            mBackfacesRS.EndRender()

            mRefractShader.SetPassEnable(0, True)
            mRefractShader.SetPassEnable(1, False)
            mRefractors(ActiveRefractor).SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
        End If


    End Sub

    ''' <summary>
    ''' Renders the scene
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Render()
        ' The active refractor is drawn last, and its shader reads the surfaces that Update filled
        ' earlier this frame.
        Core.Atmosphere.SkyBox_Render()
        mRefracted.Render()
        mRefractors(ActiveRefractor).Render()

    End Sub

#End Region


End Module 'World
