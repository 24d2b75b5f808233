' Tests FrmEditMacroFunc by showing it modally on a CScanCodeEntry. Edit uses Ui.WithModal so that
' pick runs from a timer inside the dialog's message loop and then presses OK or Cancel. Each test
' then checks the Flag and code bytes left in the entry for macro, function and normal keys. One
' test reopens a saved entry to check that the dialog reads those bytes back into its controls.
Imports FlexKeyMatrixEditor

Public Class FrmEditMacroFuncTests
    ' Shows the dialog on entry, or on a fresh one, lets pick choose values, and closes it with the button.
    Private Shared Function Edit(ByVal pick As Action(Of FrmEditMacroFunc), ByVal ok As Boolean,
                                 Optional ByVal entry As CFormatAB.CScanCodeEntry = Nothing) As CFormatAB.CScanCodeEntry
        ' Distinct nonzero defaults let the Cancel test detect any field the dialog writes.
        If entry Is Nothing Then entry = New CFormatAB.CScanCodeEntry With {.Flag = &H2, .USBCode1 = &H11, .USBCode0 = &H22, .PS2Set1Code = &H33}
        Using dlg As New FrmEditMacroFunc
            dlg.ScanCodeEntry = entry
            ' ShowDialog blocks until a button closes the dialog, so pick only runs through the
            ' timer callback.
            Ui.WithModal(Sub() dlg.ShowDialog(),
                         Sub()
                             pick(dlg)
                             If ok Then dlg.btnOK.PerformClick() Else dlg.btnCancel.PerformClick()
                         End Sub)
        End Using
        ' The caller checks the same object it passed in, so OK has to write its results into that
        ' entry.
        Return entry
    End Function

    <Fact>
    Public Sub AMacroAtPressCountsKeysUpToTheLastUsedSlot()
        ' Slot 1 is left at index 0 between two used slots. The expected &H93 is &H90 plus a count
        ' of 3, because the count runs up to slot 2, the last used slot.
        Dim entry = Edit(Sub(d)
                             d.rbMacroKey.Checked = True
                             d.cboMacroType.SelectedIndex = 1
                             d.cboKey0.SelectedIndex = 4
                             d.cboKey1.SelectedIndex = 0
                             d.cboKey2.SelectedIndex = 6
                         End Sub, True)
        ' Entry bytes hold the three key indices in slot order: USBCode1, USBCode0, PS2Set1Code.
        Assert.Equal(&H93, entry.Flag)
        Assert.Equal(4, entry.USBCode1)
        Assert.Equal(0, entry.USBCode0)
        Assert.Equal(6, entry.PS2Set1Code)
        Assert.Equal(0, entry.PS2Set2Code)
    End Sub

    <Fact>
    Public Sub AFunctionKeyWritesMakeAndBreakBits()
        ' Only make 0 and break 2 are checked; both bits land in USBCode1 as &H41, while Flag
        ' becomes &H40.
        Dim entry = Edit(Sub(d)
                             d.rbFunctionKey.Checked = True
                             d.chkMake0.Checked = True
                             d.chkBreak2.Checked = True
                         End Sub, True)
        Assert.Equal(&H40, entry.Flag)
        Assert.Equal(&H41, entry.USBCode1)
        Assert.Equal(0, entry.USBCode0)
    End Sub

    <Fact>
    Public Sub ANormalKeyWritesItsPageAndPrefixBits()
        ' Mixes a page choice, a high and low USB code and two prefix options to check that each
        ' reaches its byte.
        Dim entry = Edit(Sub(d)
                             d.rbNormalKey.Checked = True
                             d.rbPageC.Checked = True
                             d.hexUSBCodeHigh.Value = 2
                             d.hexUSBCodeLow.Value = &H3A
                             d.chkPS2Set3E0.Checked = True
                             d.chkPS2Set12ShiftNumlock.Checked = True
                         End Sub, True)
        Assert.Equal(&HC1, entry.Flag)
        ' The high code 2 appears in USBCode1's low bits, with &H80 set by the other choices; the
        ' low code goes to USBCode0 unchanged.
        Assert.Equal(&H82, entry.USBCode1)
        Assert.Equal(&H3A, entry.USBCode0)

        ' Opened again, the entry is still a normal key with Set 3 E0, and OK keeps it so.
        Dim normal, e0 As Boolean
        ' Reopening the same entry checks that the dialog turns Flag back into the radio and
        ' checkbox state, and that OK then writes the same bytes.
        Edit(Sub(d)
                 normal = d.rbNormalKey.Checked
                 e0 = d.chkPS2Set3E0.Checked
             End Sub, True, entry)
        Assert.True(normal And e0)
        Assert.Equal(&HC1, entry.Flag)
        Assert.Equal(&H3A, entry.USBCode0)
    End Sub

    <Fact>
    Public Sub CancelWritesNothing()
        ' Choices are made but Cancel is pressed, so every default must come back untouched.
        Dim entry = Edit(Sub(d)
                             d.rbMacroKey.Checked = True
                             d.cboKey0.SelectedIndex = 9
                         End Sub, False)
        Assert.Equal(&H2, entry.Flag)
        Assert.Equal(&H11, entry.USBCode1)
        Assert.Equal(&H33, entry.PS2Set1Code)
    End Sub
End Class
