' Plays one audio file at a time through the BASS library with a BASS_FX tempo channel, so speed
' and pitch can be changed during playback, and reads title, artist and album tags from MP3 files.
' PlayMusic opens the file as a decoding stream, wraps it in the tempo channel, optionally seeks
' to a saved byte position and starts a background thread that watches playback. When that thread
' ends, it frees both streams and sets the state back to stopped. An integer state (0 stopped, 1
' playing, 2 paused) is shared by the control and query methods, and most of them act only while a
' track is loaded. StopMusic signals the watcher through a flag and waits for it, while the Read*
' tag methods open their own short-lived stream, separate from the playing track.
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Fx
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO

Public Class Audio
    Implements IDisposable
    ''' <summary>
    ''' Set by StopMusic and read by the watcher thread after each sleep; PlayMusic clears it before
    ''' a new thread starts.
    ''' </summary>
    Private booAbortMusic As Boolean
    ''' <summary>
    ''' Watcher sleep interval in milliseconds; values under 500 switch MusicThread to a mode that
    ''' ignores the track end and waits only for StopMusic.
    ''' </summary>
    Private ThreadTimeDelay As Integer = 900
    Private Filename As String
    ''' <summary>
    ''' Playback state: 0 stopped, 1 playing, 2 paused. PlayMusic sets 1, PauseMusic toggles between
    ''' 1 and 2, and MusicThread resets it to 0 after freeing the streams.
    ''' </summary>
    Private IsPlaying As Integer
    Dim t As Thread
    ''' <summary>
    ''' Handle of the tempo channel; playback, seek, position and attribute calls go to this handle,
    ''' not to the source stream.
    ''' </summary>
    Dim TempoChannel As Long = 0
    Dim intLength As Long 'length of track (TempoChannel) in bytes
    Dim intLengthTime As Double 'length of track in seconds.
    Dim stream As IntPtr
    Dim TitleStream As IntPtr
    Dim ArtistStream As IntPtr
    Dim AlbumStream As IntPtr
    Const BASS_POS_BYTE As UInteger = &H0UI
    Dim dSounds As New Dictionary(Of Integer, IntPtr)
    ''' <summary>
    ''' Byte offset taken from PlayMusic's BookMark and applied once, right after playback starts.
    ''' </summary>
    Dim StartingPosition As Long = 0
    Public Declare Function BASS_FX_TempoCreate Lib "bass_fx.dll" (ByVal chan As Long, ByVal flags As Long) As Long
    Friend Function SecondsToTime(ByVal dSeconds As Double) As String
        ' A value of -1 is shown as one second. DateAdd adds the seconds to midnight and mm:ss
        ' drops the hours, so 125 gives 02:05 and 3725 also gives 02:05.
        If dSeconds = -1 Then dSeconds = 1
        Return Format(DateAdd("s", dSeconds, "00:00"), "mm:ss")
    End Function
    Public Sub New()
        Dim pluginDir As String = Application.StartupPath + "\bass_fx.dll"
        BassNet.Registration("user@example.com", "YOUR_REGISTRATION_KEY")
        ' -1 selects the default output device, opened at 44100 Hz.
        Bass.BASS_Init(-1, 44100, 0, IntPtr.Zero)
        Bass.BASS_PluginLoad(pluginDir)

    End Sub
    ''' <summary>
    ''' When stopped, this loads and starts the file; when paused, it resumes. When already playing,
    ''' it only stores the file name and clears the abort flag. BookMark is a byte position, and
    ''' ShortTimer selects the watcher mode.
    ''' </summary>
    Public Sub PlayMusic(ByVal file As String, ByVal BookMark As Long, ByVal ShortTimer As Boolean)
        Filename = file
        booAbortMusic = False
        If IsPlaying = 0 Then
            StartingPosition = BookMark
            ' The source must be a decoding stream so the tempo channel can pull samples from it;
            ' FREESOURCE makes freeing the tempo channel also free this stream.
            stream = Bass.BASS_StreamCreateFile(Filename, 0, 0, BASSFlag.BASS_STREAM_DECODE)
            If (stream <> IntPtr.Zero) Then
                TempoChannel = BassFx.BASS_FX_TempoCreate(stream, BASSFlag.BASS_FX_FREESOURCE)
                Bass.BASS_ChannelPlay(TempoChannel, False)
                intLength = Bass.BASS_ChannelGetLength(TempoChannel, BASSMode.BASS_POS_BYTES)
                intLengthTime = Bass.BASS_ChannelBytes2Seconds(TempoChannel, intLength)
                ' Must be set before the seek, because SkipTo does nothing unless the state is 1
                ' or 2.
                IsPlaying = 1
                If StartingPosition > 0 Then
                    SkipTo(StartingPosition)
                End If
            End If
            ' 36 ms is below MusicThread's 500 ms threshold, so the watcher then runs until
            ' StopMusic instead of ending at the track end.
            If ShortTimer = True Then
                ThreadTimeDelay = 36
            Else
                ThreadTimeDelay = 900
            End If
            ' A new watcher starts on each call made while stopped; as a background thread it does
            ' not keep the process alive.
            t = New Thread(AddressOf MusicThread)
            t.Name = "BookReader"
            t.IsBackground = True
            t.Start()
        ElseIf IsPlaying = 2 Then
            PauseMusic()
        End If
    End Sub
    ''' <summary>
    ''' Waits up to one second for the watcher, which checks the flag after each sleep of at most
    ''' 900 ms. Before any PlayMusic call t is Nothing, reading IsAlive throws, and the method
    ''' returns without waiting.
    ''' </summary>
    Public Sub StopMusic()
        Dim TIsAlive As Boolean = False
        booAbortMusic = True
        Try
            TIsAlive = t.IsAlive
        Catch ex As Exception
            Return
        End Try
        If TIsAlive Then t.Join(1000)
    End Sub
    Private Sub MusicThread()
        ' In short mode only the abort flag ends the loop, so a finished track stays loaded with
        ' state 1 until StopMusic.
        If ThreadTimeDelay < 500 Then
            Do Until booAbortMusic = True
                Thread.Sleep(ThreadTimeDelay)
            Loop
        Else
            Dim pos As Long = Bass.BASS_ChannelGetPosition(TempoChannel, BASSMode.BASS_POS_BYTES)
            Dim dSecondPosition As Double = Bass.BASS_ChannelBytes2Seconds(TempoChannel, pos)
            ' Long mode also ends when the position reaches the length stored by PlayMusic or when
            ' the converted position is negative, as BASS gives on error.
            Do Until booAbortMusic = True Or dSecondPosition >= intLengthTime Or dSecondPosition < 0 'intlengthtime is the sec at the end of the track.
                Thread.Sleep(ThreadTimeDelay)
                pos = Bass.BASS_ChannelGetPosition(TempoChannel, BASSMode.BASS_POS_BYTES)
                dSecondPosition = Bass.BASS_ChannelBytes2Seconds(TempoChannel, pos)
            Loop
        End If
        ' IsPlaying returns to 0 only after the handles are released, and only then will PlayMusic
        ' load a new file.
        Bass.BASS_StreamFree(TempoChannel)
        Bass.BASS_ChannelStop(TempoChannel)
        Bass.BASS_StreamFree(stream)
        Bass.BASS_ChannelStop(stream)
        IsPlaying = 0
    End Sub
    ''' <summary>
    ''' BASS_SetVolume takes the global output level as 0 to 1, so 50 becomes 0.5; the / operator
    ''' yields a Double, so nothing is truncated.
    ''' </summary>
    Public Sub Volume(ByVal Percentage As Integer) 'Value is 0 to 100.
        Bass.BASS_SetVolume(Percentage / 100)
    End Sub
    ''' <summary>
    ''' Pitch and tempo are set on the current tempo channel only; PlayMusic creates a new channel
    ''' for each track, so they do not carry over.
    ''' </summary>
    Public Sub Pitch(ByVal Semitones As Single)
        Bass.BASS_ChannelSetAttribute(TempoChannel, BASSAttribute.BASS_ATTRIB_TEMPO_PITCH, Semitones)
    End Sub
    Public Sub Tempo(ByVal tempo As Single)
        Bass.BASS_ChannelSetAttribute(TempoChannel, BASSAttribute.BASS_ATTRIB_TEMPO, tempo)
    End Sub
    ''' <summary>
    ''' Toggles between playing and paused; when stopped it does nothing.
    ''' </summary>
    Public Sub PauseMusic()
        If IsPlaying = 1 Then
            Bass.BASS_ChannelPause(TempoChannel)
            IsPlaying = 2
        ElseIf IsPlaying = 0 Then
            Return
        ElseIf IsPlaying = 2 Then
            Bass.BASS_ChannelPlay(TempoChannel, False)
            IsPlaying = 1
        End If
    End Sub
    ''' <summary>
    ''' Seconds from the start of the track, or 0 when nothing is loaded.
    ''' </summary>
    Public Function GetPlaybackPosition() As Double
        Dim pos As Long
        GetPlaybackPosition = 0
        If IsPlaying = 1 Or IsPlaying = 2 Then
            pos = Bass.BASS_ChannelGetPosition(TempoChannel, BASSMode.BASS_POS_BYTES)
            GetPlaybackPosition = Bass.BASS_ChannelBytes2Seconds(TempoChannel, pos)
        End If
    End Function
    ''' <summary>
    ''' Returns an Object holding an mm:ss string. Assigning the seconds to an Integer rounds them,
    ''' so 185.6 s becomes 186 and shows as 03:06.
    ''' </summary>
    Public Function GetTrackLength()
        If IsPlaying = 1 Or IsPlaying = 2 Then
            Dim val2 As Integer
            val2 = Bass.BASS_ChannelBytes2Seconds(TempoChannel, Bass.BASS_ChannelGetLength(TempoChannel, BASSMode.BASS_POS_BYTES))
            Return SecondsToTime(val2)
        Else
            Return "00:00"
        End If
    End Function
    ''' <summary>
    ''' Reads the length again from the channel instead of using the value stored by PlayMusic;
    ''' gives 0 when nothing is loaded.
    ''' </summary>
    Public Function GetTrackLengthSeconds() As Double
        If IsPlaying = 1 Or IsPlaying = 2 Then
            Return Bass.BASS_ChannelBytes2Seconds(TempoChannel, Bass.BASS_ChannelGetLength(TempoChannel, BASSMode.BASS_POS_BYTES))
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' The argument is a byte offset, not a time; the seek is ignored unless a track is loaded.
    ''' </summary>
    Public Sub SkipTo(ByVal time As Long)
        If IsPlaying = 1 Or IsPlaying = 2 Then
            Bass.BASS_ChannelSetPosition(TempoChannel, time, BASSMode.BASS_POS_BYTES)
        End If
    End Sub
    Public Sub SkipToSeconds(ByVal time As Double)
        'if time is being submitted in seconds.
        If IsPlaying = 1 Or IsPlaying = 2 Then

            ' Converts seconds to a byte offset using the channel's own sample format before
            ' seeking.
            Bass.BASS_ChannelSetPosition(TempoChannel, Bass.BASS_ChannelSeconds2Bytes(TempoChannel, time), BASSMode.BASS_POS_BYTES)
        End If
    End Sub
    Public Sub SkipToPercent(ByVal Percent As Integer)
        If IsPlaying = 1 Or IsPlaying = 2 Then
            Dim dbllenS As Double = GetTrackLengthSeconds()
            ' For a 300 s track, 25 percent gives 300 / 100 * 25 = 75 s, which SkipToSeconds turns
            ' into bytes.
            Dim dblmove As Double = dbllenS / 100 * Percent
            SkipToSeconds(dblmove)
        End If
    End Sub
    ''' <summary>
    ''' Raw byte position with no state check; it uses the same units as PlayMusic's BookMark, so it
    ''' can be saved and passed back to resume.
    ''' </summary>
    Public Function GetPlaybackPositionLong() As Long
        Return Bass.BASS_ChannelGetPosition(TempoChannel, BASSMode.BASS_POS_BYTES)
    End Function
    ''' <summary>
    ''' Returns the state value 0, 1 or 2 as an Object.
    ''' </summary>
    Public Function MusicStatus()
        Return IsPlaying
    End Function
    ''' <summary>
    ''' Frees each sample handle held in dSounds; the playback streams are released by MusicThread,
    ''' not here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each iterSound As KeyValuePair(Of Integer, IntPtr) In dSounds
            Bass.BASS_SampleFree(iterSound.Value)
        Next
    End Sub
    ''' <summary>
    ''' Opens a separate auto-freeing stream, so tags can be read without touching the playing
    ''' track. Extensions other than .MP3 skip the Select and return the empty initial value.
    ''' </summary>
    Public Function ReadTagArtist(ByVal Filename As String)
        ArtistStream = Bass.BASS_StreamCreateFile(Filename, 0, 0, BASSFlag.BASS_STREAM_AUTOFREE)
        Bass.BASS_ChannelPause(ArtistStream)
        Dim audiotag As String()
        Dim strTrackArtist As String = ""
        Dim mp3tag As String
        Dim isAudio = System.IO.Path.GetExtension(Filename)
        Select Case isAudio.ToUpper
            Case ".MP3"
                audiotag = Bass.BASS_ChannelGetTagsID3V1(ArtistStream)
                ' ID3v1 fields are read by position: 0 is the title, 1 the artist and 2 the album.
                ' A file without the tag gives Nothing.
                If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                    strTrackArtist = audiotag(1)
                Else
                    audiotag = Bass.BASS_ChannelGetTagsID3V2(ArtistStream)
                    If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                        For Each mp3tag In audiotag
                            ' The length check ensures text follows the frame name and equals sign
                            ' before Substring takes it.
                            If mp3tag.Length > 5 AndAlso mp3tag.Substring(0, 5) = "TPE1=" Then
                                strTrackArtist = mp3tag.Substring(Len("TPE1="))
                                ' Exit Select jumps past the early return below, so an artist that
                                ' was found reaches the final return.
                                Exit Select
                            End If
                        Next
                    End If
                    ' Reached when the ID3v1 tag is missing or short and no TPE1 frame matched.
                    Bass.BASS_ChannelStop(ArtistStream)
                    Return ""
                End If
        End Select
        Bass.BASS_ChannelStop(ArtistStream)
        Return strTrackArtist
    End Function
    ''' <summary>
    ''' Same flow as ReadTagArtist, but takes the title, with the TIT2 frame as the ID3v2 fallback.
    ''' </summary>
    Public Function ReadTagTitle(ByVal Filename As String)
        TitleStream = Bass.BASS_StreamCreateFile(Filename, 0, 0, BASSFlag.BASS_STREAM_AUTOFREE)
        Bass.BASS_ChannelPause(TitleStream)
        Dim audiotag As String()
        Dim strTrackTitle As String = ""
        Dim mp3tag As String
        Dim isAudio = System.IO.Path.GetExtension(Filename)

        Select Case isAudio.ToUpper
            Case ".MP3"
                audiotag = Bass.BASS_ChannelGetTagsID3V1(TitleStream)
                If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                    strTrackTitle = audiotag(0)
                Else
                    audiotag = Bass.BASS_ChannelGetTagsID3V2(TitleStream)
                    If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                        For Each mp3tag In audiotag
                            If mp3tag.Length > 5 AndAlso mp3tag.Substring(0, 5) = "TIT2=" Then
                                strTrackTitle = mp3tag.Substring(Len("TIT2="))
                                Exit Select
                            End If
                        Next
                    End If
                    Bass.BASS_ChannelStop(TitleStream)
                    Return ""
                End If
        End Select
        Bass.BASS_ChannelStop(TitleStream)
        Return strTrackTitle
    End Function
    ''' <summary>
    ''' Same flow as ReadTagArtist, but takes the album, with the TALB frame as the ID3v2 fallback.
    ''' </summary>
    Public Function ReadTagAlbum(ByVal Filename As String)
        AlbumStream = Bass.BASS_StreamCreateFile(Filename, 0, 0, BASSFlag.BASS_STREAM_AUTOFREE)
        Bass.BASS_ChannelPause(AlbumStream)
        Dim audiotag As String()
        Dim strTrackAlbum As String = ""
        Dim mp3tag As String
        Dim isAudio = System.IO.Path.GetExtension(Filename)
        Select Case isAudio.ToUpper
            Case ".MP3"
                audiotag = Bass.BASS_ChannelGetTagsID3V1(AlbumStream)
                If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                    strTrackAlbum = audiotag(2)
                Else
                    audiotag = Bass.BASS_ChannelGetTagsID3V2(AlbumStream)
                    If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                        For Each mp3tag In audiotag
                            If mp3tag.Length > 5 AndAlso mp3tag.Substring(0, 5) = "TALB=" Then
                                strTrackAlbum = mp3tag.Substring(Len("TALB="))
                                Exit Select
                            End If
                        Next
                    End If
                    Bass.BASS_ChannelStop(AlbumStream)
                    Return ""
                End If
        End Select
        Bass.BASS_ChannelStop(AlbumStream)
        Return strTrackAlbum
    End Function
    ''' <summary>
    ''' Reads tags from the loaded tempo channel instead of reopening the file. The extension check
    ''' uses the name stored by the last PlayMusic call, and any state other than 1 or 2 gives an
    ''' empty string.
    ''' </summary>
    Public Function TrackTitle()
        Dim audiotag As String()
        Dim mp3tag As String
        Dim isAudio = System.IO.Path.GetExtension(Filename)
        If IsPlaying = 1 Or IsPlaying = 2 Then
            Select Case isAudio.ToUpper
                Case ".MP3"
                    audiotag = Bass.BASS_ChannelGetTagsID3V1(TempoChannel)
                    If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                        Return audiotag(0)
                    Else
                        audiotag = Bass.BASS_ChannelGetTagsID3V2(TempoChannel)
                        If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                            For Each mp3tag In audiotag
                                If mp3tag.Length > 5 AndAlso mp3tag.Substring(0, 5) = "TIT2=" Then
                                    Return mp3tag.Substring(Len("TIT2="))
                                End If
                            Next
                        End If
                        Return ""
                    End If
            End Select
            Return ""
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Same flow as TrackTitle for the artist, with the TPE1 frame as the ID3v2 fallback.
    ''' </summary>
    Public Function TrackArtist()
        Dim audiotag As String()
        Dim mp3tag As String
        Dim isAudio = System.IO.Path.GetExtension(Filename)
        If IsPlaying = 1 Or IsPlaying = 2 Then
            Select Case isAudio.ToUpper
                Case ".MP3"
                    audiotag = Bass.BASS_ChannelGetTagsID3V1(TempoChannel)
                    If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                        Return audiotag(1)
                    Else
                        audiotag = Bass.BASS_ChannelGetTagsID3V2(TempoChannel)
                        If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                            For Each mp3tag In audiotag
                                If mp3tag.Length > 5 AndAlso mp3tag.Substring(0, 5) = "TPE1=" Then
                                    Return mp3tag.Substring(Len("TPE1="))
                                End If
                            Next
                        End If
                        Return ""
                    End If
            End Select
            Return ""
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Same flow as TrackTitle for the album, with the TALB frame as the ID3v2 fallback.
    ''' </summary>
    Public Function TrackAlbum()
        Dim audiotag As String()
        Dim mp3tag As String
        Dim isAudio = System.IO.Path.GetExtension(Filename)
        If IsPlaying = 1 Or IsPlaying = 2 Then
            Select Case isAudio.ToUpper
                Case ".MP3"
                    audiotag = Bass.BASS_ChannelGetTagsID3V1(TempoChannel)
                    If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                        Return audiotag(2)
                    Else
                        audiotag = Bass.BASS_ChannelGetTagsID3V2(TempoChannel)
                        If audiotag IsNot Nothing AndAlso audiotag.Count > 1 Then
                            For Each mp3tag In audiotag
                                If mp3tag.Length > 5 AndAlso mp3tag.Substring(0, 5) = "TALB=" Then
                                    Return mp3tag.Substring(Len("TALB="))
                                End If
                            Next
                        End If
                        Return ""
                    End If
            End Select
            Return ""
        End If
        Return ""
    End Function

End Class
