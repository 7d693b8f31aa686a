' Wraps the BASS audio library as shared helpers: start-up and shutdown of the output device,
' extension checks against fixed audio, video and karaoke lists, an open-file filter and extension
' list built from loaded plug-ins, and error reporting. InitBass fills the plug-in table and
' device latency that the filter, extension and latency members later read. FileFilter and
' SupportedFileExtensions build their text once and cache it for every later read. ThrowBassError
' turns the last BASS error code into text and raises it as an exception or shows it in a message
' box, depending on a shared flag.
Imports Un4seen.Bass

Namespace BassLib

Public Class BassLibrary

    ''' <summary>
    ''' Lowercase extensions with leading dots, separated by single spaces; the Is...File checks
    ''' split this text and match whole entries only.
    ''' </summary>
    Private Shared _AudioFormats As String = ".mp3 .ogg .wav .mp2 .mp1 .aiff .m2a .mpa .m1a .swa .aif .mp3pro .mod .mo3 .s3m .xm .it .mtm .umx .mdz .s3z .itz .xmz .aac .mp4 .m4a .m4b .flac .ofr .ofs .ape .apl .spx .m4a .aac .mp4 .ac3 .mpc .mpp .mp+ .midi .mid .rmi .kar .tta .wv .wma"
    ''' <summary>
    ''' The karaoke extensions are listed here too, so IsVideoFile also returns True for ".cdg",
    ''' ".zip" and ".kgz".
    ''' </summary>
    Private Shared _VideoFormats As String = ".cdg .zip .kgz .mov .cda .mpg .mpeg .flv .avi .asf .wmv .vob .wm .dvr-ms .mpe .m1v"
    Private Shared _KaraokeFormats As String = ".cdg .zip .kgz"

    ''' <summary>
    ''' Stays Nothing until a successful InitBass stores the handles returned by
    ''' BASS_PluginLoadDirectory; the filter and extension builders read it.
    ''' </summary>
    Private Shared loadedPlugIns As Hashtable = Nothing
    ''' <summary>
    ''' Stays 0 until InitBass succeeds; each successful InitBass overwrites it with the device's
    ''' reported latency.
    ''' </summary>
    Private Shared _DeviceLatencyMs As Integer = 0
    ''' <summary>
    ''' False by default, so ThrowBassError shows a message box unless a caller sets this.
    ''' </summary>
    Private Shared _ThrowErrorsAsException As Boolean = False

#Region "Properties"

    <System.ComponentModel.Description("The delay (rounded up to the nearest millisecond) for playback of HSTREAM/HMUSIC channels to start and be heard.")> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Browsable(True)> _
Public Shared Property DeviceLatencyMs() As Integer
        Get
            Return _DeviceLatencyMs
        End Get
        Set(ByVal value As Integer)
            _DeviceLatencyMs = value
        End Set
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("Decides whether errors are thrown as exceptions or messageboxes")> _
Public Shared Property ThrowErrorsAsException() As Boolean
        Get
            Return _ThrowErrorsAsException
        End Get
        Set(ByVal value As Boolean)
            _ThrowErrorsAsException = value
        End Set
    End Property

    ''' <summary>
    ''' This default also marks the filter as not yet built, because FileFilter compares against
    ''' this exact text.
    ''' </summary>
    Private Shared _FileFilter As String = "All Files (*.*)|*.*" ' sensible default

    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Description("Returns a file filter which can be used in a standard OpenFileDialog.")> _
    <System.ComponentModel.Browsable(True)> _
    Public Shared ReadOnly Property FileFilter() As String
        Get
            ' lazy loading, only do it when needed
            If _FileFilter = "All Files (*.*)|*.*" Then
                ' FixFileFilter always appends "|All Files (*.*)|*.*", so the built filter is
                ' longer than the default and never matches it again; the filter is built only
                ' once.
                _FileFilter = FixFileFilter(Un4seen.Bass.Utils.BASSAddOnGetSupportedFileFilter(loadedPlugIns, "All Supported Files", True))
            End If

            Return _FileFilter
        End Get
    End Property

    ''' <summary>
    ''' An empty string means not yet computed.
    ''' </summary>
    Private Shared _SupportedFileExtensions As String = "" ' sensible default

    <System.ComponentModel.Description("Returns a file filter which can be used in a standard OpenFileDialog.")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    Public Shared ReadOnly Property SupportedFileExtensions() As String
        Get
            ' lazy loading, only do it when needed
            If _SupportedFileExtensions = "" Then
                ' Like FileFilter, read this only after InitBass; the cached list is extended with
                ' the karaoke and video extensions handled outside BASS.
                _SupportedFileExtensions = Un4seen.Bass.Utils.BASSAddOnGetSupportedFileExtensions(loadedPlugIns)
                ' The leading space keeps ".cdg" apart from the last extension returned by the
                ' add-on helper.
                _SupportedFileExtensions &= " .cdg .kgz .wmv .dvr-ms"
            End If

            Return _SupportedFileExtensions
        End Get
    End Property

