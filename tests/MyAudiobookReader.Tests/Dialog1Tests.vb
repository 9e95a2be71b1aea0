''' <summary>
''' Checks Dialog1 against the details that it shares with Form1's default instance, which the
''' constructor fills with known values before each test. A new dialog shows Form1's details, unless
''' the clipboard holds three lines of registration text, which it takes instead. The paste button
''' takes any three lines, skipping one leading rule line, and ignores text with fewer lines. OK
''' writes the boxes back to Form1, and Cancel leaves Form1 as it was. Each test first puts
''' unrelated text on the clipboard, so that what an earlier test left there cannot fill the boxes.
''' </summary>
Public Class Dialog1Tests
    Implements IDisposable

    Private ReadOnly Main As Form1 = My_Audiobook_Reader.My.MyProject.Forms.Form1
    Private ReadOnly Dialog As New Dialog1()

    Public Sub New()
        Main.myDlg1Fn = "Jo"
        Main.myDlg1Ln = "Doe"
        Main.myDlg1Key = "OLD"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dialog.Dispose()
    End Sub

    Private Function Boxes() As String()
        Return {Dialog.TextBox1.Text, Dialog.TextBox2.Text, Dialog.TextBox3.Text}
    End Function

    <Fact>
    Public Sub ShowsForm1sDetailsOrWhileUnregisteredTheClipboards()
        Clipboard.SetText("nothing to register")
        Dialog.Show()
        Assert.Equal({"Jo", "Doe", "OLD"}, Boxes())
        Clipboard.SetText("FIRST NAME: Ann" & vbCrLf & "LAST NAME: Lee" & vbCrLf & "REGISTRATION KEY: K-1")
        Using again As New Dialog1()
            again.Show()
            Assert.Equal({"Ann", "Lee", "K-1"}, {again.TextBox1.Text, again.TextBox2.Text, again.TextBox3.Text})
        End Using
    End Sub

    <Fact>
    Public Sub PasteTakesAnyThreeLinesPastALeadingRuleAndIgnoresFewer()
        Clipboard.SetText("nothing to register")
        Dialog.Show()
        Clipboard.SetText("A B" & vbCrLf & "C D")
        Dialog.Button1.PerformClick()
        Assert.Equal({"Jo", "Doe", "OLD"}, Boxes())
        Clipboard.SetText("=====" & vbCrLf & "Name is Ann" & vbCrLf & "Surname is Lee" & vbCrLf & "Key is K-2")
        Dialog.Button1.PerformClick()
        Assert.Equal({"Ann", "Lee", "K-2"}, Boxes())
    End Sub

    <Fact>
    Public Sub OKHandsTheDetailsToForm1AndCancelDoesNot()
        Clipboard.SetText("nothing to register")
        Dialog.Show()
        Dialog.TextBox1.Text = "Ann"
        Dialog.Cancel_Button.PerformClick()
        Assert.Equal("Jo", Main.myDlg1Fn)
        Using again As New Dialog1()
            again.Show()
            again.TextBox1.Text = "Ann"
            again.TextBox3.Text = "K-3"
            again.OK_Button.PerformClick()
        End Using
        Assert.Equal({"Ann", "Doe", "K-3"}, {Main.myDlg1Fn, Main.myDlg1Ln, Main.myDlg1Key})
    End Sub
End Class
