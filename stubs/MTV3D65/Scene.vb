' Plain stand-in for the MTV3D65 engine: scene objects, factories and maths. Nothing is drawn;
' meshes and the skybox add their names to the draw list of the current target.

Public Class TVScene
    ''' <summary>
    ''' Empty here, while in the engine this sets the anisotropic filtering level used for textures.
    ''' </summary>
    Public Sub SetMaxAnisotropy(ByVal level As Integer)
    End Sub

    Public Sub SetTextureFilter(ByVal filter As CONST_TV_TEXTUREFILTER)
    End Sub

    Public Function CreateMeshBuilder(ByVal name As String) As TVMesh
        Return New TVMesh(name)
    End Function

    Public Function CreateShader(ByVal name As String) As TVShader
        Return New TVShader(name)
    End Function

    Public Function CreateRenderSurfaceEx(ByVal width As Integer, ByVal height As Integer, ByVal format As CONST_TV_RENDERSURFACEFORMAT, ByVal useDepthBuffer As Boolean) As TVRenderSurface
        ' Width, height, format and the depth-buffer flag are ignored here, while the engine
        ' creates a render target of that size. The stub only names surfaces RenderSurface1,
        ' RenderSurface2 and so on in creation order and gives each a texture slot.
        Dim surface As New TVRenderSurface("RenderSurface" & (Surfaces.Count + 1))
        Surfaces.Add(surface)
        Return surface
    End Function
End Class

''' <summary>A texture target: what is rendered between StartRender and EndRender is drawn into it.</summary>
Public Class TVRenderSurface
    Friend ReadOnly Name As String
    Friend ReadOnly Drawn As New List(Of String)
    Private ReadOnly mTexture As Integer

    Friend Sub New(ByVal name As String)
        Me.Name = name
        Textures.Add(name)
        mTexture = Textures.Count - 1
    End Sub

    ''' <summary>
    ''' Ignored here, while the engine renders the surface from the given camera.
    ''' </summary>
    Public Sub SetNewCamera(ByVal camera As TVCamera)
    End Sub

    Public Function GetTexture() As Integer
        Return mTexture
    End Function

    Public Sub StartRender()
        Target = Drawn
    End Sub

    Public Sub EndRender()
        Target = Screen
    End Sub
End Class

Public Class TVCamera
    Private mPosition As TV_3DVECTOR

    ''' <summary>The last camera created is the one the screen shows.</summary>
    Public Sub New()
        MainCamera = Me
    End Sub

    Public Sub SetViewFrustum(ByVal angle As Single, ByVal farPlane As Single, ByVal nearPlane As Single)
    End Sub

    Public Sub SetPosition(ByVal x As Single, ByVal y As Single, ByVal z As Single)
        mPosition = New TV_3DVECTOR(x, y, z)
    End Sub

    Public Sub SetLookAt(ByVal x As Single, ByVal y As Single, ByVal z As Single)
    End Sub

    Public Function GetPosition() As TV_3DVECTOR
        Return mPosition
    End Function
End Class

Public Class TVAtmosphere
    Public Sub SkyBox_Enable(ByVal enable As Boolean)
    End Sub

    Public Sub SkyBox_SetTexture(ByVal front As Integer, ByVal back As Integer, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer)
    End Sub

    Public Sub SkyBox_Render()
        Target.Add("SkyBox")
    End Sub
End Class

Public Class TVLightEngine
    Private mLights As Integer

    Public Sub SetSpecularLighting(ByVal enable As Boolean)
    End Sub

    Public Sub SetGlobalAmbient(ByVal r As Single, ByVal g As Single, ByVal b As Single)
    End Sub

    Public Function CreateDirectionalLight(ByVal direction As TV_3DVECTOR, ByVal r As Single, ByVal g As Single, ByVal b As Single) As Integer
        mLights += 1
        Return mLights - 1
    End Function

    Public Sub EnableLight(ByVal light As Integer, ByVal enable As Boolean)
    End Sub
