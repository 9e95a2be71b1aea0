''' <summary>
''' Checks how ID3V1Tag fills its fields and its error flag. ID3v2.3 text frames at the front of the
''' file fill the fields, UTF-16 text included. A file cut off 100 bytes inside its last frame keeps
''' that frame's first 100 characters, because the 201-byte body (encoding byte plus 200 characters)
''' keeps only its encoding byte and 100 characters. A block at the end gives Latin-1 text such as
''' "Clássicos", the track from its track byte, and an empty year when the year is not a number. A
''' missing file, or a file with no tag of either kind, sets the error flag.
''' </summary>
Public Class ID3V1TagTests

    <Fact>
    Public Sub ReadsID3v23FramesInFrontOfTheAudio()
        Dim path As String = Mp3File.Write(10, Mp3File.Id3v23("TIT2", 0, Mp3File.Latin1("Emma"), "TPE1", 1, Mp3File.Utf16("Austen"),
            "TALB", 0, Mp3File.Latin1("Novels"), "TYER", 0, Mp3File.Latin1("1815"), "TRCK", 0, Mp3File.Latin1("3"), "TCON", 0, Mp3File.Latin1("Fiction")))
        Dim errorFound As Boolean
        Dim tag As New ID3V1Tag(path, errorFound)
        Assert.False(errorFound)
        Assert.Equal({"Emma", "Austen", "Novels", "1815", "3", "Fiction", ""}, {tag.title, tag.artist, tag.album, tag.year, tag.track, tag.content, tag.comment})
        ' A file cut off inside its last frame keeps the text up to the cut.
        Dim whole As Byte() = Mp3File.Id3v23("TCOM", 0, Mp3File.Latin1(New String("c"c, 250)), "TEXT", 0, Mp3File.Latin1(New String("x"c, 250)),
            "TOLY", 0, Mp3File.Latin1(New String("y"c, 250)), "TPE2", 0, Mp3File.Latin1(New String("z"c, 250)), "TIT2", 0, Mp3File.Latin1(New String("t"c, 200)))
        Dim cut As New ID3V1Tag(Mp3File.Write(0, whole.Take(whole.Length - 100).ToArray()), errorFound)
        Assert.False(errorFound)
        Assert.Equal(New String("t"c, 100), cut.title)
    End Sub

    <Fact>
    Public Sub ReadsTheBlockAtTheEndTakingTheTrackFromItsLastByteAndDroppingAYearThatIsNoNumber()
        Dim path As String = Mp3File.Write(10, back:=Mp3File.Id3v1("Moby Dick", "Melville", "Clássicos", "18x1", "Chapter one", 7))
        Dim errorFound As Boolean
        Dim tag As New ID3V1Tag(path, errorFound)
        Assert.False(errorFound)
        Assert.Equal({"Moby Dick", "Melville", "Clássicos", "", "Chapter one", "7"}, {tag.title, tag.artist, tag.album, tag.year, tag.comment, tag.track})
    End Sub

    <Fact>
    Public Sub AMissingOrUntaggedFileIsAnError()
        Dim errorFound As Boolean
        Dim missing As New ID3V1Tag(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "no-such-book.mp3"), errorFound)
        Assert.True(errorFound)
        missing.Dispose()
        errorFound = False
        Dim untagged As New ID3V1Tag(Mp3File.Write(10), errorFound)
        Assert.True(errorFound)
    End Sub
End Class
