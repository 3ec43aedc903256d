''' <summary>
''' Sets Core.StopLoop to True whenever this form closes.
''' </summary>
Public Class Viewport

    Private Sub Viewport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Core.StopLoop = True
    End Sub
End Class
