Imports System.Reflection
Imports System.Threading
Imports Un4seen.Bass

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AudioTests
    Implements IDisposable

    ' 150 frames of 1152 samples at 44100 Hz: 3.92 s.
    Private ReadOnly Book As String = Mp3File.Write(150, back:=Mp3File.Id3v1("Moby Dick", "Melville", "Classics", "1851", "", 1))
    ''' <summary>
    ''' xUnit builds a new AudioTests for each test, so every test gets its own player and its own
    ''' book file; Dispose then stops and frees that player.
    ''' </summary>
    Private ReadOnly Player As New Audio()

    Public Sub Dispose() Implements IDisposable.Dispose
        Player.StopMusic()
        Player.Dispose()
    End Sub

    ''' <summary>
    ''' Reads a tempo or pitch attribute straight off the player's private TempoChannel field by
    ''' reflection, so a test can check what reached the channel itself; the assertion fails when
    ''' that handle is unknown or already freed.
    ''' </summary>
    Friend Shared Function Attribute(ByVal player As Audio, ByVal which As BASSAttribute) As Single
        Dim channel As Long = GetType(Audio).GetField("TempoChannel", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(player)
        Dim value As Single
        Assert.True(Bass.BASS_ChannelGetAttribute(channel, which, value))
        Return value
    End Function

    <Fact>
    Public Sub PlaysFromTheStartAndShowsTheLength()
        Player.PlayMusic(Book, 0, False)
        Thread.Sleep(500)
        Assert.Equal(1, Player.MusicStatus())
        ' 150 frames give 3.92 s, which shows as 00:04.
        Assert.Equal("00:04", Player.GetTrackLength())
        ' After 500 ms of wall-clock play the position should be near 0.5 s; the range leaves room
        ' for slow scheduling.
        Assert.InRange(Player.GetPlaybackPosition(), 0.3, 1.5)
    End Sub

    <Fact>
    Public Sub PauseHoldsThePositionAndPlayResumes()
        Player.PlayMusic(Book, 0, False)
        Thread.Sleep(300)
        Player.PauseMusic()
        Dim held As Double = Player.GetPlaybackPosition()
        Thread.Sleep(300)
        Assert.Equal(2, Player.MusicStatus())
        ' While paused the position does not move, so two reads 300 ms apart must match exactly.
        Assert.Equal(held, Player.GetPlaybackPosition())
        ' On a paused player this call is expected to resume rather than start at the given 0, so
        ' the position must pass held.
        Player.PlayMusic(Book, 0, False)
        Thread.Sleep(300)
        Assert.Equal(1, Player.MusicStatus())
        Assert.True(Player.GetPlaybackPosition() > held)
    End Sub

    <Fact>
    Public Sub PlayStartsAtTheBookmarkThatStopLeft()
        Player.PlayMusic(Book, 0, False)
        Thread.Sleep(600)
        Dim bookmark As Long = Player.GetPlaybackPositionLong()
        Player.StopMusic()
        Assert.Equal(0, Player.MusicStatus())
        Player.PlayMusic(Book, bookmark, False)
        ' The bookmark is a byte position. At 44100 Hz, stereo, 2 bytes a sample, one second is
        ' 176400 bytes, so 44100 bytes allows about 0.25 s of play after the restart.
        Assert.InRange(Player.GetPlaybackPositionLong(), bookmark, bookmark + 44100)
    End Sub

    <Fact>
    Public Sub SeeksToAShareOfTheTrack()
        Player.PlayMusic(Book, 0, False)
        Player.SkipToPercent(50)
        ' Half of 3.92 s is 1.96 s; the top of the range covers the time played after the seek.
        Assert.InRange(Player.GetPlaybackPosition(), 1.95, 2.3)
    End Sub

    <Fact>
    Public Sub VolumeIsAPercentOfTheOutput()
        Player.Volume(75)
        Assert.Equal(0.75F, Bass.BASS_GetVolume())
        ' The output volume is shared by every player, so it is put back before the next test.
        Player.Volume(100)
    End Sub

    <Fact>
    Public Sub TempoSpeedsThePosition()
        Dim faster As New Audio()
        Player.PlayMusic(Book, 0, False)
        faster.PlayMusic(Book, 0, False)
        ' Tempo 100 makes the position run at 1 + 100/100 = 2 times the normal rate, so the ratio
        ' should be near 2; faster starts a little later, hence the wide range.
        faster.Tempo(100)
        Thread.Sleep(800)
        Dim ratio As Double = faster.GetPlaybackPosition() / Player.GetPlaybackPosition()
        faster.StopMusic()
        Assert.InRange(ratio, 1.5, 2.5)
    End Sub

    <Fact>
    Public Sub PitchIsSetOnThePlayingChannel()
        Player.PlayMusic(Book, 0, False)
        Player.Pitch(-3)
        Assert.Equal(-3.0F, Attribute(Player, BASSAttribute.BASS_ATTRIB_TEMPO_PITCH))
    End Sub

    <Fact>
    Public Sub ReadsTagsFromTheID3v1BlockElseFromID3v2Frames()
        ' Frames in encodings 0 (Latin-1), 3 (UTF-8) and 1 (UTF-16 behind a byte order mark), with
        ' no block at the end.
        Dim framesOnly As String = Mp3File.Write(10, Mp3File.Id3v23("TIT2", 0, Mp3File.Latin1("Emma"), "TPE1", 3, Mp3File.Latin1("Austen"), "TALB", 1, Mp3File.Utf16("Novels")))
        Assert.Equal({"Moby Dick", "Melville", "Classics"}, {Player.ReadTagTitle(Book), Player.ReadTagArtist(Book), Player.ReadTagAlbum(Book)})
        Assert.Equal({"Emma", "Austen", "Novels"}, {Player.ReadTagTitle(framesOnly), Player.ReadTagArtist(framesOnly), Player.ReadTagAlbum(framesOnly)})
        ' The same bytes under a .wav name must give no title.
        Dim other As String = System.IO.Path.ChangeExtension(framesOnly, ".wav")
        System.IO.File.Copy(framesOnly, other)
        Assert.Equal("", Player.ReadTagTitle(other))
        ' An MP3 with neither kind of tag gives an empty title as well.
        Assert.Equal("", Player.ReadTagTitle(Mp3File.Write(10)))
    End Sub

    <Fact>
    Public Sub GivesThePlayingTracksTagsAndNoneWhenStopped()
        ' Nothing is playing yet, so there is no channel to take tags from.
        Assert.Equal("", Player.TrackTitle())
        Player.PlayMusic(Book, 0, False)
        Assert.Equal({"Moby Dick", "Melville", "Classics"}, {Player.TrackTitle(), Player.TrackArtist(), Player.TrackAlbum()})
        Dim framesOnly As New Audio()
        ' A second player, on a file whose tags exist only as ID3v2.3 frames.
        framesOnly.PlayMusic(Mp3File.Write(10, Mp3File.Id3v23("TIT2", 0, Mp3File.Latin1("Emma"), "TPE1", 0, Mp3File.Latin1("Austen"), "TALB", 0, Mp3File.Latin1("Novels"))), 0, False)
        Assert.Equal({"Emma", "Austen", "Novels"}, {framesOnly.TrackTitle(), framesOnly.TrackArtist(), framesOnly.TrackAlbum()})
    End Sub

    <Fact>
    Public Sub AMissingFileLeavesThePlayerStopped()
        ' The file does not exist, so no channel is made and both status and length stay at zero.
        Player.PlayMusic(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "no-such-book.mp3"), 0, False)
        Assert.Equal(0, Player.MusicStatus())
        Assert.Equal("00:00", Player.GetTrackLength())
    End Sub
End Class
