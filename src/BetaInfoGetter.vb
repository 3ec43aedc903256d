' Collects a username and beta key, prefilling both from an XML file in the temp folder and
' optionally writing them back. The constructor deserializes the stored record into mBetaInfo
' before filling the text boxes. Proceed copies the boxes back into that same instance and saves
' it only when chkSave is ticked. Callers read the two properties and WasClosed once the form
' closes.
Imports System.IO
Imports System.Xml.Serialization

Public Class BetaInfoGetter
    Inherits Form

    <Serializable()> _
    Public Class BetaInformation

        Public Username As String
        Public BetaKey As String
    End Class

    Private mBetaInfo As BetaInformation
    ''' <summary>
    ''' Starts True so every close path except Proceed, including Exit and the window's close box,
    ''' reports the dialog as dismissed.
    ''' </summary>
    Private mClosed As Boolean = True

    Dim mTempFilePath As String = Path.GetTempPath() + "RefractionBetaInfo.dat"

    Public Sub New()

        InitializeComponent()
        ' Created before loading so the boxes receive empty values when no file exists or the XML
        ' cannot be deserialized.
        mBetaInfo = New BetaInformation
        LoadBetaInfo()

        txtUsername.Text = mBetaInfo.Username
        txtBetaKey.Text = mBetaInfo.BetaKey
    End Sub

    Private Sub btnProceed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProceed.Click

        mBetaInfo.Username = Me.txtUsername.Text
        mBetaInfo.BetaKey = Me.txtBetaKey.Text
        If chkSave.Checked Then

            SaveBetaInfo()
        End If
        mClosed = False

        Me.Close()

    End Sub

    Private Sub LoadBetaInfo()

        If File.Exists(mTempFilePath) Then

            Dim f As New FileStream(mTempFilePath, FileMode.Open)
            Try

                Dim lSerializer As New XmlSerializer(GetType(BetaInformation))
                mBetaInfo = CType(lSerializer.Deserialize(f), BetaInformation)
            Catch lEx As InvalidOperationException

                MessageBox.Show("Error during file loading (""" & lEx.Message & """). Settings will not be loaded.")
            End Try
            f.Close()
            f = Nothing
        End If

    End Sub

    Private Sub SaveBetaInfo()

        ' FileMode.Create truncates an existing file, so a shorter record leaves no stale trailing
        ' bytes.
        Dim f As New FileStream(mTempFilePath, FileMode.Create)
        Try

            Dim lSerializer As New XmlSerializer(GetType(BetaInformation))
            lSerializer.Serialize(f, mBetaInfo)
        Catch lEx As InvalidOperationException

            MessageBox.Show("Error during file saving (""" & lEx.Message & """). Settings will not be saved.")
        End Try
        f.Close()
        f = Nothing
    End Sub

    Public ReadOnly Property GetBetaUsername() As String

        Get
            Return mBetaInfo.Username
        End Get
    End Property

    Public ReadOnly Property GetBetaKey() As String

        Get
            Return mBetaInfo.BetaKey
        End Get
    End Property

    Public ReadOnly Property WasClosed() As Boolean

        Get
            Return mClosed
        End Get
    End Property

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

End Class
