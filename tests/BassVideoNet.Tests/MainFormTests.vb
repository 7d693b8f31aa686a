''' <summary>
''' Drives MainForm and VideoWindow through their real controls, with BASS errors raised as
''' exceptions. The first test writes a small WAV, a text file named .mp3 and an empty .cdg into a
''' temporary folder. It then checks playback, the format error, the hand-off of karaoke files to
''' VideoWindow, and that closing the form releases BASS. The second test needs two displays and
''' checks where VideoWindow places itself.
''' </summary>
Public Class MainFormTests

    Public Sub New()
        BassLibrary.ThrowErrorsAsException = True
        ' Each test starts with the device released.
        BassLibrary.TerminateBass()
    End Sub

    Private Shared Sub Click(ByVal form As MainForm, ByVal text As String)
        ' Assumes the form's first control is its ToolStrip, and clicks the first item with that
        ' text.
        CType(form.Controls(0), ToolStrip).Items.Cast(Of ToolStripItem)().First(Function(item) item.Text = text).PerformClick()
    End Sub

    <Fact>
    Public Sub PlaysAudioSendsKaraokeToTheVideoWindowAndReleasesBassOnClose()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim wav As String = Path.Combine(folder, "tone.wav")
        Using writer As New BinaryWriter(File.Create(wav))
            ' A 44-byte PCM header: the RIFF size is 36 plus the 800 data bytes, and 8000 Hz mono
            ' 16-bit gives 16000 bytes per second.
            writer.Write("RIFF".ToCharArray()) : writer.Write(36 + 800) : writer.Write("WAVEfmt ".ToCharArray())
            writer.Write(16) : writer.Write(CShort(1)) : writer.Write(CShort(1)) : writer.Write(8000) : writer.Write(16000)
            writer.Write(CShort(2)) : writer.Write(CShort(16)) : writer.Write("data".ToCharArray()) : writer.Write(800)
            writer.Write(New Byte(799) {})
        End Using
        Dim notAudio As String = Path.Combine(folder, "notes.mp3")
        File.WriteAllText(notAudio, "not audio")
        Dim karaoke As String = Path.Combine(folder, "song.cdg")
        File.WriteAllText(karaoke, "")

        Dim form As New MainForm()
        form.Show()
        ' No file is open yet, so Play uses handle 0.
        Assert.Equal("Invalid handle", Assert.Throws(Of Exception)(Sub() Click(form, "Play")).Message)

        form.OpenFile(wav)
        Click(form, "Pause")
        Assert.Equal("Unsupported file format", Assert.Throws(Of Exception)(Sub() form.OpenFile(notAudio)).Message)

        form.OpenFile(karaoke)
        Dim video As Form = Application.OpenForms("VideoWindow")
        Assert.True(video.Visible)
        video.Close()

        form.Close()
        BassLibrary.InitBass(IntPtr.Zero, folder)
        BassLibrary.ThrowBassError()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub VideoWindowStandsCentredOnTheSecondDisplay()
        Assert.True(Screen.AllScreens.Length > 1, "run the tests with two displays, as the README does")
        Dim second As Screen = Screen.AllScreens(1)
        Using video As New VideoWindow()
            video.Show()
            Application.DoEvents()
            Assert.Equal(second.Bounds.Left + CInt(second.WorkingArea.Width / 2 - video.Width / 2), video.Left)
            Assert.Equal(second.Bounds.Top + CInt(second.WorkingArea.Height / 2 - video.Height / 2), video.Top)
        End Using
    End Sub

End Class
