' Stand-in for the BASS audio library and its .NET wrapper (namespace Un4seen.Bass), which no
' package registry serves. It holds only the members that BassVideoNet calls, written from those
' calls. No sound reaches a device: it keeps the state of one imaginary device and its streams,
' tells files apart by their first bytes, and records the error code of each call as BASS does.

Namespace Un4seen.Bass

    Public Enum BASSError
        BASS_OK = 0
        BASS_ERROR_MEM
        BASS_ERROR_FILEOPEN
        BASS_ERROR_DRIVER
        BASS_ERROR_BUFLOST
        BASS_ERROR_HANDLE
        BASS_ERROR_FORMAT
        BASS_ERROR_POSITION
        BASS_ERROR_INIT
        BASS_ERROR_START
        BASS_ERROR_NOCD
        BASS_ERROR_CDTRACK
        BASS_ERROR_ALREADY
        BASS_ERROR_NOPAUSE
        BASS_ERROR_NOTAUDIO
        BASS_ERROR_NOCHAN
        BASS_ERROR_ILLTYPE
        BASS_ERROR_ILLPARAM
        BASS_ERROR_NO3D
        BASS_ERROR_NOEAX
        BASS_ERROR_DEVICE
        BASS_ERROR_NOPLAY
        BASS_ERROR_FREQ
        BASS_ERROR_NOTFILE
        BASS_ERROR_NOHW
        BASS_ERROR_EMPTY
        BASS_ERROR_NONET
        BASS_ERROR_CREATE
        BASS_ERROR_NOFX
        BASS_ERROR_PLAYING
        BASS_ERROR_NOTAVAIL
        BASS_ERROR_DECODE
        BASS_ERROR_DX
        BASS_ERROR_TIMEOUT
        BASS_ERROR_FILEFORM
        BASS_ERROR_SPEAKER
        BASS_ERROR_VERSION
        BASS_ERROR_CODEC
        BASS_ERROR_UNKNOWN
        BASS_ERROR_FX_NODECODE
        BASS_ERROR_FX_BPMINUSE
        BASS_ERROR_WMA_LICENSE
        BASS_ERROR_WMA_WM9
        BASS_ERROR_WMA_DENIED
        BASS_ERROR_WMA_CODEC
        BASS_ERROR_WMA_INDIVIDUAL
        BASS_ERROR_ENCODE_ACM_CANCEL
        BASS_ERROR_ENCODE_NOT_AUTHORIZED
        BASS_ERROR_VST_NOINPUTS
        BASS_ERROR_VST_NOOUTPUTS
        BASS_ERROR_VST_NORT
    End Enum

    <Flags()> _
    Public Enum BASSInit
        BASS_DEVICE_DEFAULT = 1
        BASS_DEVICE_LATENCY = 2
    End Enum

    Public Class BASS_INFO
        ''' <summary>Milliseconds before played sound is heard; 0 unless measured at init.</summary>
        Public latency As Integer
    End Class

    Public NotInheritable Class BassNet
        ''' <summary>The stand-in accepts no key: the program stays unregistered.</summary>
        Public Shared Sub Registration(ByVal email As String, ByVal registrationKey As String)
        End Sub
    End Class

    Public NotInheritable Class Bass
        ' The stand-in device's buffer length, in sample frames.
        Private Const DeviceBufferLength As Integer = 2048

        Private Shared _LastError As BASSError = BASSError.BASS_OK
        Private Shared _Initialized As Boolean = False
        Private Shared _Latency As Integer = 0
        ' The handle of each stream that is not freed, and whether it is playing.
        Private Shared _Streams As New Dictionary(Of Integer, Boolean)
        Private Shared _LastHandle As Integer = 0

        Private Shared Function Result(ByVal code As BASSError) As Boolean
            _LastError = code
            Return code = BASSError.BASS_OK
        End Function

        Public Shared Function BASS_ErrorGetCode() As BASSError
            Return _LastError
        End Function

        ''' <summary>Device -1 is the default, 0 is no sound, 1 is the stand-in's one device.</summary>
        Public Shared Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As BASSInit, ByVal win As IntPtr, ByVal clsid As Object) As Boolean
            If device < -1 OrElse device > 1 Then Return Result(BASSError.BASS_ERROR_DEVICE)
            If _Initialized Then Return Result(BASSError.BASS_ERROR_ALREADY)
            _Initialized = True
            _Latency = 0
            If (flags And BASSInit.BASS_DEVICE_LATENCY) <> 0 Then
                _Latency = CInt(Math.Ceiling(DeviceBufferLength * 1000.0 / freq))
            End If
            Return Result(BASSError.BASS_OK)
        End Function

        Public Shared Function BASS_Start() As Boolean
            Return Result(If(_Initialized, BASSError.BASS_OK, BASSError.BASS_ERROR_INIT))
        End Function

        Public Shared Function BASS_Stop() As Boolean
            Return Result(If(_Initialized, BASSError.BASS_OK, BASSError.BASS_ERROR_INIT))
        End Function

        Public Shared Function BASS_GetInfo(ByVal info As BASS_INFO) As Boolean
            If Not _Initialized Then Return Result(BASSError.BASS_ERROR_INIT)
            info.latency = _Latency
            Return Result(BASSError.BASS_OK)
        End Function

        ''' <summary>Releases the device and every stream, so that init can run again.</summary>
        Public Shared Function BASS_Free() As Boolean
            If Not _Initialized Then Return Result(BASSError.BASS_ERROR_INIT)
            _Initialized = False
            _Streams.Clear()
            Return Result(BASSError.BASS_OK)
        End Function

        ' There is no native library to load or unload.
        Public Shared Function LoadMe(ByVal folder As String) As Boolean
            Return Result(BASSError.BASS_OK)
        End Function

        Public Shared Function FreeMe() As Boolean
            Return Result(BASSError.BASS_OK)
        End Function

        ''' <summary>No native plug-in can be loaded, so the answer is Nothing, as for a folder that holds none.</summary>
        Public Shared Function BASS_PluginLoadDirectory(ByVal folder As String) As Hashtable
            Result(BASSError.BASS_OK)
            Return Nothing
        End Function

        ''' <summary>Answers a new stream's handle, or 0 when the file can't be opened or is no built-in format.</summary>
        Public Shared Function BASS_StreamCreateFile(ByVal file As String) As Integer
            If Not _Initialized Then
                Result(BASSError.BASS_ERROR_INIT)
                Return 0
            End If
            Dim head(11) As Byte
            Try
                Using stream As System.IO.FileStream = System.IO.File.OpenRead(file)
                    stream.Read(head, 0, head.Length)
                End Using
            Catch ex As Exception
                Result(BASSError.BASS_ERROR_FILEOPEN)
                Return 0
            End Try
            If Not IsBuiltInFormat(head) Then
                Result(BASSError.BASS_ERROR_FILEFORM)
                Return 0
            End If
            _LastHandle += 1
            _Streams(_LastHandle) = False
            Result(BASSError.BASS_OK)
            Return _LastHandle
        End Function

        ' WAV, AIFF, OGG, and MP3/MP2/MP1 with an ID3 tag or starting on an MPEG frame's 11 sync bits.
        Private Shared Function IsBuiltInFormat(ByVal head As Byte()) As Boolean
            Dim text As String = System.Text.Encoding.ASCII.GetString(head)
            If text.Substring(0, 4) = "RIFF" AndAlso text.Substring(8, 4) = "WAVE" Then Return True
            If text.Substring(0, 4) = "FORM" AndAlso text.Substring(8, 4) = "AIFF" Then Return True
            If text.Substring(0, 4) = "OggS" OrElse text.Substring(0, 3) = "ID3" Then Return True
            Return head(0) = &HFF AndAlso (head(1) And &HE0) = &HE0
        End Function

        Public Shared Function BASS_ChannelPlay(ByVal handle As Integer) As Boolean
            Return SetPlaying(handle, True)
        End Function

        Public Shared Function BASS_ChannelPause(ByVal handle As Integer) As Boolean
            If _Streams.ContainsKey(handle) AndAlso Not _Streams(handle) Then Return Result(BASSError.BASS_ERROR_NOPLAY)
            Return SetPlaying(handle, False)
        End Function

        Public Shared Function BASS_ChannelStop(ByVal handle As Integer) As Boolean
            Return SetPlaying(handle, False)
        End Function

        Public Shared Function BASS_StreamFree(ByVal handle As Integer) As Boolean
            Return Result(If(_Streams.Remove(handle), BASSError.BASS_OK, BASSError.BASS_ERROR_HANDLE))
        End Function

        Private Shared Function SetPlaying(ByVal handle As Integer, ByVal playing As Boolean) As Boolean
            If Not _Streams.ContainsKey(handle) Then Return Result(BASSError.BASS_ERROR_HANDLE)
            _Streams(handle) = playing
            Return Result(BASSError.BASS_OK)
        End Function
    End Class

    Public NotInheritable Class Utils
        ' The formats that BASS reads without a plug-in (MP3, MP2, MP1, OGG, WAV, AIFF).
        Private Shared ReadOnly BuiltInExtensions As String() = {"mp3", "mp2", "mp1", "ogg", "wav", "aif"}

        ''' <summary>
        ''' "name|patterns|BASS built-in (patterns)|patterns". The stand-in loads no plug-in, so the
        ''' built-in formats are all that there is to list, whatever the arguments.
        ''' </summary>
        Public Shared Function BASSAddOnGetSupportedFileFilter(ByVal plugins As Hashtable, ByVal name As String, ByVal includeBuiltIn As Boolean) As String
            Dim patterns As String = "*." & String.Join(";*.", BuiltInExtensions)
            Return name & "|" & patterns & "|BASS built-in (" & patterns & ")|" & patterns
        End Function

        ''' <summary>The extensions of the same formats, as ".mp3 .mp2 ...".</summary>
        Public Shared Function BASSAddOnGetSupportedFileExtensions(ByVal plugins As Hashtable) As String
            Return "." & String.Join(" .", BuiltInExtensions)
        End Function
    End Class

End Namespace