#End Region

    Public Shared Function IsVideoFile(ByVal filename As String) As Boolean
        ' GetExtension keeps the dot, so "Clip.AVI" becomes ".avi". A name without an extension
        ' gives "", which matches no entry, so the result is False. A Nothing filename gives
        ' Nothing here, and ToLowerInvariant then throws.
        Dim extension As String = System.IO.Path.GetExtension(filename).ToLowerInvariant
        ' The list is split into entries, so only a whole extension matches.
        If Array.IndexOf(_VideoFormats.Split(" "c), extension) > -1 Then Return True
        Return False
    End Function

    Public Shared Function IsAudioFile(ByVal filename As String) As Boolean
        Dim extension As String = System.IO.Path.GetExtension(filename).ToLowerInvariant
        ' For example, "song.Mp3" gives ".mp3", which is an entry, so the result is True;
        ' "song.mp" matches no entry and gives False.
        If Array.IndexOf(_AudioFormats.Split(" "c), extension) > -1 Then Return True
        Return False
    End Function

    Public Shared Function IsKaraokeFile(ByVal filename As String) As Boolean
        Dim extension As String = System.IO.Path.GetExtension(filename).ToLowerInvariant
        ' Only the extension is checked, so any ".zip" file counts as karaoke whatever it
        ' contains.
        If Array.IndexOf(_KaraokeFormats.Split(" "c), extension) > -1 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The default device of -1 and the default rate of 44100 Hz are passed straight to BASS_Init.
    ''' If BASS_Init fails, nothing else runs and no error is reported: the latency stays as it was
    ''' and no plug-ins are loaded. A caller can call ThrowBassError afterwards to report the
    ''' failure code.
    ''' </summary>
    Public Shared Sub InitBass(ByVal myHandle As System.IntPtr, ByVal applicationFolder As String, Optional ByVal device As Integer = -1, Optional ByVal freq As Integer = 44100)
        BassNet.Registration("registered.user@mail.example", "YOUR-REGISTRATION-KEY")

        ' BASS_DEVICE_LATENCY asks BASS to measure the device latency, which BASS_GetInfo later
        ' returns in info.latency.
        If (Bass.BASS_Init(device, freq, BASSInit.BASS_DEVICE_DEFAULT Or BASSInit.BASS_DEVICE_LATENCY, myHandle, Nothing)) Then
            Bass.BASS_Start()
            ' get information about the device and store the DSound latency value (return the recommended minimum HMUSIC/HSTREAM buffer length)
            Dim info As BASS_INFO = New BASS_INFO()
            Bass.BASS_GetInfo(info)
            _DeviceLatencyMs = info.latency
            ' load the native libraries with the extended file format support
            Bass.LoadMe(applicationFolder)
            ' Plug-ins load only after the native library is in place; the returned table feeds
            ' FileFilter and SupportedFileExtensions.
            loadedPlugIns = Bass.BASS_PluginLoadDirectory(applicationFolder)
        End If
    End Sub

    ''' <summary>
    ''' Undoes InitBass in reverse order: stops output, frees the device, then releases the native
    ''' library.
    ''' </summary>
    Public Shared Sub TerminateBass()
        Bass.BASS_Stop()
        Bass.BASS_Free()
        Bass.FreeMe()
    End Sub

