' BASS's state is shared by every test, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class BassLibraryTests

    Public Sub New()
        BassLibrary.ThrowErrorsAsException = True
        ' Each test starts with the device released, as the program does.
        BassLibrary.TerminateBass()
    End Sub

    <Fact>
    Public Sub FileFilterPutsKaraokeFirstAndEndsWithKaraokeAndAllFiles()
        BassLibrary.InitBass(IntPtr.Zero, AppDomain.CurrentDomain.BaseDirectory)
        Assert.Equal("All Supported Files|*.cdg;*.zip;*.kgz;*.mp3;*.mp2;*.mp1;*.ogg;*.wav;*.aif" &
                     "|BASS built-in (*.mp3;*.mp2;*.mp1;*.ogg;*.wav;*.aif)|*.mp3;*.mp2;*.mp1;*.ogg;*.wav;*.aif" &
                     "|Karaoke Files (*.cdg;*.zip;*.kgz)|*.cdg;*.zip;*.kgz|All Files (*.*)|*.*", BassLibrary.FileFilter)
    End Sub

    <Fact>
    Public Sub InitBassReadsTheLatencyFromTheDevice()
        BassLibrary.DeviceLatencyMs = 5
        BassLibrary.InitBass(IntPtr.Zero, AppDomain.CurrentDomain.BaseDirectory, freq:=44100)
        ' The stand-in device's buffer of 2048 frames at 44100 Hz lasts 46.4 ms.
        Assert.Equal(47, BassLibrary.DeviceLatencyMs)
    End Sub

    <Fact>
    Public Sub AFailedInitIsReportedOnlyByThrowBassError()
        BassLibrary.DeviceLatencyMs = 5
        BassLibrary.InitBass(IntPtr.Zero, AppDomain.CurrentDomain.BaseDirectory, device:=7)
        Assert.Equal(5, BassLibrary.DeviceLatencyMs)
        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() BassLibrary.ThrowBassError())
        Assert.Equal("Illegal device number", ex.Message)

        BassLibrary.InitBass(IntPtr.Zero, AppDomain.CurrentDomain.BaseDirectory)
        BassLibrary.ThrowBassError()
    End Sub

    <Fact>
    Public Sub SupportedFileExtensionsAddKaraokeAndVideoToTheBuiltInOnes()
        Assert.Equal(".mp3 .mp2 .mp1 .ogg .wav .aif .cdg .kgz .wmv .dvr-ms", BassLibrary.SupportedFileExtensions)
    End Sub

    <Fact>
    Public Sub KaraokeFilesCountAsVideoAndAudioFilesDoNot()
        Assert.True(BassLibrary.IsKaraokeFile("song.CDG"))
        Assert.True(BassLibrary.IsVideoFile("song.CDG"))
        Assert.False(BassLibrary.IsKaraokeFile("clip.avi"))
        Assert.True(BassLibrary.IsVideoFile("clip.avi"))
        Assert.True(BassLibrary.IsAudioFile("track.mp3"))
        Assert.False(BassLibrary.IsVideoFile("track.mp3"))
        ' Only a whole listed extension counts: none, or a part of one, is no kind of file.
        Assert.False(BassLibrary.IsVideoFile("tone") OrElse BassLibrary.IsAudioFile("tone") OrElse BassLibrary.IsKaraokeFile("tone"))
        Assert.False(BassLibrary.IsVideoFile("tone.mp") OrElse BassLibrary.IsAudioFile("tone.mp") OrElse BassLibrary.IsKaraokeFile("song.cd"))
    End Sub

End Class
