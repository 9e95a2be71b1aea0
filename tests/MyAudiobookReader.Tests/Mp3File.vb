Imports System.IO
Imports System.Text

''' <summary>
''' Writes small MP3 files for the tests: silent MPEG-1 Layer III frames (44100 Hz, stereo, 1152
''' samples each), with tags in front or at the end.
''' </summary>
Module Mp3File
    Function Write(ByVal frames As Integer, Optional ByVal front As Byte() = Nothing, Optional ByVal back As Byte() = Nothing) As String
        Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mp3")
        Using file As New FileStream(path, FileMode.Create)
            If front IsNot Nothing Then file.Write(front, 0, front.Length)
            Dim frame(416) As Byte
            frame(0) = &HFF : frame(1) = &HFB : frame(2) = &H90
            For i As Integer = 1 To frames
                file.Write(frame, 0, frame.Length)
            Next
            If back IsNot Nothing Then file.Write(back, 0, back.Length)
        End Using
        Return path
    End Function

    ''' <summary>The 128-byte block at the end: a 28-byte comment, a zero, then the track byte.</summary>
    Function Id3v1(ByVal title As String, ByVal artist As String, ByVal album As String, ByVal year As String, ByVal comment As String, ByVal track As Byte) As Byte()
        Dim block(127) As Byte
        Latin1("TAG" & title).CopyTo(block, 0)
        Latin1(artist).CopyTo(block, 33)
        Latin1(album).CopyTo(block, 63)
        Latin1(year).CopyTo(block, 93)
        Latin1(comment).CopyTo(block, 97)
        block(126) = track
        Return block
    End Function

    ''' <summary>An ID3v2.3 tag of text frames; each body is the encoding byte, then the text's bytes.</summary>
    Function Id3v23(ParamArray ByVal frames() As Object) As Byte()
        Dim tag As New List(Of Byte)(Encoding.ASCII.GetBytes("ID3"))
        tag.AddRange({3, 0, 0, 0, 0, 0, 0})
        For i As Integer = 0 To frames.Length - 1 Step 3
            Dim body As New List(Of Byte)({CByte(frames(i + 1))})
            body.AddRange(CType(frames(i + 2), Byte()))
            tag.AddRange(Encoding.ASCII.GetBytes(CStr(frames(i))))
            tag.AddRange({0, 0, 0, CByte(body.Count), 0, 0})
            tag.AddRange(body)
        Next
        Dim size As Integer = tag.Count - 10
        tag(8) = CByte(size >> 7) : tag(9) = CByte(size And 127)
        Return tag.ToArray()
    End Function

    Function Latin1(ByVal text As String) As Byte()
        Return Encoding.GetEncoding(28591).GetBytes(text)
    End Function

    ''' <summary>UTF-16 little-endian text behind its byte order mark.</summary>
    Function Utf16(ByVal text As String) As Byte()
        Return Encoding.Unicode.GetPreamble().Concat(Encoding.Unicode.GetBytes(text)).ToArray()
    End Function
End Module
