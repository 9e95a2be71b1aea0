' Stand-in for Un4seen Bass.Net, with the native BASS and BASS_FX behind it: it makes no sound.
' Streams are measured for real with NLayer, a channel's position runs on the wall clock at its
' tempo, and tags are read from the channel's file. Only the members that the program and its
' tests call.
Imports System.Collections.Concurrent
Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Threading

Namespace Un4seen.Bass

    <Flags()> Public Enum BASSFlag
        BASS_STREAM_DECODE = 1
        BASS_STREAM_AUTOFREE = 2
        BASS_FX_FREESOURCE = 4
    End Enum

    Public Enum BASSMode
        BASS_POS_BYTES = 0
    End Enum

    Public Enum BASSAttribute
        BASS_ATTRIB_TEMPO
        BASS_ATTRIB_TEMPO_PITCH
    End Enum

    Public NotInheritable Class BassNet
        ''' <summary>The wrapper's own registration: nothing is kept.</summary>
        Public Shared Sub Registration(ByVal email As String, ByVal registrationKey As String)
        End Sub
    End Class

    Friend Class Channel
        Public File As String
        Public Flags As BASSFlag
        Public Rate As Integer
        Public Chans As Integer
        Public Length As Long
        Public Source As Integer
        Public Tempo As Single
        Public Pitch As Single
        Public Position As Long ' at the last start, pause, seek or tempo change
        Public ReadOnly Clock As New Stopwatch()

        Public Function BytesPerSecond() As Double
            Return Rate * Chans * 2
        End Function

        Public Function CurrentPosition() As Long
            Dim played As Double = Clock.Elapsed.TotalSeconds * BytesPerSecond() * (1 + Tempo / 100)
            Return Math.Min(Length, Position + CLng(played))
        End Function

        ''' <summary>Folds the time played into Position, so the clock counts from now.</summary>
        Public Sub Fold()
            Position = CurrentPosition()
            If Clock.IsRunning Then Clock.Restart() Else Clock.Reset()
        End Sub
    End Class

    Public NotInheritable Class Bass
        Private Shared ReadOnly Channels As New ConcurrentDictionary(Of Integer, Channel)
        Private Shared LastHandle As Integer
        Private Shared OutputVolume As Single = 1

        Friend Shared Function Find(ByVal handle As Integer) As Channel
            Dim chan As Channel = Nothing
            Channels.TryGetValue(handle, chan)
            Return chan
        End Function

        Friend Shared Function Add(ByVal chan As Channel) As Integer
            Dim handle As Integer = Interlocked.Increment(LastHandle)
            Channels(handle) = chan
            Return handle
        End Function

        ''' <summary>The output device is not rebuilt: there is nothing to set up.</summary>
        Public Shared Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As Integer, ByVal win As IntPtr) As Boolean
            Return True
        End Function

        ''' <summary>No plug-ins are loaded here.</summary>
        Public Shared Function BASS_PluginLoad(ByVal file As String) As Integer
            Return 0
        End Function

        ''' <summary>0 when the file is missing or holds no MPEG audio; else a new handle.</summary>
        Public Shared Function BASS_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Dim chan As New Channel With {.File = file, .Flags = flags}
            Try
                Using mpeg As New NLayer.MpegFile(file)
                    chan.Rate = mpeg.SampleRate
                    chan.Chans = mpeg.Channels
                    chan.Length = mpeg.Length \ 2 ' NLayer counts 32-bit float samples
                End Using
            Catch ex As Exception
                Return 0
            End Try
            If chan.Length <= 0 Then Return 0
            Return Add(chan)
        End Function

        Public Shared Function BASS_ChannelPlay(ByVal handle As Integer, ByVal restart As Boolean) As Boolean
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return False
            If restart Then chan.Position = 0 : chan.Clock.Reset()
            chan.Clock.Start()
            Return True
        End Function

        Public Shared Function BASS_ChannelPause(ByVal handle As Integer) As Boolean
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return False
            chan.Clock.Stop()
            chan.Fold()
            Return True
        End Function

        Public Shared Function BASS_ChannelStop(ByVal handle As Integer) As Boolean
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return False
            BASS_ChannelPause(handle)
            If (chan.Flags And BASSFlag.BASS_STREAM_AUTOFREE) <> 0 Then BASS_StreamFree(handle)
            Return True
        End Function

        ''' <summary>-1 for an unknown or freed handle.</summary>
        Public Shared Function BASS_ChannelGetPosition(ByVal handle As Integer, ByVal mode As BASSMode) As Long
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return -1
            Return chan.CurrentPosition()
        End Function

        Public Shared Function BASS_ChannelSetPosition(ByVal handle As Integer, ByVal pos As Long, ByVal mode As BASSMode) As Boolean
            Dim chan As Channel = Find(handle)
            If chan Is Nothing OrElse pos < 0 OrElse pos > chan.Length Then Return False
            chan.Fold()
            chan.Position = pos
            Return True
        End Function

        Public Shared Function BASS_ChannelGetLength(ByVal handle As Integer, ByVal mode As BASSMode) As Long
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return -1
            Return chan.Length
        End Function

        Public Shared Function BASS_ChannelBytes2Seconds(ByVal handle As Integer, ByVal pos As Long) As Double
            Dim chan As Channel = Find(handle)
            If chan Is Nothing OrElse pos < 0 Then Return -1
            Return pos / chan.BytesPerSecond()
        End Function

        Public Shared Function BASS_ChannelSeconds2Bytes(ByVal handle As Integer, ByVal pos As Double) As Long
            Dim chan As Channel = Find(handle)
            If chan Is Nothing OrElse pos < 0 Then Return -1
            Return CLng(Math.Floor(pos * chan.Rate)) * chan.Chans * 2
        End Function

        ''' <summary>Drops the handle, and with BASS_FX_FREESOURCE the source it was made over.</summary>
        Public Shared Function BASS_StreamFree(ByVal handle As Integer) As Boolean
            Dim chan As Channel = Nothing
            If Not Channels.TryRemove(handle, chan) Then Return False
            If chan.Source <> 0 Then BASS_StreamFree(chan.Source)
            Return True
        End Function

        Public Shared Function BASS_SampleFree(ByVal handle As Integer) As Boolean
            Return BASS_StreamFree(handle)
        End Function

        ''' <summary>The output volume, 0 to 1.</summary>
        Public Shared Function BASS_SetVolume(ByVal volume As Single) As Boolean
            If volume < 0 OrElse volume > 1 Then Return False
            OutputVolume = volume
            Return True
        End Function

        Public Shared Function BASS_GetVolume() As Single
            Return OutputVolume
        End Function

        ''' <summary>The tempo (percent change) sets the clock's rate from now on; the pitch is kept.</summary>
        Public Shared Function BASS_ChannelSetAttribute(ByVal handle As Integer, ByVal attrib As BASSAttribute, ByVal value As Single) As Boolean
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return False
            If attrib = BASSAttribute.BASS_ATTRIB_TEMPO Then
                chan.Fold()
                chan.Tempo = value
            Else
                chan.Pitch = value
            End If
            Return True
        End Function

        Public Shared Function BASS_ChannelGetAttribute(ByVal handle As Integer, ByVal attrib As BASSAttribute, ByRef value As Single) As Boolean
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return False
            value = If(attrib = BASSAttribute.BASS_ATTRIB_TEMPO, chan.Tempo, chan.Pitch)
            Return True
        End Function

        ''' <summary>Title, artist, album, year and comment from the 128-byte block that closes the
        ''' channel's file; Nothing when the file has none.</summary>
        Public Shared Function BASS_ChannelGetTagsID3V1(ByVal handle As Integer) As String()
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return Nothing
            Dim block As String
            Using reader As New BinaryReader(System.IO.File.OpenRead(chan.File))
                If reader.BaseStream.Length < 128 Then Return Nothing
                reader.BaseStream.Seek(-128, SeekOrigin.End)
                block = Encoding.GetEncoding(28591).GetString(reader.ReadBytes(128))
            End Using
            If Not block.StartsWith("TAG") Then Return Nothing
            Dim trim As Char() = {ChrW(0), " "c}
            Return New String() {block.Substring(3, 30).Trim(trim), block.Substring(33, 30).Trim(trim),
                block.Substring(63, 30).Trim(trim), block.Substring(93, 4).Trim(trim), block.Substring(97, 30).Trim(trim)}
        End Function

        ''' <summary>One "FRAMEID=value" string per text frame of an ID3v2.3 or 2.4 tag at the start of
        ''' the channel's file; Nothing when there is no such tag.</summary>
        Public Shared Function BASS_ChannelGetTagsID3V2(ByVal handle As Integer) As String()
            Dim chan As Channel = Find(handle)
            If chan Is Nothing Then Return Nothing
            Dim data As Byte()
            Using reader As New BinaryReader(System.IO.File.OpenRead(chan.File))
                data = reader.ReadBytes(10)
                If data.Length < 10 OrElse Encoding.ASCII.GetString(data, 0, 3) <> "ID3" OrElse data(3) < 3 OrElse data(3) > 4 Then Return Nothing
                data = data.Concat(reader.ReadBytes(SyncSafe(data, 6))).ToArray()
            End Using
            Dim tags As New List(Of String)
            Dim pos As Integer = 10
            While pos + 10 <= data.Length AndAlso data(pos) <> 0
                Dim id As String = Encoding.ASCII.GetString(data, pos, 4)
                Dim size As Integer = If(data(3) = 4, SyncSafe(data, pos + 4), (CInt(data(pos + 4)) << 24) Or (CInt(data(pos + 5)) << 16) Or (CInt(data(pos + 6)) << 8) Or data(pos + 7))
                pos += 10
                If size < 1 OrElse pos + size > data.Length Then Exit While
                If id.StartsWith("T") Then tags.Add(id & "=" & DecodeText(data, pos, size))
                pos += size
            End While
            Return tags.ToArray()
        End Function

        Private Shared Function SyncSafe(ByVal data As Byte(), ByVal at As Integer) As Integer
            Return (CInt(data(at)) << 21) Or (CInt(data(at + 1)) << 14) Or (CInt(data(at + 2)) << 7) Or data(at + 3)
        End Function

        ''' <summary>A text frame's body: its encoding byte, then the text.</summary>
        Private Shared Function DecodeText(ByVal data As Byte(), ByVal at As Integer, ByVal size As Integer) As String
            Dim text As String
            Select Case data(at)
                Case 0 : text = Encoding.GetEncoding(28591).GetString(data, at + 1, size - 1)
                Case 1 : text = If(size > 2 AndAlso data(at + 1) = &HFE, Encoding.BigEndianUnicode, Encoding.Unicode).GetString(data, at + 3, Math.Max(0, size - 3))
                Case 2 : text = Encoding.BigEndianUnicode.GetString(data, at + 1, size - 1)
                Case Else : text = Encoding.UTF8.GetString(data, at + 1, size - 1)
            End Select
            Return text.TrimEnd(ChrW(0))
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Fx
    Public NotInheritable Class BassFx
        ''' <summary>A new channel over the source, of the same format and length; with
        ''' BASS_FX_FREESOURCE, freeing it frees the source too. 0 for an unknown source.</summary>
        Public Shared Function BASS_FX_TempoCreate(ByVal channel As Integer, ByVal flags As BASSFlag) As Integer
            Dim source As Channel = Bass.Find(channel)
            If source Is Nothing Then Return 0
            Dim tempo As New Channel With {.File = source.File, .Rate = source.Rate, .Chans = source.Chans, .Length = source.Length}
            If (flags And BASSFlag.BASS_FX_FREESOURCE) <> 0 Then tempo.Source = channel
            Return Bass.Add(tempo)
        End Function
    End Class
End Namespace
