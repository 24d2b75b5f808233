' Edits one configuration document held in FormatABG, moving its values between the file, that
' buffer and the form's controls. The New, Open, Save, Save As and Exit handlers each call
' SaveGuiToBuf first, then ask CheckModified whether the buffer differs from the copy on disk, or
' from the template when FileName is empty. A Yes/No/Cancel prompt decides whether Save runs, or
' whether the action stops. After a new buffer is loaded, SetLoadFlags clears the per-page flags
' so that LoadData refills pages when they are asked for. SetTitle shows FileName in the caption
' after every change of document.
Partial Public Class FrmFormatAB
    Inherits Form

    ''' <summary>
    ''' The open document's path, kept in Common.FileNameG; empty for a new document.
    ''' </summary>
    Private Property FileName() As String
        Get
            Return FileNameG
        End Get
        Set(ByVal value As String)
            FileNameG = value
        End Set
    End Property

    ' True until Load has loaded the template, so that its New skips the save prompt.
    Private IsInInit As Boolean = True

    Private BasicPages_IsLoaded As Boolean
    Private Matrix0Page_IsLoaded As Boolean
    Private Matrix1Page_IsLoaded As Boolean
    Private Matrix2Page_IsLoaded As Boolean
    Private Matrix3Page_IsLoaded As Boolean
    Private MacroKeysPage_IsLoaded As Boolean

    ''' <summary>
    ''' Startup runs in order. It lays out the tabs and fills the Basic page. It then loads the
    ''' template through the New handler, configures the dialogs, clears IsInInit and shows the
    ''' splash, before sizing the form.
    ''' </summary>
    Private Sub FrmFormatAB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tabFAB.Dock = DockStyle.Fill
        tabFAB.SelectedIndex = 0

        ' Only the Matrix0 tab is usable at startup, because pages 1 to 3 start disabled.
        tpgMatrix1.Enabled = False
        tpgMatrix2.Enabled = False
        tpgMatrix3.Enabled = False

        ' This first fill is replaced almost at once, because mnuNew_Click below calls
        ' SetLoadFlags and reloads the Basic page from the template.
        LoadData("Basic")

        mnuAbout.Text = "About " & Application.ProductName & "..."
        SetTitle()
        ' Reuses the New handler to load the template, passing Nothing for sender and e because
        ' the handler never reads them. It runs while IsInInit has not yet been cleared, so its
        ' save prompt is skipped as long as IsInInit is still True at this point.
        mnuNew_Click(Nothing, Nothing)

        ' With AddExtension and DefaultExt set, a name typed without an extension gets ".bin"
        ' appended. The Filter string alternates description and pattern, giving two choices.
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.DefaultExt = "bin"
        SaveFileDialog1.Filter = "BIN files |*.bin|All files (*.*)|*.*"

        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = "bin"
        OpenFileDialog1.Filter = "BIN files |*.bin|All files (*.*)|*.*"
        OpenFileDialog1.FileName = ""

        ' The import dialog gets the same .bin setup; only its title differs.
        ImportFileDialog1.Title = "Import Matrix0 to Matrix3 From"
        ImportFileDialog1.AddExtension = True
        ImportFileDialog1.DefaultExt = "bin"
        ImportFileDialog1.Filter = "BIN files |*.bin|All files (*.*)|*.*"
        ImportFileDialog1.FileName = ""

        ' Cleared only after the template is loaded, so any later New click checks for unsaved
        ' changes and prompts.
        IsInInit = False

        ' Show splash on start
        Dim frm As HidCmd.FrmLogo
        frm = New HidCmd.FrmLogo
        ' ShowDialog is modal, so the rest of Load waits until the splash form is closed.
        frm.ShowDialog()

        ' The size is set after the splash closes, so the main form takes its final size only
        ' then.
        Me.Height = 700
        Me.Width = 1000

        AddMacroKeyDefinitionChangedHandlers()
    End Sub

    Private Sub SetTitle()
        ' FileName is empty exactly when the document came from the template and was never saved,
        ' which the New handler sets up.
        If FileName = "" Then
            Text = Application.ProductName + " V" + Application.ProductVersion + "  " + "[New]"
        Else
            Text = Application.ProductName + " V" + Application.ProductVersion + "  " + "[" + FileName + "]"
        End If
    End Sub

    Private Sub hexBacklightAutoOffTime_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Shared by the menu item, the context-menu item and the toolbar button. It replaces the
    ''' buffer with a fresh copy of the template from the startup folder.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuNew.Click, CtxMenuItemNew.Click, btnNew.Click
        Dim Ans As MsgBoxResult
        Dim fs As System.IO.FileStream

        ' Pending edits must reach the buffer before CheckModified compares it with the file;
        ' otherwise unsaved changes in the controls would go unnoticed.
        SaveGuiToBuf()

        ' VB's And does not short-circuit, so CheckModified still runs, and opens a file, even
        ' while IsInInit is True.
        If Not IsInInit And CheckModified() = True Then
            Ans = MsgBox("Save changes to the document?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel)
            Select Case Ans
                Case MsgBoxResult.Yes
                    ' A cancelled save dialog keeps the current document, as Cancel does.
                    If Not Save() Then Exit Sub
                Case MsgBoxResult.Cancel
                    ' Cancel leaves the current document and FileName untouched.
                    Exit Sub
                Case MsgBoxResult.No       'Do nothing continue...
            End Select
        End If

        ' Clearing FileName makes SetTitle show "[New]", makes Save ask for a path, and makes
        ' CheckModified compare against the template.
        FileName = ""
        ' The template must exist next to the executable; File.Open throws if it is missing.
        fs = System.IO.File.Open(System.IO.Path.Combine(Application.StartupPath, FormatABTplFileName), IO.FileMode.Open, IO.FileAccess.Read)
        FormatABG.Load(fs)
        fs.Close()
        ' The flags are reset before LoadData, because otherwise the Basic page would keep showing
        ' the previous document's values.
        SetLoadFlags()
        tabFAB.SelectedIndex = 0
        LoadData("Basic")
        SetTitle()
    End Sub

    ''' <summary>
    ''' Save calls SaveGuiToBuf again itself. It asks for a path only when FileName is empty,
    ''' otherwise it overwrites the current file.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuSave.Click, CtxMenuItemSave.Click, btnSave.Click
        SaveGuiToBuf()
        Save()
        SetTitle()
    End Sub

    ''' <summary>
    ''' Same prompt-then-replace flow as New, but the buffer is filled from a file the user picks.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuOpen.Click, CtxMenuItemOpen.Click, btnOpen.Click

        SaveGuiToBuf()

        If CheckModified() = True Then
            Dim Ans As MsgBoxResult
            Ans = MsgBox("Save changes to the document?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel)
            Select Case Ans
                Case MsgBoxResult.Yes
                    If Not Save() Then Exit Sub
                Case MsgBoxResult.No       'Do nothing continue...
                Case MsgBoxResult.Cancel : Exit Sub
            End Select
        End If
        ' Shows the dialog again until the chosen path exists. Cancel at any time leaves the
        ' current document loaded.
        While True
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            ElseIf System.IO.File.Exists(OpenFileDialog1.FileName) Then
                Exit While
            End If
        End While

        Dim fs As System.IO.FileStream
        ' FileName is set before loading, so later CheckModified calls compare against this file
        ' rather than the template.
        FileName = OpenFileDialog1.FileName
        fs = System.IO.File.Open(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        FormatABG.Load(fs)
        fs.Close()
        SetLoadFlags()
        tabFAB.SelectedIndex = 0
        LoadData("Basic")
        SetTitle()
    End Sub

    ''' <summary>
    ''' Always asks for a path. FileName, and with it the title and later plain saves, changes only
    ''' when the user confirms with OK.
    ''' </summary>
    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuSaveAs.Click
        Dim fs As System.IO.FileStream

        SaveGuiToBuf()

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            FileName = SaveFileDialog1.FileName
            fs = System.IO.File.Open(FileName, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            FormatABG.Save(fs)
            fs.Close()
        End If

        SetTitle()
    End Sub

    ''' <summary>
    ''' Exit closes the form only when nothing is unsaved, when the user answers No, or when Yes
    ''' leads to a save that Save reports as done. Cancel, or cancelling the save dialog, keeps the
    ''' form open.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuExit.Click
        SaveGuiToBuf()

        If CheckModified() = True Then
            Dim Ans As MsgBoxResult
            Ans = MsgBox("Save changes to the document?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel)
            Select Case Ans
                Case MsgBoxResult.Yes
                    ' Save returns False when the user cancels its save dialog, so the form stays
                    ' open and the edits survive.
                    If Save() Then Me.Close()
                Case MsgBoxResult.No     'Do nothing continue...
                    Me.Close()
                Case MsgBoxResult.Cancel
            End Select
        Else
            Me.Close()
        End If
        SetTitle()
    End Sub

    ''' <summary>
    ''' Marks every page as not yet loaded, so the next LoadData call for each page reads the new
    ''' buffer again.
    ''' </summary>
    Private Sub SetLoadFlags()
        BasicPages_IsLoaded = False
        Matrix0Page_IsLoaded = False
        Matrix1Page_IsLoaded = False
        Matrix2Page_IsLoaded = False
        Matrix3Page_IsLoaded = False
        MacroKeysPage_IsLoaded = False
    End Sub

    ''' <summary>
    ''' Detects unsaved changes by loading a second CFormatAB from disk and comparing it with
    ''' FormatABG. A nonzero CompareTo counts as modified. For example, an untouched new document
    ''' compares against the same template it came from and reports no change, unless CompareTo
    ''' finds a difference.
    ''' </summary>
    Private Function CheckModified() As Boolean
        Dim fs As System.IO.FileStream
        Dim oFAB As CFormatAB
        oFAB = New CFormatAB

        ' An unsaved document has no file of its own, so the template that New loaded serves as
        ' the baseline.
        If FileName = "" Then
            fs = System.IO.File.Open(System.IO.Path.Combine(Application.StartupPath, FormatABTplFileName), IO.FileMode.Open, IO.FileAccess.Read)
        Else
            fs = System.IO.File.Open(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        End If

        oFAB.Load(fs)
        fs.Close()
        Return FormatABG.CompareTo(oFAB) <> 0
    End Function

    ''' <summary>
    ''' Writes FormatABG to FileName, asking for a path first when there is none. It returns False
    ''' only when that dialog is cancelled, and True after any write.
    ''' </summary>
    Private Function Save() As Boolean
        Dim fs As System.IO.FileStream

        SaveGuiToBuf()

        ' The first save of a new document fixes FileName, so later calls write to that path
        ' without asking.
        If FileName = "" Then
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                FileName = SaveFileDialog1.FileName
                fs = System.IO.File.Open(FileName, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
                FormatABG.Save(fs)
                fs.Close()
            Else
                Return False
            End If
        Else
            fs = System.IO.File.Open(FileName, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            FormatABG.Save(fs)
            fs.Close()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills the controls of one tab from FormatABG. The page key is one of "Basic", "Matrix0" to
    ''' "Matrix3" and "MacroKeys0" to "MacroKeys5"; any other string does nothing.
    ''' </summary>
    Private Sub LoadData(ByVal page As String)
        ' The Basic page covers the header, the ghost-key columns and the backlight PWM settings.
        ' It is filled once per loaded buffer, guarded by BasicPages_IsLoaded.
        If page = "Basic" And BasicPages_IsLoaded = False Then
            'Output report
            hexLengthL.Value = CByte(FormatABG.Header.Length And &HFF)
            hexLengthH.Value = CByte((FormatABG.Header.Length >> 8) And &HFF)
            hexFormatID.Value = FormatABG.Header.FormatID
            hexPadding0.Value = FormatABG.Header.Padding0
            hexPartNoL.Value = CByte(FormatABG.Header.DeviceInfo.PartNo And &HFF)
            hexPartNoH.Value = CByte((FormatABG.Header.DeviceInfo.PartNo >> 8) And &HFF)
            hexVersionL.Value = CByte(FormatABG.Header.DeviceInfo.Version And &HFF)
            hexVersionH.Value = CByte((FormatABG.Header.DeviceInfo.Version >> 8) And &HFF)
            hexRevision.Value = FormatABG.Header.DeviceInfo.Revision
            hexApplication.Value = FormatABG.Header.DeviceInfo.ApplicationType
            ' MfrData is shown as 20 separate byte controls, indexes 0 to 19.
            hexMfrData0.Value = FormatABG.Header.MfrData(0)
            hexMfrData1.Value = FormatABG.Header.MfrData(1)
            hexMfrData2.Value = FormatABG.Header.MfrData(2)
            hexMfrData3.Value = FormatABG.Header.MfrData(3)
            hexMfrData4.Value = FormatABG.Header.MfrData(4)
            hexMfrData5.Value = FormatABG.Header.MfrData(5)
            hexMfrData6.Value = FormatABG.Header.MfrData(6)
            hexMfrData7.Value = FormatABG.Header.MfrData(7)
            hexMfrData8.Value = FormatABG.Header.MfrData(8)
            hexMfrData9.Value = FormatABG.Header.MfrData(9)
            hexMfrData10.Value = FormatABG.Header.MfrData(10)
            hexMfrData11.Value = FormatABG.Header.MfrData(11)
            hexMfrData12.Value = FormatABG.Header.MfrData(12)
            hexMfrData13.Value = FormatABG.Header.MfrData(13)
            hexMfrData14.Value = FormatABG.Header.MfrData(14)
            hexMfrData15.Value = FormatABG.Header.MfrData(15)
            hexMfrData16.Value = FormatABG.Header.MfrData(16)
            hexMfrData17.Value = FormatABG.Header.MfrData(17)
            hexMfrData18.Value = FormatABG.Header.MfrData(18)
            hexMfrData19.Value = FormatABG.Header.MfrData(19)

            ' Padding1 is shown byte by byte too, indexes 0 to 43, so any value in it stays
            ' visible and editable.
            hexPadding1_0.Value = FormatABG.Header.Padding1(0)
            hexPadding1_1.Value = FormatABG.Header.Padding1(1)
            hexPadding1_2.Value = FormatABG.Header.Padding1(2)
            hexPadding1_3.Value = FormatABG.Header.Padding1(3)
            hexPadding1_4.Value = FormatABG.Header.Padding1(4)
            hexPadding1_5.Value = FormatABG.Header.Padding1(5)
            hexPadding1_6.Value = FormatABG.Header.Padding1(6)
            hexPadding1_7.Value = FormatABG.Header.Padding1(7)
            hexPadding1_8.Value = FormatABG.Header.Padding1(8)
            hexPadding1_9.Value = FormatABG.Header.Padding1(9)
            hexPadding1_10.Value = FormatABG.Header.Padding1(10)
            hexPadding1_11.Value = FormatABG.Header.Padding1(11)
            hexPadding1_12.Value = FormatABG.Header.Padding1(12)
            hexPadding1_13.Value = FormatABG.Header.Padding1(13)
            hexPadding1_14.Value = FormatABG.Header.Padding1(14)
            hexPadding1_15.Value = FormatABG.Header.Padding1(15)
            hexPadding1_16.Value = FormatABG.Header.Padding1(16)
            hexPadding1_17.Value = FormatABG.Header.Padding1(17)
            hexPadding1_18.Value = FormatABG.Header.Padding1(18)
            hexPadding1_19.Value = FormatABG.Header.Padding1(19)
            hexPadding1_20.Value = FormatABG.Header.Padding1(20)
            hexPadding1_21.Value = FormatABG.Header.Padding1(21)
            hexPadding1_22.Value = FormatABG.Header.Padding1(22)
            hexPadding1_23.Value = FormatABG.Header.Padding1(23)
            hexPadding1_24.Value = FormatABG.Header.Padding1(24)
            hexPadding1_25.Value = FormatABG.Header.Padding1(25)
            hexPadding1_26.Value = FormatABG.Header.Padding1(26)
            hexPadding1_27.Value = FormatABG.Header.Padding1(27)
            hexPadding1_28.Value = FormatABG.Header.Padding1(28)
            hexPadding1_29.Value = FormatABG.Header.Padding1(29)
            hexPadding1_30.Value = FormatABG.Header.Padding1(30)
            hexPadding1_31.Value = FormatABG.Header.Padding1(31)
            hexPadding1_32.Value = FormatABG.Header.Padding1(32)
            hexPadding1_33.Value = FormatABG.Header.Padding1(33)
            hexPadding1_34.Value = FormatABG.Header.Padding1(34)
            hexPadding1_35.Value = FormatABG.Header.Padding1(35)
            hexPadding1_36.Value = FormatABG.Header.Padding1(36)
            hexPadding1_37.Value = FormatABG.Header.Padding1(37)
            hexPadding1_38.Value = FormatABG.Header.Padding1(38)
            hexPadding1_39.Value = FormatABG.Header.Padding1(39)
            hexPadding1_40.Value = FormatABG.Header.Padding1(40)
            hexPadding1_41.Value = FormatABG.Header.Padding1(41)
            hexPadding1_42.Value = FormatABG.Header.Padding1(42)
            hexPadding1_43.Value = FormatABG.Header.Padding1(43)

            ' One ghost-disable byte per key column, columns 0 to 19.
            hexCol00GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(0)
            hexCol01GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(1)
            hexCol02GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(2)
            hexCol03GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(3)
            hexCol04GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(4)
            hexCol05GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(5)
            hexCol06GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(6)
            hexCol07GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(7)
            hexCol08GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(8)
            hexCol09GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(9)
            hexCol10GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(10)
            hexCol11GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(11)
            hexCol12GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(12)
            hexCol13GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(13)
            hexCol14GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(14)
            hexCol15GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(15)
            hexCol16GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(16)
            hexCol17GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(17)
            hexCol18GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(18)
            hexCol19GhostDisabled.Value = FormatABG.GhostDisabledFlagByte(19)

            ' Bits 8, 9 and 10 of Flags drive the three checkboxes. For example, Flags &H0500
            ' checks AutoOffEn and AutoPorOn and leaves AutoKeyOn clear.
            chkPWMAutoOffEn.Checked = (FormatABG.SFuncControl.Backlight4Pwm.Flags And &H100) <> 0
            chkPWMAutoKeyOn.Checked = (FormatABG.SFuncControl.Backlight4Pwm.Flags And &H200) <> 0
            chkPWMAutoPorOn.Checked = (FormatABG.SFuncControl.Backlight4Pwm.Flags And &H400) <> 0

            hexPWM0PeriodL.Value = CByte(FormatABG.SFuncControl.Backlight4Pwm.Pwm(0).Period And &HFF)
            hexPWM0PeriodH.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Pwm(0).Period >> 8) And &HFF)
            hexPWM0DutyL.Value = CByte(FormatABG.SFuncControl.Backlight4Pwm.Pwm(0).Duty And &HFF)
            hexPWM0DutyH.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Pwm(0).Duty >> 8) And &HFF)
            ' Only Pwm(1)'s period is shown, in the control named for channels 1 to 3; channels 2
            ' and 3 contribute only their duty values here.
            hexPWM123PeriodL.Value = CByte(FormatABG.SFuncControl.Backlight4Pwm.Pwm(1).Period And &HFF)
            hexPWM123PeriodH.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Pwm(1).Period >> 8) And &HFF)
            hexPWM1DutyL.Value = CByte(FormatABG.SFuncControl.Backlight4Pwm.Pwm(1).Duty And &HFF)
            hexPWM1DutyH.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Pwm(1).Duty >> 8) And &HFF)
            hexPWM2DutyL.Value = CByte(FormatABG.SFuncControl.Backlight4Pwm.Pwm(2).Duty And &HFF)
            hexPWM2DutyH.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Pwm(2).Duty >> 8) And &HFF)
            hexPWM3DutyL.Value = CByte(FormatABG.SFuncControl.Backlight4Pwm.Pwm(3).Duty And &HFF)
            hexPWM3DutyH.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Pwm(3).Duty >> 8) And &HFF)

            ' The 32-bit timeout is split lowest byte first. For example, &H12345678 gives L2 =
            ' &H78, L1 = &H56, H1 = &H34 and H2 = &H12.
            hexPWMAutoOffTimeL2.Value = CByte(FormatABG.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout And &HFF)
            hexPWMAutoOffTimeL1.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout >> 8) And &HFF)
            hexPWMAutoOffTimeH1.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout >> 16) And &HFF)
            hexPWMAutoOffTimeH2.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout >> 24) And &HFF)

            ' Later calls with "Basic" skip the refill until SetLoadFlags clears this flag. This
            ' keeps edits made on the page from being overwritten.
            BasicPages_IsLoaded = True
        End If

        If page = "Matrix0" And Matrix0Page_IsLoaded = False Then
            Dim ctl As Control

            ' Only key controls placed directly on the tab are reached, not ones nested inside
            ' containers.
            For Each ctl In tpgMatrix0.Controls
                If TypeOf ctl Is UCFABMatrix0Key Then
                    Dim u As UCFABMatrix0Key
                    u = ctl
                    ' Each key control fills itself through its own LoadData.
                    u.LoadData()
                End If
            Next
            ' Marked as loaded after every key control has been filled, so switching back to this
            ' tab keeps the user's edits.
            Matrix0Page_IsLoaded = True
        End If

        If page = "Matrix1" And Matrix1Page_IsLoaded = False Then
            Dim ctl As Control

            For Each ctl In tpgMatrix1.Controls
                If TypeOf ctl Is UCFABMatrix1Key Then
                    Dim u As UCFABMatrix1Key
                    u = ctl
                    u.LoadData()
                End If
            Next
            Matrix1Page_IsLoaded = True
        End If

        If page = "Matrix2" And Matrix2Page_IsLoaded = False Then
            Dim ctl As Control

            For Each ctl In tpgMatrix2.Controls
                If TypeOf ctl Is UCFABMatrix2Key Then
                    Dim u As UCFABMatrix2Key
                    u = ctl
                    u.LoadData()
                End If
            Next
            Matrix2Page_IsLoaded = True
        End If

        If page = "Matrix3" And Matrix3Page_IsLoaded = False Then
            Dim ctl As Control

            For Each ctl In tpgMatrix3.Controls
                If TypeOf ctl Is UCFABMatrix3Key Then
                    Dim u As UCFABMatrix3Key
                    u = ctl
                    u.LoadData()
                End If
            Next
            Matrix3Page_IsLoaded = True
        End If

        ' The macro-key pages have no loaded-flag check here, so every call for one of them
        ' reloads all its key controls from FormatABG.
        If page = "MacroKeys0" Then
            Dim ctl As Control

            For Each ctl In tpgMacroKeys0.Controls
                If TypeOf ctl Is UCFABMacroKey Then
                    Dim u As UCFABMacroKey
                    u = ctl
                    u.LoadData()
                End If
            Next
        End If

        ' Same reload as MacroKeys0, for the second macro tab.
        If page = "MacroKeys1" Then
            Dim ctl As Control

            For Each ctl In tpgMacroKeys1.Controls
                If TypeOf ctl Is UCFABMacroKey Then
                    Dim u As UCFABMacroKey
                    u = ctl
                    u.LoadData()
                End If
            Next
        End If

        ' Same reload, for the third macro tab.
        If page = "MacroKeys2" Then
            Dim ctl As Control

            For Each ctl In tpgMacroKeys2.Controls
                If TypeOf ctl Is UCFABMacroKey Then
                    Dim u As UCFABMacroKey
                    u = ctl
                    u.LoadData()
                End If
            Next
        End If

        ' Same reload, for the fourth macro tab.
        If page = "MacroKeys3" Then
            Dim ctl As Control

            For Each ctl In tpgMacroKeys3.Controls
                If TypeOf ctl Is UCFABMacroKey Then
                    Dim u As UCFABMacroKey
                    u = ctl
                    u.LoadData()
                End If
            Next
        End If

        ' Same reload, for the fifth macro tab.
        If page = "MacroKeys4" Then
            Dim ctl As Control

            For Each ctl In tpgMacroKeys4.Controls
                If TypeOf ctl Is UCFABMacroKey Then
                    Dim u As UCFABMacroKey
                    u = ctl
                    u.LoadData()
                End If
            Next
        End If

        ' Same reload, for the sixth and last macro tab.
        If page = "MacroKeys5" Then
            Dim ctl As Control

            For Each ctl In tpgMacroKeys5.Controls
                If TypeOf ctl Is UCFABMacroKey Then
                    Dim u As UCFABMacroKey
                    u = ctl
                    u.LoadData()
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes the Basic and backlight controls back into FormatABG, the reverse of LoadData("Basic").
    ''' The matrix and macro key controls write into FormatABG themselves.
    ''' </summary>
    Private Sub SaveGuiToBuf()
        FormatABG.Header.Length = hexLengthL.Value Or (hexLengthH.Value << 8)
        FormatABG.Header.FormatID = hexFormatID.Value
        FormatABG.Header.Padding0 = hexPadding0.Value
        FormatABG.Header.DeviceInfo.PartNo = hexPartNoL.Value Or (hexPartNoH.Value << 8)
        FormatABG.Header.DeviceInfo.Version = hexVersionL.Value Or (hexVersionH.Value << 8)
        FormatABG.Header.DeviceInfo.Revision = hexRevision.Value
        FormatABG.Header.DeviceInfo.ApplicationType = hexApplication.Value
        FormatABG.Header.MfrData(0) = hexMfrData0.Value
        FormatABG.Header.MfrData(1) = hexMfrData1.Value
        FormatABG.Header.MfrData(2) = hexMfrData2.Value
        FormatABG.Header.MfrData(3) = hexMfrData3.Value
        FormatABG.Header.MfrData(4) = hexMfrData4.Value
        FormatABG.Header.MfrData(5) = hexMfrData5.Value
        FormatABG.Header.MfrData(6) = hexMfrData6.Value
        FormatABG.Header.MfrData(7) = hexMfrData7.Value
        FormatABG.Header.MfrData(8) = hexMfrData8.Value
        FormatABG.Header.MfrData(9) = hexMfrData9.Value
        FormatABG.Header.MfrData(10) = hexMfrData10.Value
        FormatABG.Header.MfrData(11) = hexMfrData11.Value
        FormatABG.Header.MfrData(12) = hexMfrData12.Value
        FormatABG.Header.MfrData(13) = hexMfrData13.Value
        FormatABG.Header.MfrData(14) = hexMfrData14.Value
        FormatABG.Header.MfrData(15) = hexMfrData15.Value
        FormatABG.Header.MfrData(16) = hexMfrData16.Value
        FormatABG.Header.MfrData(17) = hexMfrData17.Value
        FormatABG.Header.MfrData(18) = hexMfrData18.Value
        FormatABG.Header.MfrData(19) = hexMfrData19.Value

        FormatABG.Header.Padding1(0) = hexPadding1_0.Value
        FormatABG.Header.Padding1(1) = hexPadding1_1.Value
        FormatABG.Header.Padding1(2) = hexPadding1_2.Value
        FormatABG.Header.Padding1(3) = hexPadding1_3.Value
        FormatABG.Header.Padding1(4) = hexPadding1_4.Value
        FormatABG.Header.Padding1(5) = hexPadding1_5.Value
        FormatABG.Header.Padding1(6) = hexPadding1_6.Value
        FormatABG.Header.Padding1(7) = hexPadding1_7.Value
        FormatABG.Header.Padding1(8) = hexPadding1_8.Value
        FormatABG.Header.Padding1(9) = hexPadding1_9.Value
        FormatABG.Header.Padding1(10) = hexPadding1_10.Value
        FormatABG.Header.Padding1(11) = hexPadding1_11.Value
        FormatABG.Header.Padding1(12) = hexPadding1_12.Value
        FormatABG.Header.Padding1(13) = hexPadding1_13.Value
        FormatABG.Header.Padding1(14) = hexPadding1_14.Value
        FormatABG.Header.Padding1(15) = hexPadding1_15.Value
        FormatABG.Header.Padding1(16) = hexPadding1_16.Value
        FormatABG.Header.Padding1(17) = hexPadding1_17.Value
        FormatABG.Header.Padding1(18) = hexPadding1_18.Value
        FormatABG.Header.Padding1(19) = hexPadding1_19.Value
        FormatABG.Header.Padding1(20) = hexPadding1_20.Value
        FormatABG.Header.Padding1(21) = hexPadding1_21.Value
        FormatABG.Header.Padding1(22) = hexPadding1_22.Value
        FormatABG.Header.Padding1(23) = hexPadding1_23.Value
        FormatABG.Header.Padding1(24) = hexPadding1_24.Value
        FormatABG.Header.Padding1(25) = hexPadding1_25.Value
        FormatABG.Header.Padding1(26) = hexPadding1_26.Value
        FormatABG.Header.Padding1(27) = hexPadding1_27.Value
        FormatABG.Header.Padding1(28) = hexPadding1_28.Value
        FormatABG.Header.Padding1(29) = hexPadding1_29.Value
        FormatABG.Header.Padding1(30) = hexPadding1_30.Value
        FormatABG.Header.Padding1(31) = hexPadding1_31.Value
        FormatABG.Header.Padding1(32) = hexPadding1_32.Value
        FormatABG.Header.Padding1(33) = hexPadding1_33.Value
        FormatABG.Header.Padding1(34) = hexPadding1_34.Value
        FormatABG.Header.Padding1(35) = hexPadding1_35.Value
        FormatABG.Header.Padding1(36) = hexPadding1_36.Value
        FormatABG.Header.Padding1(37) = hexPadding1_37.Value
        FormatABG.Header.Padding1(38) = hexPadding1_38.Value
        FormatABG.Header.Padding1(39) = hexPadding1_39.Value
        FormatABG.Header.Padding1(40) = hexPadding1_40.Value
        FormatABG.Header.Padding1(41) = hexPadding1_41.Value
        FormatABG.Header.Padding1(42) = hexPadding1_42.Value
        FormatABG.Header.Padding1(43) = hexPadding1_43.Value

        FormatABG.GhostDisabledFlagByte(0) = hexCol00GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(1) = hexCol01GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(2) = hexCol02GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(3) = hexCol03GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(4) = hexCol04GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(5) = hexCol05GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(6) = hexCol06GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(7) = hexCol07GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(8) = hexCol08GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(9) = hexCol09GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(10) = hexCol10GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(11) = hexCol11GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(12) = hexCol12GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(13) = hexCol13GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(14) = hexCol14GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(15) = hexCol15GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(16) = hexCol16GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(17) = hexCol17GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(18) = hexCol18GhostDisabled.Value
        FormatABG.GhostDisabledFlagByte(19) = hexCol19GhostDisabled.Value

        ' Only bits 8, 9 and 10 belong to the checkboxes; the other Flags bits are kept.
        FormatABG.SFuncControl.Backlight4Pwm.Flags = FormatABG.SFuncControl.Backlight4Pwm.Flags And Not &H700UI
        If chkPWMAutoOffEn.Checked Then FormatABG.SFuncControl.Backlight4Pwm.Flags = FormatABG.SFuncControl.Backlight4Pwm.Flags Or &H100UI
        If chkPWMAutoKeyOn.Checked Then FormatABG.SFuncControl.Backlight4Pwm.Flags = FormatABG.SFuncControl.Backlight4Pwm.Flags Or &H200UI
        If chkPWMAutoPorOn.Checked Then FormatABG.SFuncControl.Backlight4Pwm.Flags = FormatABG.SFuncControl.Backlight4Pwm.Flags Or &H400UI

        FormatABG.SFuncControl.Backlight4Pwm.Pwm(0).Period = hexPWM0PeriodL.Value Or (hexPWM0PeriodH.Value << 8)
        FormatABG.SFuncControl.Backlight4Pwm.Pwm(0).Duty = hexPWM0DutyL.Value Or (hexPWM0DutyH.Value << 8)
        FormatABG.SFuncControl.Backlight4Pwm.Pwm(1).Period = hexPWM123PeriodL.Value Or (hexPWM123PeriodH.Value << 8)
        FormatABG.SFuncControl.Backlight4Pwm.Pwm(1).Duty = hexPWM1DutyL.Value Or (hexPWM1DutyH.Value << 8)
        FormatABG.SFuncControl.Backlight4Pwm.Pwm(2).Duty = hexPWM2DutyL.Value Or (hexPWM2DutyH.Value << 8)
        FormatABG.SFuncControl.Backlight4Pwm.Pwm(3).Duty = hexPWM3DutyL.Value Or (hexPWM3DutyH.Value << 8)

        FormatABG.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout = hexPWMAutoOffTimeL2.Value Or (hexPWMAutoOffTimeL1.Value << 8) _
            Or (hexPWMAutoOffTimeH1.Value << 16) Or (hexPWMAutoOffTimeH2.Value << 24)
    End Sub

    Private Sub hexPWM0PeriodH_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles hexPWM0PeriodH.Load
        hexPWM0PeriodH.Value = CByte((FormatABG.SFuncControl.Backlight4Pwm.Pwm(0).Period >> 8) And &HFF)
    End Sub

    ' Each page's Tag holds the key LoadData fills it with.
    Private Sub tabFAB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFAB.SelectedIndexChanged
        If tabFAB.SelectedTab IsNot Nothing Then LoadData(tabFAB.SelectedTab.Tag)
    End Sub

    Private Sub AddMacroKeyDefinitionChangedHandlers()
        Dim ctl As Control

        For Each tpg As TabPage In New TabPage() {tpgMacroKeys0, tpgMacroKeys1, tpgMacroKeys2, tpgMacroKeys3, tpgMacroKeys4, tpgMacroKeys5}
            For Each ctl In tpg.Controls
                If TypeOf ctl Is UCFABMacroKey Then
                    AddHandler CType(ctl, UCFABMacroKey).DefinitionChanged, AddressOf UcfabMacroKey_DefinitionChanged
                End If
            Next
        Next
    End Sub

    ' Reloads the page of the key whose entry the Edit dialog changed.
    Private Sub UcfabMacroKey_DefinitionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadData(CType(sender, Control).Parent.Tag)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim frm As New HidCmd.FrmLogo
        frm.ShowDialog()
    End Sub

    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        If ImportFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ImportMatrices(ImportFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Copies Matrix0 to Matrix3 of the image in the file into FormatABG and shows them again.
    ''' </summary>
    Private Sub ImportMatrices(ByVal path As String)
        Dim fs As System.IO.FileStream
        Dim oFAB As New CFormatAB

        fs = System.IO.File.Open(path, IO.FileMode.Open, IO.FileAccess.Read)
        oFAB.Load(fs)
        fs.Close()
        FormatABG.Matrix0 = oFAB.Matrix0
        FormatABG.Matrix1 = oFAB.Matrix1
        FormatABG.Matrix2 = oFAB.Matrix2
        FormatABG.Matrix3 = oFAB.Matrix3
        Matrix0Page_IsLoaded = False
        Matrix1Page_IsLoaded = False
        Matrix2Page_IsLoaded = False
        Matrix3Page_IsLoaded = False
        LoadData(tabFAB.SelectedTab.Tag)
    End Sub

End Class
