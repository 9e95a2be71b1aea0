' Reads song details from an audio file's tags. The constructor opens the file, scans its start
' for ID3v2.3 text frames, then reads the fixed 128-byte ID3v1 block at the end and fills the
' public string fields, preferring frame text over the block's fields. Frame text is gathered one
' char per byte and handed to myUnicodeDecoder, which picks an encoding from a leading byte order
' mark. Failures to open the file or to read the end block are reported through the ErrorFound
' argument. The constructor closes the reader and the stream, and Dispose disposes the stream
' again if it is still set.
Imports System
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Windows.Forms

Public Class ID3V1Tag
    Implements IDisposable
    ''' <summary>
    ''' Results of the constructor. Each one is empty when neither tag supplies it.
    ''' </summary>
    Public title As String
    Public artist As String
    Public album As String
    ''' <summary>
    ''' Comes only from the ID3v1 block, so it stays empty for a file that has only ID3v2 frames.
    ''' </summary>
    Public comment As String
    Public track As String
    Public year As String
    Public content As String
    ''' <summary>
    ''' Opened by the constructor and shared with Dispose. br reads through this stream.
    ''' </summary>
    Dim mystream As FileStream
    Dim br As BinaryReader
    ''' <summary>
    ''' Sized here, but replaced by the array ReadBytes returns, which can be shorter.
    ''' </summary>
    Dim dBuf(32768) As Byte
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' slen is a byte count, and only the first slen bytes of the buffer are decoded.
    ''' </summary>
    Private Function UTF_16LE_decoder(ByRef bytebuf() As Byte, ByVal slen As Integer) As String
        Dim decoder As System.Text.Encoding = System.Text.Encoding.Unicode
        Return decoder.GetString(bytebuf, 0, slen)
    End Function
    ''' <summary>
    ''' Decodes the whole buffer, trailing zero bytes included, so the caller must trim the result
    ''' to its true length.
    ''' </summary>
    Private Function UTF_32LE_decoder(ByRef bytebuf() As Byte) As String
        Dim decoder As System.Text.Encoding = System.Text.Encoding.UTF32
        Return decoder.GetString(bytebuf)
    End Function
    Private Function UTF_16BE_decoder(ByRef bytebuf() As Byte, ByVal slen As Integer) As String
        Dim decoder As System.Text.Encoding = System.Text.Encoding.BigEndianUnicode
        Return decoder.GetString(bytebuf, 0, slen)
    End Function
    'Decodes a tag string according to its byte order mark
    ''' <summary>
    ''' Each char of str carries one raw frame byte, taken from ChrW of that byte, so AscW returns
    ''' the byte unchanged. The first four bytes pick the encoding. A string shorter than four chars
    ''' is padded with zeros.
    ''' </summary>
    Private Function myUnicodeDecoder(ByRef str As String) As String
        Dim bbuf(4) As Byte
        ' 260 bytes hold any text the frame scan can return, because a frame's text is at most 254
        ' chars.
        Dim tbuf(260) As Byte
        Dim i As Integer
        Dim slen As Integer
        Dim tptr As Integer
        slen = str.Length
        For i = 0 To 3
            If i > slen - 1 Then
                bbuf(i) = 0
            Else
                bbuf(i) = AscW(str.Substring(i, 1))
            End If
        Next
        ' This check comes before the two-byte FF FE check because a UTF-32LE mark begins with the
        ' same two bytes. Example: slen 12 is a 4-byte mark plus 8 bytes, so (12 - 4) / 4 = 2
        ' chars are kept.
        If bbuf(0) = &HFF And bbuf(1) = &HFE And bbuf(2) = 0 And bbuf(3) = 0 Then
            tptr = 4
            For i = 0 To 259
                If tptr > slen - 1 Then
                    tbuf(i) = 0
                Else
                    tbuf(i) = AscW(str.Substring(tptr, 1))
                End If
                tptr = tptr + 1
            Next
            Dim str1 As String = UTF_32LE_decoder(tbuf)
            ' The cut drops the NUL chars decoded from the zero padding in tbuf.
            Return str1.Substring(0, (slen - 4) / 4)
        ElseIf bbuf(0) = &HEF And bbuf(1) = &HBB And bbuf(2) = &HBF Then
            ' The bytes after the three-byte mark are decoded as UTF-8.
            Return System.Text.Encoding.UTF8.GetString(System.Text.Encoding.GetEncoding(28591).GetBytes(str.Substring(3, slen - 3)))
        ElseIf bbuf(0) = &HFF And bbuf(1) = &HFE Then
            tptr = 2
            For i = 0 To 259
                If tptr > slen - 1 Then
                    tbuf(i) = 0
                Else
                    tbuf(i) = AscW(str.Substring(tptr, 1))
                End If
                tptr = tptr + 1
            Next
            ' Example: an 8-char string is a 2-byte mark plus 6 bytes, which decode to 3 chars.
            Return UTF_16LE_decoder(tbuf, slen - 2)
        ElseIf bbuf(0) = &HFE And bbuf(1) = &HFF Then
            tptr = 2
            For i = 0 To 259
                If tptr > slen - 1 Then
                    tbuf(i) = 0
                Else
                    tbuf(i) = AscW(str.Substring(tptr, 1))
                End If
                tptr = tptr + 1
            Next
            Return UTF_16BE_decoder(tbuf, slen - 2)
        Else
            ' With no mark, the chars are already Latin-1 text and are returned as they are.
            Return str
        End If
    End Function
    ''' <summary>
    ''' fn is the file path. ErrorFound becomes True when the file cannot be opened, when an ID3v2.3
    ''' header is followed by fewer than 1000 bytes, when the file has neither a TAG block nor any
    ''' captured frame, or when reading the end block throws.
    ''' </summary>
    Public Sub New(ByVal fn As String, ByRef ErrorFound As Boolean)
        Dim InfoFound As Integer = 0
        Dim tbyte As Byte
        Dim contenttext, tracktext, titletext, albumtext, artisttext, yeartext As String
        Dim header(16) As Byte
        titletext = "" : albumtext = "" : tracktext = "" : artisttext = "" : yeartext = "" : contenttext = ""
        track = ""
        title = ""
        album = ""
        artist = ""
        comment = ""
        content = ""
        year = ""
        ErrorFound = False
        Try
            mystream = New FileStream(fn, FileMode.Open, FileAccess.Read)
            ' The fixed block is single-byte Latin-1 text, one char per byte.
            br = New BinaryReader(mystream, System.Text.Encoding.GetEncoding(28591))
        Catch e As Exception
            ErrorFound = True
            Exit Sub
        End Try
        ' The bytes 'I', 'D', '3' and major version 3 mark an ID3v2.3 header. Any other start
        ' skips the frame scan and goes straight to the end block.
        header = br.ReadBytes(4)
        If header.Length >= 4 AndAlso header(0) = 73 AndAlso header(1) = 68 AndAlso header(2) = 51 AndAlso header(3) = 3 Then
            ' dBuf starts at the file's fifth byte, so it holds the rest of the header and then
            ' the frames, up to 32768 bytes in all.
            dBuf = br.ReadBytes(32768)
            If dBuf.Length < 1000 Then
                ErrorFound = True
                br.Close()
                mystream.Close()
                Exit Sub
            End If
            Dim i, tbl, tbm, tbn As Integer
            ' The bound keeps 100 bytes of slack, so the ID letters and the size byte, indexed
            ' past i, stay inside dBuf. The text stops at the end of dBuf.
            For i = 0 To dBuf.Length - 101
                ' A 'T' followed by CON, YER, PE1, RCK, ALB or IT2 is taken as the TCON, TYER,
                ' TPE1, TRCK, TALB or TIT2 frame ID. Only the first non-empty frame of each kind
                ' is kept, and later ones hit Continue For.
                If dBuf(i) = Asc("T"c) Then
                    tbl = i + 1 : tbm = tbl + 1 : tbn = tbm + 1
                    If dBuf(tbl) = Asc("C"c) And dBuf(tbm) = Asc("O"c) And dBuf(tbn) = Asc("N"c) Then
                        If contenttext = "" Then
                            ' Only the last of the four size bytes, at i + 7, is read, so ssize
                            ' runs from 0 to 255. The flag bytes and the encoding byte at i + 10
                            ' are skipped, and the text starts at i + 11. Because ssize counts the
                            ' encoding byte, ssize - 1 chars are taken. Example: i = 10 and ssize
                            ' = 6 read bytes 21 to 25 and leave i at 25, so the scan resumes at
                            ' 26.
                            tbl = i + 7
                            Dim ssize As Integer = dBuf(tbl)
                            tbl = tbl + 4
                            Dim stail As Integer = Math.Min(tbl + ssize - 1, dBuf.Length)
                            While tbl < stail
                                ' Each byte becomes one char so that myUnicodeDecoder can recover
                                ' the raw bytes.
                                contenttext = contenttext & ChrW(dBuf(tbl))
                                tbl = tbl + 1
                            End While
                            i = stail - 1
                            InfoFound = InfoFound + 1
                        Else
                            Continue For
                        End If
                    ElseIf dBuf(tbl) = Asc("Y"c) And dBuf(tbm) = Asc("E"c) And dBuf(tbn) = Asc("R"c) Then
                        If yeartext = "" Then
                            tbl = i + 7
                            Dim ssize As Integer = dBuf(tbl)
                            tbl = tbl + 4
                            Dim stail As Integer = Math.Min(tbl + ssize - 1, dBuf.Length)
                            While tbl < stail
                                yeartext = yeartext & ChrW(dBuf(tbl))
                                tbl = tbl + 1
                            End While
                            i = stail - 1
                            InfoFound = InfoFound + 1
                        Else
                            Continue For
                        End If
                    ElseIf dBuf(tbl) = Asc("P"c) And dBuf(tbm) = Asc("E"c) And dBuf(tbn) = Asc("1"c) Then
                        If artisttext = "" Then
                            tbl = i + 7
                            Dim ssize As Integer = dBuf(tbl)
                            tbl = tbl + 4
                            Dim stail As Integer = Math.Min(tbl + ssize - 1, dBuf.Length)
                            While tbl < stail
                                artisttext = artisttext & ChrW(dBuf(tbl))
                                tbl = tbl + 1
                            End While
                            i = stail - 1
                            InfoFound = InfoFound + 1
                        Else
                            Continue For
                        End If
                    ElseIf dBuf(tbl) = Asc("R"c) And dBuf(tbm) = Asc("C"c) And dBuf(tbn) = Asc("K"c) Then
                        If tracktext = "" Then
                            tbl = i + 7
                            Dim ssize As Integer = dBuf(tbl)
                            tbl = tbl + 4
                            Dim stail As Integer = Math.Min(tbl + ssize - 1, dBuf.Length)
                            While tbl < stail
                                tracktext = tracktext & ChrW(dBuf(tbl))
                                tbl = tbl + 1
                            End While
                            i = stail - 1
                            InfoFound = InfoFound + 1
                        Else
                            Continue For
                        End If
                    ElseIf dBuf(tbl) = Asc("A"c) And dBuf(tbm) = Asc("L"c) And dBuf(tbn) = Asc("B"c) Then
                        If albumtext = "" Then
                            tbl = i + 7
                            Dim ssize As Integer = dBuf(tbl)
                            tbl = tbl + 4
                            Dim stail As Integer = Math.Min(tbl + ssize - 1, dBuf.Length)
                            While tbl < stail
                                albumtext = albumtext & ChrW(dBuf(tbl))
                                tbl = tbl + 1
                            End While
                            i = stail - 1
                            InfoFound = InfoFound + 1
                        Else
                            Continue For
                        End If
                    ElseIf dBuf(tbl) = Asc("I"c) And dBuf(tbm) = Asc("T"c) And dBuf(tbn) = Asc("2"c) Then
                        If titletext = "" Then
                            tbl = i + 7
                            Dim ssize As Integer = dBuf(tbl)
                            tbl = tbl + 4
                            Dim stail As Integer = Math.Min(tbl + ssize - 1, dBuf.Length)
                            While tbl < stail
                                titletext = titletext & ChrW(dBuf(tbl))
                                tbl = tbl + 1
                            End While
                            i = stail - 1
                            InfoFound = InfoFound + 1
                        Else
                            Continue For
                        End If
                    End If
                    ' Once InfoFound passes 5, i jumps to the loop's last index and the scan ends.
                    If InfoFound > 5 Then i = dBuf.Length - 101
                End If
            Next
        End If
        ' Processes any pending Windows Forms messages before decoding continues.
        System.Windows.Forms.Application.DoEvents()
        content = myUnicodeDecoder(contenttext)
        Try
            ' The ID3v1 block is the file's last 128 bytes. A file shorter than that makes Seek
            ' throw, and the Catch reports it as ErrorFound.
            mystream.Seek(-128, SeekOrigin.End)
            Dim tarray(2) As Char
            tarray = br.ReadChars(3)
            If New String(tarray) <> "TAG" Then
                ' Without a TAG block, captured frames alone count as success and comment stays
                ' empty. With no frames either, the file is reported as an error. Exit Sub still
                ' runs the Finally below.
                If InfoFound > 0 Then
                    track = myUnicodeDecoder(tracktext)
                    album = myUnicodeDecoder(albumtext)
                    title = myUnicodeDecoder(titletext)
                    artist = myUnicodeDecoder(artisttext)
                    year = myUnicodeDecoder(yeartext)
                    Exit Sub
                End If
                ErrorFound = True
                Exit Sub
            End If
            ' The block fields come in order: 30-char title, artist and album, a 4-char year, then
            ' the comment. Each field is read even when a frame already supplied its value, which
            ' keeps the stream aligned. Block text is trimmed of trailing NULs and spaces.
            tarray = br.ReadChars(30)
            If titletext <> "" Then
                title = myUnicodeDecoder(titletext)
            Else
                title = New String(tarray).TrimEnd(ChrW(0), " "c)
            End If
            tarray = br.ReadChars(30)
            If artisttext <> "" Then
                artist = myUnicodeDecoder(artisttext)
            Else
                artist = New String(tarray).TrimEnd(ChrW(0), " "c)
            End If
            System.Windows.Forms.Application.DoEvents()
            tarray = br.ReadChars(30)
            If albumtext <> "" Then
                album = myUnicodeDecoder(albumtext)
            Else
                album = New String(tarray).TrimEnd(ChrW(0), " "c)
            End If
            tarray = br.ReadChars(4)
            If yeartext <> "" Then
                year = myUnicodeDecoder(yeartext)
            Else
                Dim tyear As String
                tyear = New String(tarray)
                ' A block year that is not numeric, such as four spaces, is dropped.
                If IsNumeric(tyear) = True Then
                    year = tyear
                Else
                    year = ""
                End If
            End If
            ' A 28-char comment leaves two bytes in the block. When the first is zero, the second is
            ' read below as the track.
            tarray = br.ReadChars(28)
            comment = New String(tarray).TrimEnd(ChrW(0), " "c)
            track = ""
            Dim rtemp As String
            ' Frame track text made only of digits is normalised through CInt, so "07" becomes
            ' "7". Any other char, such as the slash in "3/12", jumps to badchar and the text is
            ' kept as decoded. An empty decoded string makes CInt throw, and the Catch reports it
            ' as ErrorFound.
            If tracktext <> "" Then
                rtemp = myUnicodeDecoder(tracktext)
                Dim ct As Integer = 0
                Dim tchar As Char
                While ct < rtemp.Length
                    tchar = rtemp.Substring(ct, 1)
                    ct = ct + 1
                    If tchar < "0"c Or tchar > "9"c Or tchar = "/"c Or tchar = "-"c Then GoTo badchar
                End While
                rtemp = CInt(rtemp).ToString
            Else
                ' This byte is the last comment byte. When it is zero, the byte after it is the
                ' track number, so bytes 0 and 5 give "5". Otherwise track stays empty.
                tbyte = br.ReadByte()
                rtemp = ""
                If tbyte = 0 Then rtemp = CInt(br.ReadByte()).ToString
            End If
badchar:
            track = rtemp
            Exit Sub
        Catch e As Exception
            ErrorFound = True
            Exit Sub
        Finally
            ' Runs on every exit from the Try, including the Exit Sub lines, so the reader and the
            ' stream are closed before the constructor returns from here.
            Me.br.Close()
            Me.mystream.Close()
        End Try
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing argument is not consulted. Disposing a stream the constructor has already
        ' closed has no further effect.
        If Not Me.disposedValue Then
            If mystream IsNot Nothing Then mystream.Dispose()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Finalization is suppressed because the stream has already been released by this call.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
