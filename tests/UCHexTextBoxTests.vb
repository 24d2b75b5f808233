' Checks that UCHexTextBox parses typed hex into Value, and restores the last valid text when the
' input, such as "1G", is not hex.
Imports FlexKeyMatrixEditor

Public Class UCHexTextBoxTests
    <Fact>
    Public Sub TextThatIsNoHexRevertsToTheLastGoodValue()
        Using box As New UCHexTextBox
            box.txtInput.Text = "1F"
            Assert.Equal(&H1FL, box.Value)
            box.txtInput.Text = "1G"
            Assert.Equal("1F", box.txtInput.Text)
            Assert.Equal(&H1FL, box.Value)
        End Using
    End Sub
End Class
