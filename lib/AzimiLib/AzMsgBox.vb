Imports System.Text.RegularExpressions

Public Class AzMsgBox

    ''' <summary>
    ''' Shows Text in a modal right-to-left box with one OK button. &lt;B&gt;…&lt;/B&gt; is drawn
    ''' bold and &lt;BLU&gt;…&lt;/BLU&gt; blue (they may nest); the tags themselves are not shown.
    ''' </summary>
    Public Shared Function Show(Text As String, Optional Caption As String = "") As DialogResult
        Using frm As New Form, rtb As New RichTextBox, btn As New Button
            frm.Name = "AzMsgBox"
            frm.Text = Caption
            frm.RightToLeft = RightToLeft.Yes
            frm.RightToLeftLayout = True
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            frm.ShowInTaskbar = False
            frm.ClientSize = New Size(420, 190)

            rtb.ReadOnly = True
            rtb.BorderStyle = BorderStyle.None
            rtb.BackColor = frm.BackColor
            rtb.TabStop = False
            rtb.SetBounds(12, 12, 396, 130)

            btn.Text = "تأیید"
            btn.DialogResult = DialogResult.OK
            btn.SetBounds(167, 152, 86, 28)

            frm.Controls.Add(rtb)
            frm.Controls.Add(btn)
            frm.AcceptButton = btn
            frm.CancelButton = btn

            Using bold As New Font(rtb.Font, FontStyle.Bold)
                ' Filled on Load: Mono drops the formatting when the handles are created.
                AddHandler frm.Load, Sub() Render(rtb, Text, bold)
                Return frm.ShowDialog()
            End Using
        End Using
    End Function

    ' Puts Text without its tags into rtb, with the tagged parts bold and/or blue.
    Private Shared Sub Render(rtb As RichTextBox, Text As String, Bold As Font)
        Dim tags As String = "(</?B>|</?BLU>)"
        Dim plain As String = If(Text, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        rtb.Text = Regex.Replace(plain, tags, "")
        Dim boldDepth As Integer = 0
        Dim blueDepth As Integer = 0
        Dim pos As Integer = 0
        For Each part As String In Regex.Split(plain, tags)
            Select Case part
                Case "<B>" : boldDepth += 1
                Case "</B>" : boldDepth -= 1
                Case "<BLU>" : blueDepth += 1
                Case "</BLU>" : blueDepth -= 1
                Case Else
                    rtb.Select(pos, part.Length)
                    If boldDepth > 0 Then rtb.SelectionFont = Bold
                    If blueDepth > 0 Then rtb.SelectionColor = Color.Blue
                    pos += part.Length
            End Select
        Next
        rtb.Select(0, 0)
    End Sub

End Class

Public Class AzExceptionShow

    ''' <summary>Shows Message, a line break and ex.Message in an AzMsgBox.</summary>
    Public Shared Sub Show(ex As Exception, Caption As String, Message As String)
        AzMsgBox.Show(Message & vbNewLine & ex.Message, Caption)
    End Sub

End Class
