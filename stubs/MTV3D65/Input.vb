' Plain stand-in for the MTV3D65 engine's input device.

Public Class TVInputEngine
    Public Sub Initialize(ByVal keyboard As Boolean, ByVal mouse As Boolean)
    End Sub

    Public Sub GetMouseState(ByRef x As Integer, ByRef y As Integer, ByRef button1 As Boolean, ByRef button2 As Boolean, ByRef button3 As Boolean, ByRef button4 As Boolean, ByRef roll As Integer)
    End Sub

    Public Function IsKeyPressed(ByVal key As CONST_TV_KEY) As Boolean
        Return False
    End Function
End Class