#Region "MessageBox & Exceptions"

    ''' <summary>
    ''' Codes not listed here return "", so an unknown error produces an exception or message box
    ''' with empty text.
    ''' </summary>
    Private Shared Function BASS_GetErrorDescription(ByRef errorCode As Integer) As String
        Select Case (errorCode)
            Case BASSError.BASS_OK
                Return "All is OK"
            Case BASSError.BASS_ERROR_MEM
                Return "Memory error"
            Case BASSError.BASS_ERROR_FILEOPEN
                Return "Can't open the file"
            Case BASSError.BASS_ERROR_DRIVER
                Return "Can't find a free/valid driver"
            Case BASSError.BASS_ERROR_BUFLOST
                Return "The sample buffer was lost"
            Case BASSError.BASS_ERROR_HANDLE
                Return "Invalid handle"
            Case BASSError.BASS_ERROR_FORMAT
                Return "Unsupported sample format"
            Case BASSError.BASS_ERROR_POSITION
                Return "Invalid playback position"
            Case BASSError.BASS_ERROR_INIT
                Return "BASS_Init has not been successfully called"
            Case BASSError.BASS_ERROR_START
                Return "BASS_Start has not been successfully called"

            ' CD specific
            Case BASSError.BASS_ERROR_NOCD
                Return "No CD in drive"
            Case BASSError.BASS_ERROR_CDTRACK
                Return "Invalid track number"

                ' other
            Case BASSError.BASS_ERROR_ALREADY
                Return "Already initialized/paused/whatever"
            Case BASSError.BASS_ERROR_NOPAUSE
                Return "Not paused"
            Case BASSError.BASS_ERROR_NOTAUDIO
                Return "Not an audio track"
            Case BASSError.BASS_ERROR_NOCHAN
                Return "Can't get a free channel"
            Case BASSError.BASS_ERROR_ILLTYPE
                Return "An illegal type was specified"
            Case BASSError.BASS_ERROR_ILLPARAM
                Return "An illegal parameter was specified"
            Case BASSError.BASS_ERROR_NO3D
                Return "No 3D support"
            Case BASSError.BASS_ERROR_NOEAX
                Return "No EAX support"
            Case BASSError.BASS_ERROR_DEVICE
                Return "Illegal device number"
            Case BASSError.BASS_ERROR_NOPLAY
                Return "Not playing"
            Case BASSError.BASS_ERROR_FREQ
                Return "Illegal sample rate"
            Case BASSError.BASS_ERROR_NOTFILE
                Return "The stream is not a file stream"
            Case BASSError.BASS_ERROR_NOHW
                Return "No hardware voices available"
            Case BASSError.BASS_ERROR_EMPTY
                Return "The MOD music has no sequence data"
            Case BASSError.BASS_ERROR_NONET
                Return "No internet connection could be opened"
            Case BASSError.BASS_ERROR_CREATE
                Return "Couldn't create the file"
            Case BASSError.BASS_ERROR_NOFX
                Return "Effects are not available"
            Case BASSError.BASS_ERROR_PLAYING
                Return "The channel is playing"
            Case BASSError.BASS_ERROR_NOTAVAIL
                Return "Requested data is not available"
            Case BASSError.BASS_ERROR_DECODE
                Return "The channel is a 'decoding channel'"
            Case BASSError.BASS_ERROR_DX
                Return "A sufficient DirectX version is not installed"
            Case BASSError.BASS_ERROR_TIMEOUT
                Return "Connection timeout"
            Case BASSError.BASS_ERROR_FILEFORM
                Return "Unsupported file format"
            Case BASSError.BASS_ERROR_SPEAKER
                Return "Unavailable speaker"
            Case BASSError.BASS_ERROR_VERSION
                Return "Invalid BASS version (used by add-ons)"
            Case BASSError.BASS_ERROR_CODEC
                Return "Codec is not available/supported"
            Case BASSError.BASS_ERROR_UNKNOWN
                Return "Some mystery error"
            Case BASSError.BASS_ERROR_FX_NODECODE
                Return "BassFx: Not a decoding channel"
            Case BASSError.BASS_ERROR_FX_BPMINUSE
                Return "BassFx: BPM detection is in use"

                ' BASS_WMA specific
            Case BASSError.BASS_ERROR_WMA_LICENSE
                Return "BassWma: the file is protected"
            Case BASSError.BASS_ERROR_WMA_WM9
                Return "BassWma: WM9 is required"
            Case BASSError.BASS_ERROR_WMA_DENIED
                Return "BassWma: Access denied (user/pass is invalid)"
            Case BASSError.BASS_ERROR_WMA_CODEC
                Return "BassWma: No appropriate codec is installed"
            Case BASSError.BASS_ERROR_WMA_INDIVIDUAL
                Return "BassWma: Individualization is needed"

            Case BASSError.BASS_ERROR_ENCODE_ACM_CANCEL
                Return "BassEnc: ACM codec selection cancelled"

            Case BASSError.BASS_ERROR_ENCODE_NOT_AUTHORIZED
                Return "BassEnc: Access denied (invalid password)"

            Case BASSError.BASS_ERROR_VST_NOINPUTS
                Return "BassVst: The given effect has no inputs and is probably a VST instrument and no effect"
            Case BASSError.BASS_ERROR_VST_NOOUTPUTS
                Return "BassVst:  The given effect has no outputs"
            Case BASSError.BASS_ERROR_VST_NORT
                Return "BassVst: The given effect does not support realtime processing"
            Case Else
                Return ""
        End Select
    End Function

    Private Shared Sub ThrowBassErrorException()
        ' BASS keeps the code of the most recent failed call. BASS_OK means the last call
        ' succeeded, so neither this method nor the message-box one does anything after a
        ' successful call.
        Dim errorCode As Integer = Bass.BASS_ErrorGetCode
        If errorCode <> BASSError.BASS_OK Then
            Throw New Exception(BASS_GetErrorDescription(errorCode))
        End If
    End Sub

    Private Shared Sub ThrowBassErrorMessageBox()
        Dim errorCode As Integer = Bass.BASS_ErrorGetCode
        If errorCode <> BASSError.BASS_OK Then
            ' Uses the application's title as the caption. DefaultDesktopOnly shows the box on the
            ' default desktop without an owner window.
            MessageBox.Show(BASS_GetErrorDescription(errorCode), My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)
        End If
    End Sub

    ''' <summary>
    ''' Reports only the error left by the most recent BASS call, so it should run immediately after
    ''' the call that failed.
    ''' </summary>
    Public Shared Sub ThrowBassError()
        If _ThrowErrorsAsException Then
            ThrowBassErrorException()
        Else
            ThrowBassErrorMessageBox()
        End If
    End Sub

    ''' <summary>
    ''' For example, "All Supported Files|*.mp3;*.wav|…" becomes "All Supported
    ''' Files|*.cdg;*.zip;*.kgz;*.mp3;*.wav|…". The first Replace finds its text only because
    ''' FileFilter passes the description "All Supported Files".
    ''' </summary>
    Private Shared Function FixFileFilter(ByVal filter As String) As String
        Dim f As String = filter
        f = f.Replace("All Supported Files|", "All Supported Files|*.cdg;*.zip;*.kgz;")
        ' Relabels the WMA entry so its description also covers the video files it opens.
        f = f.Replace("Windows Media Audio (", "Windows Media Audio/Video (")
        ' Filter text alternates description|pattern, so each added pair starts with "|" to join
        ' the existing list.
        f &= "|Karaoke Files (*.cdg;*.zip;*.kgz)|*.cdg;*.zip;*.kgz"
        ' Added last, so "All Files" is the final choice in the dialog's list.
        f &= "|All Files (*.*)|*.*"
        Return f
    End Function

#End Region

End Class

End Namespace
