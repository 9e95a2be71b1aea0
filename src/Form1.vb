Public Class Form1

    ' Dialog1 reads and writes these through Form1's default instance.
    Public myDlg1Fn As String
    Public myDlg1Ln As String
    Public myDlg1Key As String
    ' Nothing sets this to True: the program holds no key check.
    Public ProgramIsRegistered As Boolean

    Private Player As Audio
    Private BookFile As String
    ' A byte position on the tempo channel, as PlayMusic and SkipTo take it.
    Private BookMark As Long
    Private LastStatus As Integer

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Player = New Audio()
        Timer1.Start()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Player.StopMusic()
        Player.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then OpenBook(OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Stops what plays, starts the book over and shows its tags; a file with no tag shows its name alone.
    ''' </summary>
    Friend Sub OpenBook(ByVal path As String)
        Dim errorFound As Boolean
        Player.StopMusic()
        BookFile = path
        BookMark = 0
        LastStatus = 0
        Dim tag As New ID3V1Tag(path, errorFound)
        If errorFound Then
            Label1.Text = System.IO.Path.GetFileName(path)
        Else
            Label1.Text = "Title: " & tag.title & vbNewLine & "Artist: " & tag.artist & vbNewLine & "Album: " & tag.album & vbNewLine & _
                "Year: " & tag.year & vbNewLine & "Track: " & tag.track & vbNewLine & "Genre: " & tag.content & vbNewLine & _
                "Comment: " & tag.comment
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' While paused this resumes. Tempo and pitch go to the new channel.
        Player.PlayMusic(BookFile, BookMark, False)
        Player.Tempo(TrackBar3.Value)
        Player.Pitch(TrackBar4.Value)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Player.PauseMusic()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Once stopped the channel is freed, so only a playing or paused book gives a bookmark.
        If Player.MusicStatus() = 0 Then Exit Sub
        BookMark = Player.GetPlaybackPositionLong()
        Player.StopMusic()
        LastStatus = 0
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dialog1.ShowDialog()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim status As Integer = Player.MusicStatus()
        ' Only the end of the track takes the status to 0 by itself: the book then starts over.
        If status = 0 And LastStatus <> 0 Then BookMark = 0
        LastStatus = status
        Label2.Text = Choose(status + 1, "Stopped", "Playing", "Paused")
        Dim position As Double = Player.GetPlaybackPosition()
        Dim length As Double = Player.GetTrackLengthSeconds()
        Label3.Text = Player.SecondsToTime(position) & " / " & Player.GetTrackLength()
        TrackBar1.Value = If(length > 0, position / length * 100, 0)
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        Player.SkipToPercent(TrackBar1.Value)
    End Sub

    Private Sub TrackBar2_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar2.Scroll
        Player.Volume(TrackBar2.Value)
    End Sub

    Private Sub TrackBar3_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar3.Scroll
        Player.Tempo(TrackBar3.Value)
    End Sub

    Private Sub TrackBar4_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar4.Scroll
        Player.Pitch(TrackBar4.Value)
    End Sub
End Class
