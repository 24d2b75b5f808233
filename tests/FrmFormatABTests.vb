' Integration tests that drive the main FrmFormatAB window through the Ui helpers. They type into
' hex boxes, tick checkboxes and pick keys, then press Save and read the written file back with
' CFormatAB. FormatABG and FileNameG from Common hold the editor's buffer and path, and both are
' shared with the form. Each test sets FileNameG before Save, so the file goes to a temp path, and
' reaches the paths behind file dialogs through CallPrivate.
Imports FlexKeyMatrixEditor
Imports FlexKeyMatrixEditor.Common

Public Class FrmFormatABTests
    <Fact>
    Public Sub StartShowsTheTemplateAndNewReloadsItAfterASave()
        Using frm = ShowMain()
            ' The "[New]" title suffix marks the unsaved template loaded at start.
            Assert.EndsWith("[New]", frm.Text)
            Assert.Equal(Of Long)(CFormatAB.conFormatID, frm.hexFormatID.Value)
            ' &HCL is a Long literal, matching the Long Value of the hex box.
            Assert.Equal(&HCL, frm.hexLengthH.Value)

            Type(frm.hexMfrData0, "12")
            ' With FileNameG already set, Save writes to that path, as the reload on the next
            ' lines checks.
            FileNameG = TempFile()
            frm.btnSave.PerformClick()
            Assert.Equal(&H12, LoadFile(FileNameG).Header.MfrData(0))

            ' The buffer equals the saved file, so New asks nothing and brings the template back.
            frm.mnuNew.PerformClick()
            ' After New, both the hex box and the shared buffer are back to the template's zero.
            Assert.EndsWith("[New]", frm.Text)
            Assert.Equal(0L, frm.hexMfrData0.Value)
            Assert.Equal(0, FormatABG.Header.MfrData(0))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesEveryKindOfBasicFieldThroughSaveGuiToBuf()
        Using frm = ShowMain()
            ' Flags bit 0 belongs to no checkbox and must survive.
            FormatABG.SFuncControl.Backlight4Pwm.Flags = &H1UI
            ' The part number's low and high boxes combine into one UShort, &H1234.
            Type(frm.hexPartNoL, "34")
            Type(frm.hexPartNoH, "12")
            Type(frm.hexPadding1_43, "7E")
            Type(frm.hexCol19GhostDisabled, "F0")
            frm.chkPWMAutoOffEn.Checked = True
            frm.chkPWMAutoPorOn.Checked = True
            Type(frm.hexPWM123PeriodH, "AB")
            Type(frm.hexPWM3DutyL, "CD")
            ' The four timeout boxes go from low to high as L2, L1, H1, H2, so 78, 56, 34, 12
            ' gives &H12345678.
            Type(frm.hexPWMAutoOffTimeL2, "78")
            Type(frm.hexPWMAutoOffTimeL1, "56")
            Type(frm.hexPWMAutoOffTimeH1, "34")
            Type(frm.hexPWMAutoOffTimeH2, "12")
            FileNameG = TempFile()
            frm.btnSave.PerformClick()

            Dim saved = LoadFile(FileNameG)
            Assert.Equal(&H1234US, saved.Header.DeviceInfo.PartNo)
            Assert.Equal(&H7E, saved.Header.Padding1(43))
            Assert.Equal(&HF0, saved.GhostDisabledFlagByte(19))
            ' &H501 is the kept bit 0 plus &H500 from the two ticked checkboxes, so the
            ' GUI-to-buffer step must merge its bits rather than overwrite Flags.
            Assert.Equal(&H501UI, saved.SFuncControl.Backlight4Pwm.Flags)
            ' Only the high period box was typed, so the low byte stays 0.
            Assert.Equal(&HAB00US, saved.SFuncControl.Backlight4Pwm.Pwm(1).Period)
            Assert.Equal(&HCDUS, saved.SFuncControl.Backlight4Pwm.Pwm(3).Duty)
            Assert.Equal(&H12345678UI, saved.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout)
            ' Save recomputes the checksum, so the stored value matches a fresh sum.
            Assert.Equal(saved.CalculatedCRC, saved.CRC)
        End Using
    End Sub

    <Fact>
    Public Sub OpenShowsTheFilesValuesOnTheBasicPages()
        Dim f As New CFormatAB
        f.Header.MfrData(3) = &H5A
        ' &H200 is expected to tick only Auto Key On and leave Auto Off Enable clear.
        f.SFuncControl.Backlight4Pwm.Flags = &H200
        f.SFuncControl.Backlight4Pwm.Pwm(0).Period = &H1234
        f.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout = &H12345678UI
        Dim path = TempFile()
        SaveFile(f, path)

        Using frm = ShowMain()
            ' What Open does once its dialog returns the path.
            FileNameG = path
            ' Load, then SetLoadFlags, then LoadData("Basic") repeats the steps Open takes after
            ' its dialog.
            FormatABG.Load(System.IO.File.OpenRead(path))
            CallPrivate(frm, "SetLoadFlags")
            CallPrivate(frm, "LoadData", "Basic")

            Assert.Equal(&H5AL, frm.hexMfrData3.Value)
            Assert.False(frm.chkPWMAutoOffEn.Checked)
            Assert.True(frm.chkPWMAutoKeyOn.Checked)
            Assert.Equal(&H12L, frm.hexPWM0PeriodH.Value)
            Assert.Equal(&H34L, frm.hexPWM0PeriodL.Value)
            ' The timeout &H12345678 splits back across the four boxes, lowest byte in L2 and
            ' highest in H2.
            Assert.Equal(&H78L, frm.hexPWMAutoOffTimeL2.Value)
            Assert.Equal(&H12L, frm.hexPWMAutoOffTimeH2.Value)
        End Using
    End Sub

    <Fact>
    Public Sub AKeyPickedOnMatrix0ReachesTheSavedFile()
        Using frm = ShowMain()
            ' Selecting the tab loads that page's keys from the buffer.
            frm.tabFAB.SelectedTab = frm.tpgMatrix0
            ' Each key control's Tag is its hex index into Matrix0, so "9F" pairs with
            ' Matrix0(&H9F).
            Dim key = KeyAt(Of UCFABMatrix0Key)(frm.tpgMatrix0, "9F")
            ' Selecting the page loaded the key: it lists only its current entry.
            Assert.Equal("No Key", key.cboKey.Text)

            ' Focusing the combo and pumping messages comes before picking index 4, since until
            ' then it lists only its current entry.
            key.cboKey.Focus()
            Application.DoEvents()
            key.cboKey.SelectedIndex = 4
            FileNameG = TempFile()
            frm.btnSave.PerformClick()

            ' The picked index is stored as the key code itself.
            Assert.Equal(4, LoadFile(FileNameG).Matrix0(&H9F))
        End Using
    End Sub

    <Fact>
    Public Sub ImportCopiesTheFourMatricesOnly()
        Dim f As New CFormatAB
        f.Matrix0(0) = 4
        f.Matrix1(1) = 5
        f.Matrix2(2) = 6
        f.Matrix3(159) = 7
        f.Header.MfrData(0) = 9
        Dim path = TempFile()
        SaveFile(f, path)

        Using frm = ShowMain()
            frm.tabFAB.SelectedTab = frm.tpgMatrix0
            ' Called with a path, so no file dialog is shown.
            CallPrivate(frm, "ImportMatrices", path)

            Assert.Equal(f.Matrix0, FormatABG.Matrix0)
            Assert.Equal(f.Matrix1, FormatABG.Matrix1)
            Assert.Equal(f.Matrix2, FormatABG.Matrix2)
            Assert.Equal(f.Matrix3, FormatABG.Matrix3)
            ' MfrData(0) was 9 in the file but stays 0, because only the four matrices are copied.
            Assert.Equal(0, FormatABG.Header.MfrData(0))
            ' The selected page shows the imported keys.
            Assert.Equal("A", KeyAt(Of UCFABMatrix0Key)(frm.tpgMatrix0, "00").cboKey.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AMacroKeyEditedThroughItsDialogReloadsItsPageAndReachesTheFile()
        Using frm = ShowMain()
            frm.tabFAB.SelectedTab = frm.tpgMacroKeys0
            ' Pumping messages lets the newly selected page load before its key controls are
            ' searched.
            Application.DoEvents()
            Dim key = KeyAt(Of UCFABMacroKey)(frm.tpgMacroKeys0, "3")
            Dim other = KeyAt(Of UCFABMacroKey)(frm.tpgMacroKeys0, "4")
            ' Changed behind the other key's back: only a reload of the page shows it.
            FormatABG.ScanCodeTable(4).Flag = &H90
            FormatABG.ScanCodeTable(4).USBCode1 = 5

            WithModal(Sub() key.btnEdit.PerformClick(),
                      Sub()
                          Dim dlg = Application.OpenForms.OfType(Of FrmEditMacroFunc)().First()
                          dlg.rbMacroKey.Checked = True
                          dlg.cboMacroType.SelectedIndex = 2
                          dlg.cboKey0.SelectedIndex = 4
                          dlg.btnOK.PerformClick()
                      End Sub)

            ' Macro type index 2 with one key gives the "@Release" label here and the Flag &HA1
            ' checked below.
            Assert.Equal("Macro(@Release)", key.lblMacro.Text)
            Assert.Equal("A", key.lblKey0.Text)
            ' The other key shows "B" for code 5, so closing the dialog reloaded the whole page
            ' and not just the edited key.
            Assert.Equal("B", other.lblKey0.Text)
            FileNameG = TempFile()
            frm.btnSave.PerformClick()
            Dim saved = LoadFile(FileNameG)
            Assert.Equal(&HA1, saved.ScanCodeTable(3).Flag)
            Assert.Equal(4, saved.ScanCodeTable(3).USBCode1)
        End Using
    End Sub

    <Fact>
    Public Sub YesThenACancelledSaveKeepsTheEditsOnNewAndOpen()
        Using frm = ShowMain()
            Type(frm.hexMfrData0, "12")
            ' The same sequence runs for both New and Open, each starting from the edited buffer.
            For Each item In {frm.mnuNew, frm.mnuOpen}
                ' Yes to the prompt, then Cancel in the save dialog; an Open dialog would be a third.
                Assert.Equal(2, AnswerDialogs(Sub() item.PerformClick(), DialogResult.Yes))
                ' Both the box and the shared buffer must still hold the typed &H12.
                Assert.Equal(&H12L, frm.hexMfrData0.Value)
                Assert.Equal(&H12, FormatABG.Header.MfrData(0))
            Next
        End Using
    End Sub
End Class
