Imports System.Reflection
Imports Un4seen.Bass

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new window for each test, so each test has its own player.
    ''' </summary>
    Private ReadOnly Window As New Form1()

    Public Sub New()
        ' Showing the form runs Form1_Load, which makes the player and starts Timer1; without it
        ' Player is Nothing.
        Window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing raises FormClosing, which stops and frees the player.
        Window.Close()
    End Sub

    Private Function Player() As Audio
        ' Player is a private field, so it is read by reflection.
        Return GetType(Form1).GetField("Player", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window)
    End Function

    ''' <summary>Handles window messages for the given time, so that the timer ticks.</summary>
    Private Shared Sub Pump(ByVal milliseconds As Integer)
        ' Timer1 only ticks while window messages are handled, so Pump runs the message loop with
        ' short sleeps until the time is up.
        Dim until As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        While DateTime.Now < until
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub OpenShowsTheTagsOrTheFileNameAlone()
        Window.OpenBook(Mp3File.Write(10, back:=Mp3File.Id3v1("Moby Dick", "Melville", "Classics", "1851", "Chapter one", 7)))
        ' Line breaks are turned into bars so the whole label compares as one string.
        Assert.Equal("Title: Moby Dick|Artist: Melville|Album: Classics|Year: 1851|Track: 7|Genre: |Comment: Chapter one", Window.Label1.Text.Replace(vbNewLine, "|"))
        Dim untagged As String = Mp3File.Write(10)
        Window.OpenBook(untagged)
        Assert.Equal(System.IO.Path.GetFileName(untagged), Window.Label1.Text)
    End Sub

    <Fact>
    Public Sub PlayPauseStopAndPlayAgainFromTheBookmarkKeepingTempoAndPitch()
        Window.OpenBook(Mp3File.Write(150))
        ' Set before Play: Button2 hands both values to the new channel. At tempo -50 the position
        ' runs at half speed, so 1.2 s of pumping gives about 0.6 s, some 15% of 3.92 s.
        Window.TrackBar3.Value = -50
        Window.TrackBar4.Value = 7
        Window.Button2.PerformClick()
        Pump(1200)
        Assert.Equal("Playing", Window.Label2.Text)
        Assert.Matches("^00:00 / 00:04$", Window.Label3.Text)
        Assert.InRange(Window.TrackBar1.Value, 5, 20)
        Window.Button3.PerformClick()
        Pump(600)
        Assert.Equal("Paused", Window.Label2.Text)
        Dim held As Double = Player().GetPlaybackPosition()
        ' Stopping from pause still saves the bookmark, and Play must resume within 0.2 s of it.
        Window.Button4.PerformClick()
        Pump(600)
        Assert.Equal("Stopped", Window.Label2.Text)
        Window.Button2.PerformClick()
        Assert.InRange(Player().GetPlaybackPosition(), held, held + 0.2)
        Assert.Equal(-50.0F, AudioTests.Attribute(Player(), BASSAttribute.BASS_ATTRIB_TEMPO))
        Assert.Equal(7.0F, AudioTests.Attribute(Player(), BASSAttribute.BASS_ATTRIB_TEMPO_PITCH))
    End Sub

    <Fact>
    Public Sub AtTheEndOfTheTrackItStopsAndTheBookStartsOver()
        ' 40 frames last about 1.04 s. After 0.4 s a stop and play resume from the bookmark, then
        ' the track runs out during the 3 s pump.
        Window.OpenBook(Mp3File.Write(40))
        Window.Button2.PerformClick()
        Pump(400)
        Window.Button4.PerformClick()
        Window.Button2.PerformClick()
        Dim resumedAt As Double = Player().GetPlaybackPosition()
        Assert.True(resumedAt > 0.3)
        Pump(3000)
        Assert.Equal("Stopped", Window.Label2.Text)
        ' The timer saw the status fall to 0 by itself and reset the bookmark, so Play starts near
        ' zero.
        Window.Button2.PerformClick()
        Assert.True(Player().GetPlaybackPosition() < 0.2)
    End Sub

    <Fact>
    Public Sub ClosingStopsPlayback()
        Window.OpenBook(Mp3File.Write(150))
        Window.Button2.PerformClick()
        ' The player is taken before closing, so its status can still be read afterwards.
        Dim playing As Audio = Player()
        Window.Close()
        Assert.Equal(0, playing.MusicStatus())
    End Sub
End Class
