' Turns mouse and keyboard state into camera motion and shader settings once per frame. The mouse
' orbits the camera around the origin: dragging changes yaw and pitch, and the wheel changes
' distance. Both the distance and the position are eased toward their targets, so motion lags and
' settles instead of jumping. Keys are polled every frame and forwarded to World or to the shared
' Glass material, so holding a key repeats its action each frame. Core.MainLoop calls Update
' before World.Update, because World renders from the camera placed here.
Imports MTV3D65

Module InputManager

    ''' <summary>
    ''' Pitch is kept in x and yaw in y, in degrees as set by Core. The value persists between
    ''' frames and changes only while the mouse button is held.
    ''' </summary>
    Private mRotation As TV_2DVECTOR
    Private mPosDest As TV_3DVECTOR
    ''' <summary>
    ''' The target orbit distance. The wheel moves it, and the smoothed zoom chases it.
    ''' </summary>
    Private mZoomDest As Single = 100

    ''' <summary>
    ''' Never assigned, so it stays the default zero vector. It is both the point the camera orbits
    ''' and the point it looks at.
    ''' </summary>
    Private ORIGIN As TV_3DVECTOR

    Public Sub Update()
        ' Static locals keep their values between calls. smoothPos starts from mPosDest as it is
        ' on the first call, which is the zero vector, so the camera glides out from the origin at
        ' startup.
        Static zoom As Single = 100
        Static smoothPos As TV_3DVECTOR = mPosDest

        Dim posX As Integer, posY As Integer, buttonPressed As Boolean, zDelta As Integer

        With Core.Inputs
            .GetMouseState(posX, posY, buttonPressed, False, False, False, zDelta)
            ' For example, a wheel delta of 120 adds 12 to the target distance.
            mZoomDest += zDelta / 10
            ' Both eases use the destination computed on the previous frame, because mPosDest is
            ' only recomputed below. For example, a zoom of 100 with a target of 112 becomes 107.2
            ' after one call at speed 0.6.
            TVVec3CurveAdjust(smoothPos, mPosDest, 0.2F)
            CurveAdjust(zoom, mZoomDest, 0.6F)

            If buttonPressed Then
                ' Each mouse unit turns the view by an eighth of a degree; for example, a posY of
                ' 16 lowers pitch by 2. Pitch is then clamped to the range -85 to 85.
                mRotation.x -= CSng(posY / 8)
                mRotation.y -= CSng(posX / 8)
                mRotation.x = Math.Min(Math.Max(mRotation.x, -85), 85)

            End If

            ' The point at distance zoom from the origin, in the yaw and pitch directions, becomes
            ' the destination that smoothPos chases from the next frame on.
            mPosDest = Core.Maths.MoveAroundPoint(ORIGIN, zoom, mRotation.y, mRotation.x)

            ' The camera is placed at the eased position, not at the destination, and always faces
            ' the origin.
            Core.Camera.SetPosition(smoothPos.x, smoothPos.y, smoothPos.z)
            Core.Camera.SetLookAt(ORIGIN.x, ORIGIN.y, ORIGIN.z)

            'Keyboard states

            With Core.Inputs

                '------------ESCAPE : Exit application
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_ESCAPE) Then
                    Core.StopLoop = True
                End If

                '-----------1, 2, 3, 4 : Change refractive object
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_1) Then
                    ' In each ElseIf chain the first matching key wins, so pressing 1 and 3
                    ' together selects index 0. Indices 0 to 3 match the four refractors that
                    ' World creates.
                    World.ActiveRefractor = 0
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_2) Then
                    World.ActiveRefractor = 1
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_3) Then
                    World.ActiveRefractor = 2
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_4) Then
                    World.ActiveRefractor = 3
                End If

                '----------------5, 6, 7, 8, 9 : Change refractive object's color
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_5) Then        'RED
                    ' All refractors share the Glass material, so the new color applies to
                    ' whichever one is active. Alpha stays at 1.
                    Core.MatFact.SetDiffuse(Core.Globals.GetMat("Glass"), 1.0F, 0.8F, 0.8F, 1.0F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_6) Then    'GREEN
                    Core.MatFact.SetDiffuse(Core.Globals.GetMat("Glass"), 0.8F, 1.0F, 0.8F, 1.0F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_7) Then    'BLUE
                    Core.MatFact.SetDiffuse(Core.Globals.GetMat("Glass"), 0.8F, 0.8F, 1.0F, 1.0F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_8) Then    'WHITE
                    Core.MatFact.SetDiffuse(Core.Globals.GetMat("Glass"), 1.0F, 1.0F, 1.0F, 1.0F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_9) Then    'GRAY
                    Core.MatFact.SetDiffuse(Core.Globals.GetMat("Glass"), 0.8F, 0.8F, 0.8F, 1.0F)
                End If

                '-------------------J, K, L : Change bumpiness (0%, 50%, 100%)
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_J) Then    'NONE
                    World.SetBumpiness(0.0F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_K) Then    'MIDDLE
                    World.SetBumpiness(0.5F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_L) Then    'MAXIMUM
                    World.SetBumpiness(1.0F)
                End If

                '---------------I, O, P : Change refractivity(0%, 50%, 100%)
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_I) Then    'NONE
                    World.SetRefractivity(0.0F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_O) Then    'MIDDLE
                    World.SetRefractivity(0.5F)
                ElseIf .IsKeyPressed(CONST_TV_KEY.TV_KEY_P) Then    'MAXIMUM
                    World.SetRefractivity(1.0F)
                End If

                '----------------------D, LeftShift + D : Enable/disable chromatic dispersion
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_D) Then
                    ' D alone passes False, and LeftShift with D passes True. Because keys are
                    ' polled, the value is re-sent every frame while D is held. R, B and S below
                    ' work the same way.
                    World.ToggleDispersion(.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT))
                End If

                '----------------------R, LeftShift + R : Enable/disable specular highlighting
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_R) Then
                    World.ToggleReflection(.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT))
                End If

                '-------------------B, LeftShift + B : Enable/disable backface refractions (outgoing rays)
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_B) Then
                    World.ToggleBackfaces(.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT))
                End If

                '--------------------S, LeftShift + S : Change backface refractions rendering style
                If .IsKeyPressed(CONST_TV_KEY.TV_KEY_S) Then
                    ' World turns True into shader value 0 and False into 1.
                    World.ToggleBackfaceStyle(.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT))
                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' Moves each component by the given fraction of the remaining gap, which gives an exponential
    ''' ease. At speed 0.2, a gap of 100 shrinks to 80, then to 64. A speed of 1 snaps straight to
    ''' the destination, and 0 never moves.
    ''' </summary>
    Public Sub TVVec3CurveAdjust(ByRef current As TV_3DVECTOR, ByVal destination As TV_3DVECTOR, ByVal speed As Single)
        current.x += (destination.x - current.x) * speed
        current.y += (destination.y - current.y) * speed
        current.z += (destination.z - current.z) * speed
    End Sub

    ''' <summary>
    ''' Single-value form of the same ease, used here for the zoom distance.
    ''' </summary>
    Public Sub CurveAdjust(ByRef current As Single, ByVal destination As Single, ByVal speed As Single)
        current += (destination - current) * speed
    End Sub
End Module
