''' <summary>
''' A small right-to-left modal dialog that asks for one whole number. The constructor builds the
''' label, number box and OK and Cancel buttons in code. The ShowDialog overload then sets the
''' prompt and start value, shows the form modally and hands the entered value back only when OK
''' closes it.
''' </summary>
Public Class GetNewNumber
    Inherits Form

    Private ReadOnly lblPrompt As New Label
    Private ReadOnly nudNumber As New NumericUpDown
    Private ReadOnly btnOK As New Button
    Private ReadOnly btnCancel As New Button

    Public Sub New()
        Name = "GetNewNumber"
        RightToLeft = System.Windows.Forms.RightToLeft.Yes
        RightToLeftLayout = True
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(320, 110)

        lblPrompt.SetBounds(12, 12, 296, 20)
        nudNumber.SetBounds(12, 38, 296, 22)
        ' Minimum keeps NumericUpDown's default of 0 and no decimals, so entries run from 0 to
        ' 999999999; a DefaultValue outside that range makes setting Value throw
        ' ArgumentOutOfRangeException.
        nudNumber.Maximum = 999999999
        btnOK.SetBounds(12, 72, 86, 28)
        btnOK.Text = "تأیید"
        btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        btnCancel.SetBounds(104, 72, 86, 28)
        btnCancel.Text = "انصراف"
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Controls.AddRange({lblPrompt, nudNumber, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' Asks for a number under Prompt, starting at DefaultValue. On OK the entered value is
    ''' written to Number.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef Number As Long, Prompt As String, DefaultValue As Long) As DialogResult
        lblPrompt.Text = Prompt
        nudNumber.Value = DefaultValue
        Dim result As DialogResult = ShowDialog()
        ' Number is ByRef and left untouched on Cancel or when the form is closed, so the caller's
        ' own value survives.
        If result = System.Windows.Forms.DialogResult.OK Then Number = CLng(nudNumber.Value)
        Return result
    End Function

End Class
