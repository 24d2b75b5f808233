''' <summary>
''' Holds a Long that the user types as hexadecimal. Each edit is parsed into lValue, and text that
''' fails to parse is replaced by the last good value. Losing focus rewrites the text in
''' two-digit-minimum form.
''' </summary>
Public Class UCHexTextBox
    Private lValue As Long

    Public Property Value() As Long
        Get
            Return lValue
        End Get

        Set(ByVal aValue As Long)
            txtInput.Text = ValueToHex(aValue)
            ' Setting Text has already raised TextChanged, and this keeps lValue equal to the text
            ' shown.
            lValue = CLng("&H" & txtInput.Text)
        End Set
    End Property

    Private Sub txtInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.TextChanged
        Dim nStart As Integer

        Try
            If txtInput.TextLength = 0 Then
                lValue = 0
            Else
                lValue = CLng("&H" & txtInput.Text)
            End If

        Catch ex As Exception

            nStart = txtInput.SelectionStart
            ' This re-raises TextChanged, which now parses: typing G into "1F" reverts to "1F"
            ' with the caret kept.
            txtInput.Text = ValueToHex(lValue)
            txtInput.SelectionStart = nStart
            txtInput.SelectionLength = 0

        End Try
    End Sub
    Private Function ValueToHex(ByVal data As Long) As String
        ' The value 10 becomes "0A"; longer values keep all their digits.
        Return Hex(data).PadLeft(2, "0"c)
    End Function

    Private Sub UCHexTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        txtInput.Size = Me.Size
    End Sub

    Private Sub txtInput_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.GotFocus
        txtInput.SelectionStart = 0
        txtInput.SelectionLength = txtInput.TextLength
    End Sub

    Private Sub txtInput_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.LostFocus
        ' Normalizes the display, so "a" becomes "0A" and empty text becomes "00".
        txtInput.Text = ValueToHex(lValue)
    End Sub
End Class
