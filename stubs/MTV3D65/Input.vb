' Plain stand-in for the MTV3D65 engine's input device: it listens to the engine's window.

Public Class TVInputEngine
    Private ReadOnly mHeld As New HashSet(Of Keys)
    Private mLast As Point
    Private mMoved As Point
    Private mLeftButton As Boolean
    Private mRoll As Integer

    ''' <summary>Listens to the window given to Init3DWindowed.</summary>
    Public Sub Initialize(ByVal keyboard As Boolean, ByVal mouse As Boolean)
        If keyboard Then
            AddHandler Window.KeyDown, Sub(sender As Object, e As KeyEventArgs) mHeld.Add(e.KeyCode)
            AddHandler Window.KeyUp, Sub(sender As Object, e As KeyEventArgs) mHeld.Remove(e.KeyCode)
        End If
        If mouse Then
            AddHandler Window.MouseDown, Sub(sender As Object, e As MouseEventArgs)
                                             mLast = e.Location
                                             If e.Button = MouseButtons.Left Then mLeftButton = True
                                         End Sub
            AddHandler Window.MouseUp, Sub(sender As Object, e As MouseEventArgs)
                                           If e.Button = MouseButtons.Left Then mLeftButton = False
                                       End Sub
            AddHandler Window.MouseMove, Sub(sender As Object, e As MouseEventArgs)
                                             mMoved.Offset(e.X - mLast.X, e.Y - mLast.Y)
                                             mLast = e.Location
                                         End Sub
            AddHandler Window.MouseWheel, Sub(sender As Object, e As MouseEventArgs) mRoll += e.Delta
        End If
    End Sub

    ''' <summary>The movement and the wheel's roll since the last call, and whether the left button is down.</summary>
    Public Sub GetMouseState(ByRef x As Integer, ByRef y As Integer, ByRef button1 As Boolean, ByRef button2 As Boolean, ByRef button3 As Boolean, ByRef button4 As Boolean, ByRef roll As Integer)
        x = mMoved.X
        y = mMoved.Y
        button1 = mLeftButton
        ' In this stub, button2 to button4 are always False, while the engine's input device
        ' reports the state of those mouse buttons.
        button2 = False
        button3 = False
        button4 = False
        roll = mRoll
        mMoved = Point.Empty
        mRoll = 0
    End Sub

    Public Function IsKeyPressed(ByVal key As CONST_TV_KEY) As Boolean
        Return mHeld.Contains(CType(key, Keys))
    End Function
End Class
