''' <summary>
''' Edits a first name, last name and registration key held in Form1's shared fields, loading them
''' into the three text boxes on open and copying them back only when OK is pressed. Each
''' TextChanged handler mirrors its box into Fn, Ln or Rkey, so the OK handler always writes what is
''' on screen. While Form1 reports the program as unregistered, loading also tries to fill the boxes
''' from clipboard text. Button1 runs the same clipboard parse on demand, but without checking the
''' line labels. Leave handlers move focus in a ring: TextBox1, TextBox2, TextBox3, OK, Cancel, then
''' back to TextBox1.
''' </summary>
Public Class Dialog1

    ''' <summary>
    ''' Form1's fields change only here, so Cancel leaves them as they were before the dialog
    ''' opened.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Form1.myDlg1Fn = Fn
        Form1.myDlg1Ln = Ln
        Form1.myDlg1Key = Rkey
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Fn = Form1.myDlg1Fn
        Ln = Form1.myDlg1Ln
        Rkey = Form1.myDlg1Key

        ' Setting the boxes raises TextChanged, which stores the same values back into the fields.
        TextBox1.Text = Fn
        TextBox2.Text = Ln
        TextBox3.Text = Rkey
        TextBox1.Focus()
        ' The clipboard prefill is skipped once registered, so stored values are not replaced by
        ' clipboard text.
        If Form1.ProgramIsRegistered = True Then Exit Sub
        CheckOutClipboard()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Fn = TextBox1.Text
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Ln = TextBox2.Text
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        Rkey = TextBox3.Text
    End Sub

    Private Sub TextBox1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        TextBox2.Focus()
    End Sub

    Private Sub TextBox2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Leave
        TextBox3.Focus()
    End Sub

    Private Sub TextBox3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Leave
        OK_Button.Focus()
    End Sub

    Private Sub OK_Button_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Leave
        Cancel_Button.Focus()
    End Sub

    Private Sub Cancel_Button_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Leave
        TextBox1.Focus()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cliptext As String
        Dim z As Integer = 0
        cliptext = My.Computer.Clipboard.GetText()
        Dim mS() As String
        mS = Split(cliptext, vbNewLine)
        ' z ends as the number of clipboard lines, and fewer than three lines ends the parse.
        For Each line In mS
            z = z + 1
        Next
        If z < 3 Then
            Exit Sub
        End If
        ' With more than three lines, a first line starting with "=" is treated as a separator and
        ' every line moves up one, so four lines "=====", "FIRST NAME: Ann", "LAST NAME: Lee",
        ' "REGISTRATION KEY: X1" leave "FIRST NAME: Ann" in mS(0).
        If z > 3 Then
            Dim checkkey As String = If(mS(0).Length > 0, mS(0).Substring(0, 1), "")
            If checkkey = "=" Then
                mS(0) = mS(1)
                mS(1) = mS(2)
                mS(2) = mS(3)
            End If
        End If
        Dim fnParts() As String = Split(mS(0), " ")
        Dim lnParts() As String = Split(mS(1), " ")
        Dim rgParts() As String = Split(mS(2), " ")
        ' The value is the third space-separated word, so "FIRST NAME: Ann" gives "Ann", and any
        ' words after it are dropped.
        If fnParts.Length < 3 OrElse lnParts.Length < 3 OrElse rgParts.Length < 3 Then Exit Sub
        Fn = fnParts(2)
        Ln = lnParts(2)
        Rkey = rgParts(2)
        TextBox1.Text = Fn
        TextBox2.Text = Ln
        TextBox3.Text = Rkey
    End Sub

    Private Sub CheckOutClipboard()
        Dim cliptext As String
        Dim mS() As String
        Dim z As Integer = 0
        cliptext = My.Computer.Clipboard.GetText()
        mS = Split(cliptext, vbNewLine)
        For Each line In mS
            z = z + 1
        Next
        If z < 3 Then
            Exit Sub
        End If
        If z > 3 Then
            Dim checkkey As String = If(mS(0).Length > 0, mS(0).Substring(0, 1), "")
            If checkkey = "=" Then
                mS(0) = mS(1)
                mS(1) = mS(2)
                mS(2) = mS(3)
            End If
        End If
        Dim fnParts() As String = Split(mS(0), " ")
        Dim lnParts() As String = Split(mS(1), " ")
        Dim rgParts() As String = Split(mS(2), " ")
        If fnParts.Length < 3 OrElse lnParts.Length < 3 OrElse rgParts.Length < 3 Then Exit Sub
        ' Only the first and third lines have their labels checked, and the second line's words
        ' are not.
        If fnParts(0) <> "FIRST" Then Exit Sub
        If fnParts(1) <> "NAME:" Then Exit Sub
        If rgParts(0) <> "REGISTRATION" Then Exit Sub
        If rgParts(1) <> "KEY:" Then Exit Sub
        Fn = fnParts(2)
        Ln = lnParts(2)
        Rkey = rgParts(2)
        TextBox1.Text = Fn
        TextBox2.Text = Ln
        TextBox3.Text = Rkey
    End Sub

    ''' <summary>
    ''' These fields hold the current edits between the TextChanged handlers and the OK handler.
    ''' </summary>
    Private Fn As String
    Private Ln As String
    Private Rkey As String
End Class
