' Plain stand-in for the MTV3D65 engine: the vectors and the enums, with the members the demo names.

Public Structure TV_3DVECTOR
    Public x As Single
    Public y As Single
    Public z As Single

    Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Me.x = x
        Me.y = y
        Me.z = z
    End Sub
End Structure

Public Structure TV_2DVECTOR
    Public x As Single
    Public y As Single
End Structure

Public Enum CONST_TV_ANGLE
    TV_ANGLE_DEGREE = 1
End Enum

Public Enum CONST_TV_TEXTUREFILTER
    TV_FILTER_BILINEAR = 1
    TV_FILTER_ANISOTROPIC = 2
End Enum

Public Enum CONST_TV_TEXTUREMODE
    TV_TEXTUREMODE_32BITS = 1
End Enum

Public Enum CONST_TV_LIGHTINGMODE
    TV_LIGHTING_MANAGED = 1
End Enum

Public Enum CONST_TV_RENDERSURFACEFORMAT
    TV_TEXTUREFORMAT_X8R8G8B8 = 1
End Enum

Public Enum CONST_TV_CULLING
    TV_BACK_CULL = 1
    TV_FRONT_CULL = 2
End Enum

' The stand-in's keys are the Windows Forms key codes of the window it listens to.
Public Enum CONST_TV_KEY
    TV_KEY_ESCAPE = Keys.Escape
    TV_KEY_1 = Keys.D1
    TV_KEY_2 = Keys.D2
    TV_KEY_3 = Keys.D3
    TV_KEY_4 = Keys.D4
    TV_KEY_5 = Keys.D5
    TV_KEY_6 = Keys.D6
    TV_KEY_7 = Keys.D7
    TV_KEY_8 = Keys.D8
    TV_KEY_9 = Keys.D9
    TV_KEY_B = Keys.B
    TV_KEY_D = Keys.D
    TV_KEY_I = Keys.I
    TV_KEY_J = Keys.J
    TV_KEY_K = Keys.K
    TV_KEY_L = Keys.L
    TV_KEY_O = Keys.O
    TV_KEY_P = Keys.P
    TV_KEY_R = Keys.R
    TV_KEY_S = Keys.S
    TV_KEY_LEFTSHIFT = Keys.ShiftKey
End Enum
