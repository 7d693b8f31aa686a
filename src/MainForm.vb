''' <summary>
''' Plays the chosen audio file as a BASS stream, or shows the VideoWindow for a file that
''' BassLibrary counts as video. Loading the form initializes BASS with the window handle and the
''' program folder, and closing the form terminates it. OpenFile keeps at most one stream in _Stream
''' and frees the previous one first, and the Play, Pause and Stop buttons all act on that one
''' handle.
''' </summary>
Public Class MainForm
    ' The BASS stream of the audio file that was opened last, 0 when there is none.
    Private _Stream As Integer = 0

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BassLibrary.InitBass(Me.Handle, My.Application.Info.DirectoryPath)
        ' InitBass does not throw by itself, so any init error is raised here.
        BassLibrary.ThrowBassError()
    End Sub

    Private Sub Form_FormClosing(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        BassLibrary.TerminateBass()
    End Sub

    Private Sub EjectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EjectButton.Click
        Me.OpenFileDialog.Filter = BassLibrary.FileFilter
        If Me.OpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
            OpenFile(Me.OpenFileDialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Video and karaoke files go to the VideoWindow; any other file is played as a BASS stream.
    ''' </summary>
    Public Sub OpenFile(ByVal fileName As String)
        If _Stream <> 0 AndAlso Not Bass.BASS_StreamFree(_Stream) Then BassLibrary.ThrowBassError()
        ' Reset before branching, so a video file or a failed create leaves 0 rather than a freed
        ' handle.
        _Stream = 0

        If BassLibrary.IsVideoFile(fileName) Then
            My.Forms.VideoWindow.Show()
        Else
            _Stream = Bass.BASS_StreamCreateFile(fileName)
            If _Stream = 0 OrElse Not Bass.BASS_ChannelPlay(_Stream) Then BassLibrary.ThrowBassError()
        End If
    End Sub

    Private Sub PlayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayButton.Click
        ' With no stream open, handle 0 fails and the error surfaces here.
        If Not Bass.BASS_ChannelPlay(_Stream) Then BassLibrary.ThrowBassError()
    End Sub

    Private Sub PauseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PauseButton.Click
        If Not Bass.BASS_ChannelPause(_Stream) Then BassLibrary.ThrowBassError()
    End Sub

    Private Sub StopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopButton.Click
        If Not Bass.BASS_ChannelStop(_Stream) Then BassLibrary.ThrowBassError()
    End Sub
End Class