End Class

Public Class TVTextureFactory
    Public Sub SetTextureMode(ByVal mode As CONST_TV_TEXTUREMODE)
    End Sub

    ''' <summary>Returns the new texture's index, or -1 when the file is missing.</summary>
    Public Function LoadTexture(ByVal file As String, ByVal name As String) As Integer
        If Load("Texture", file) Is Nothing Then Return -1
        Textures.Add(name)
        Return Textures.Count - 1
    End Function
End Class

Public Class TVMaterialFactory
    Private mDiffuse As New Dictionary(Of Integer, String)

    Public Function CreateMaterial(ByVal name As String) As Integer
        Materials.Add(name)
        Return Materials.Count - 1
    End Function

    Public Sub SetAmbient(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
    End Sub

    ''' <summary>Logs a change of the material's colour.</summary>
    Public Sub SetDiffuse(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
        Dim colour As String = String.Format("({0}, {1}, {2}, {3})", r, g, b, a)
        If mDiffuse.ContainsKey(material) AndAlso mDiffuse(material) = colour Then Return
        mDiffuse(material) = colour
        Log("Material " & Materials(material) & " diffuse " & colour)
    End Sub

    Public Sub SetEmissive(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
    End Sub

    Public Sub SetSpecular(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
    End Sub

    Public Sub SetOpacity(ByVal material As Integer, ByVal opacity As Single)
    End Sub

    Public Sub SetPower(ByVal material As Integer, ByVal power As Single)
    End Sub
End Class

Public Class TVMathLibrary
    Public Function TVVec3Distance(ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR) As Single
        Return CSng(Math.Sqrt((a.x - b.x) ^ 2 + (a.y - b.y) ^ 2 + (a.z - b.z) ^ 2))
    End Function

    ''' <summary>
    ''' The point at that distance from center, on the +Z side turned angleY about the Y axis and
    ''' angleX about the X axis (left-handed, as Direct3D), in the angle unit set on the engine.
    ''' </summary>
    Public Function MoveAroundPoint(ByVal center As TV_3DVECTOR, ByVal distance As Single, ByVal angleY As Single, ByVal angleX As Single) As TV_3DVECTOR
        Dim unit As Double = If(AngleInDegrees, Math.PI / 180, 1)
        Dim ay As Double = angleY * unit, ax As Double = angleX * unit
        Return New TV_3DVECTOR(CSng(center.x + distance * Math.Cos(ax) * Math.Sin(ay)), CSng(center.y - distance * Math.Sin(ax)), CSng(center.z + distance * Math.Cos(ax) * Math.Cos(ay)))
    End Function
End Class

Public Class TVGlobals
    ''' <summary>Packs four 0..1 values into an ARGB colour.</summary>
    Public Function RGBA(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single) As Integer
        Return Color.FromArgb(CInt(a * 255), CInt(r * 255), CInt(g * 255), CInt(b * 255)).ToArgb()
    End Function

    Public Function GetMat(ByVal name As String) As Integer
        Return Materials.IndexOf(name)
    End Function

    Public Function GetTex(ByVal name As String) As Integer
        Return Textures.IndexOf(name)
    End Function
End Class

Public Class TVMesh
    Private ReadOnly mName As String
    Private mPosition As TV_3DVECTOR

    Friend Sub New(ByVal name As String)
        mName = name
    End Sub

    Public Sub CreateTeapot()
    End Sub

    Public Sub CreateSphere(ByVal radius As Single, ByVal slices As Integer, ByVal stacks As Integer)
    End Sub

    Public Function LoadTVM(ByVal file As String) As Boolean
        ' Only checks that the file exists under the search directory and logs the result. The
        ' engine reads the mesh from the file, while this mesh stays empty.
        Return Load("Model", file) IsNot Nothing
    End Function

    Public Function LoadXFile(ByVal file As String, ByVal option1 As Boolean, ByVal option2 As Boolean) As Boolean
        Return Load("Model", file) IsNot Nothing
    End Function

    Public Sub ComputeNormalsEx()
    End Sub

    Public Sub WeldVertices()
    End Sub

    Public Sub RotateY(ByVal angle As Single)
    End Sub

    Public Sub SetScale(ByVal x As Single, ByVal y As Single, ByVal z As Single)
    End Sub

    Public Sub SetPosition(ByVal x As Single, ByVal y As Single, ByVal z As Single)
        mPosition = New TV_3DVECTOR(x, y, z)
    End Sub

    Public Function GetPosition() As TV_3DVECTOR
        Return mPosition
    End Function

    Public Sub SetMeshFormat(ByVal format As Integer)
    End Sub

    Public Sub SetLightingMode(ByVal mode As CONST_TV_LIGHTINGMODE)
    End Sub

    Public Sub SetMaterial(ByVal material As Integer)
    End Sub

    Public Sub SetShader(ByVal shader As TVShader)
    End Sub

    Public Sub SetTextureEx(ByVal stage As Integer, ByVal texture As Integer)
    End Sub

    Public Sub SetCullMode(ByVal mode As CONST_TV_CULLING)
    End Sub

    Public Sub Render()
        Target.Add(mName)
    End Sub
End Class

Public Class TVShader
    Private ReadOnly mName As String
    Private ReadOnly mValues As New Dictionary(Of String, Object)
    Private ReadOnly mParameters As New List(Of String)
    Private mPasses As Integer

    Friend Sub New(ByVal name As String)
        mName = name
    End Sub

    ''' <summary>Reads the names of the parameters the effect declares and how many passes it has.</summary>
    Public Function CreateFromEffectFile(ByVal file As String) As Boolean
        Dim full As String = Load("Effect", file)
        If full Is Nothing Then Return False
        ' The engine compiles the effect file, while this stub only strips comments and reads
        ' names with regular expressions. An effect that has syntax errors still returns True here
        ' as long as the file exists.
        Dim text As String = Regex.Replace(IO.File.ReadAllText(full), "//[^\n]*|/\*.*?\*/", "", RegexOptions.Singleline)
        mPasses = Regex.Matches(text, "\bpass\b[^{;]*\{").Count
        ' Without its blocks, the effect keeps only its top-level declarations.
        Dim outer As String = ""
        Do While outer <> text
            outer = text
            text = Regex.Replace(outer, "\{[^{}]*\}", "")
        Loop
        For Each declaration As Match In Regex.Matches(text, "(\w+)\s+(\w+)\s*(:\s*\w+\s*(\([^)]*\))?\s*)?(=[^;]*)?;")
            If declaration.Groups(1).Value <> "struct" Then mParameters.Add(declaration.Groups(2).Value)
        Next
        Return True
    End Function

    Public Sub SetPassEnable(ByVal pass As Integer, ByVal enable As Boolean)
        If pass < 0 OrElse pass >= mPasses Then Log("ERROR: shader " & mName & " has no pass " & pass)
    End Sub

    Public Sub SetEffectParamBoolean(ByVal name As String, ByVal value As Boolean)
        SetParam(name, value)
    End Sub

    Public Sub SetEffectParamInteger(ByVal name As String, ByVal value As Integer)
        SetParam(name, value)
    End Sub

    Public Sub SetEffectParamFloat(ByVal name As String, ByVal value As Single)
        SetParam(name, value)
    End Sub

    ''' <summary>Stores the value and logs a change of it; a name the effect does not declare is an error.</summary>
    Private Sub SetParam(ByVal name As String, ByVal value As Object)
        If Not mParameters.Contains(name) Then
            Log("ERROR: shader " & mName & " has no parameter " & name)
            Return
        End If
        If mValues.ContainsKey(name) AndAlso mValues(name).Equals(value) Then Return
        mValues(name) = value
        Log("Shader " & mName & ": " & name & " = " & value.ToString())
    End Sub
End Class
