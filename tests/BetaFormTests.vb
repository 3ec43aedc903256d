''' <summary>
''' Tests the beta form's Proceed and Exit buttons, each test running in a process of its own
''' through InProgram. The form works with a fixed file in the temp folder, so the constructor moves
''' any existing copy aside and Dispose puts it back. xUnit makes a new instance for every test, so
''' this happens around each one.
''' </summary>
Public Class BetaFormTests
    Implements IDisposable

    Private ReadOnly mFile As String = Path.GetTempPath() & "RefractionBetaInfo.dat"

    ''' <summary>The user's own saved file is moved aside while these tests run.</summary>
    Public Sub New()
        If File.Exists(mFile) Then File.Move(mFile, mFile & ".kept")
    End Sub

    ''' <summary>
    ''' The child process that runs the test body never disposes its instance, because Program.Main
    ''' only invokes the method. The file it saved is therefore deleted here in the test host, which
    ''' then restores the kept copy.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(mFile)
        If File.Exists(mFile & ".kept") Then File.Move(mFile & ".kept", mFile)
    End Sub

    Private Sub Answer(ByVal form As BetaInfoGetter, ByVal user As String, ByVal key As String, ByVal save As Boolean)
        form.Show()
        form.txtUsername.Text = user
        form.txtBetaKey.Text = key
        form.chkSave.Checked = save
        form.btnProceed.PerformClick()
    End Sub

    <Fact>
    Public Sub ProceedSavesOnlyWhenAsked()
        If Not InProgram(Me) Then Return
        Answer(New BetaInfoGetter, "first", "KEY-1", True)
        Dim second As New BetaInfoGetter
        Assert.Equal({"first", "KEY-1"}, {second.txtUsername.Text, second.txtBetaKey.Text})
        Answer(second, "second", "KEY-2", False)
        Assert.False(second.WasClosed)

        ' A fresh form still shows the first answers, so proceeding with Save unchecked left the
        ' saved file as it was.
        Dim third As New BetaInfoGetter
        Assert.Equal({"first", "KEY-1"}, {third.txtUsername.Text, third.txtBetaKey.Text})
    End Sub

    <Fact>
    Public Sub ExitLeavesTheFormClosed()
        If Not InProgram(Me) Then Return
        Dim form As New BetaInfoGetter
        form.Show()
        form.btnExit.PerformClick()
        Assert.True(form.WasClosed)
    End Sub
End Class
