''' <summary>
''' Edits one key-table entry in three modes (macro, function or normal key), each shown on its own
''' panel. Load decodes the entry's Flag byte into the matching mode and fields. FormClosed encodes
''' the controls back into the same entry, but only when the dialog ends with OK. The top two Flag
''' bits pick the mode on load: &amp;H40 is a function key, &amp;H80 is a macro, and 0 or &amp;HC0
''' is a normal key. Encoding must keep that split or the entry reopens in the wrong mode.
''' </summary>
Public Class FrmEditMacroFunc
    ''' <summary>
    ''' Must be set by the caller before the form is shown. It is edited in place, so the caller
    ''' sees the changes after an OK close. If it is Nothing, Load cancels and closes the form, and
    ''' FormClosed writes nothing.
    ''' </summary>
    Public ScanCodeEntry As CFormatAB.CScanCodeEntry

    Private Sub FrmEditMacroFunc_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If ScanCodeEntry Is Nothing Then
            Exit Sub
        End If
        ' Any other result, such as Cancel or the close box, leaves ScanCodeEntry exactly as it
        ' was.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If rbMacroKey.Checked Then
                '取得长度
                Dim nKeySeqLength As Integer = 5
                ' Index 0 means an empty slot, so the length counts back from slot 4 over trailing
                ' empty slots only. For example, slots 0–2 set and slots 3–4 at 0 give 3. An empty
                ' slot with a filled slot after it still counts toward the length.
                If cboKey4.SelectedIndex = 0 Then
                    nKeySeqLength = 4
                    If cboKey3.SelectedIndex = 0 Then
                        nKeySeqLength = 3
                        If cboKey2.SelectedIndex = 0 Then
                            nKeySeqLength = 2
                            If cboKey1.SelectedIndex = 0 Then
                                nKeySeqLength = 1
                                If cboKey0.SelectedIndex = 0 Then
                                    nKeySeqLength = 0
                                End If
                            End If
                        End If
                    End If
                End If
                ' The low nibble holds the sequence length and bits &H30 hold the macro type.
                ' Length 3 with type 1 gives &H93, which Load reads back as macro (&H93 And &HC0 =
                ' &H80) with type &H10. Load does not restore the length bits; it re-derives them
                ' from the slots on the next save.
                Select Case cboMacroType.SelectedIndex
                    Case 0 'make all break all
                        ScanCodeEntry.Flag = &H80 + nKeySeqLength
                    Case 1 'Sequential all at end of make
                        ScanCodeEntry.Flag = &H90 + nKeySeqLength
                    Case 2 'Sequential all at end of break
                        ScanCodeEntry.Flag = &HA0 + nKeySeqLength
                End Select
                ' The five macro slots reuse the entry's five code fields in order. Each combo
                ' index is stored as the key number, which works because Load adds one item per
                ' table index.
                ScanCodeEntry.USBCode1 = cboKey0.SelectedIndex
                ScanCodeEntry.USBCode0 = cboKey1.SelectedIndex
                ScanCodeEntry.PS2Set1Code = cboKey2.SelectedIndex
                ScanCodeEntry.PS2Set2Code = cboKey3.SelectedIndex
                ScanCodeEntry.PS2Set3Code = cboKey4.SelectedIndex
            End If
            If rbFunctionKey.Checked Then
                ' The function-key marker. The type bits alone decide the mode on reload.
                ScanCodeEntry.Flag = &H40
                ScanCodeEntry.USBCode1 = 0
                ' USBCode1 becomes a bit mask: the low nibble is the make flags 0–3 and the high
                ' nibble is the break flags 0–3. Make0 plus Break2, for example, gives &H41.
                If chkMake0.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H1
                End If
                If chkMake1.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H2
                End If
                If chkMake2.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H4
                End If
                If chkMake3.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H8
                End If
                If chkBreak0.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H10
                End If
                If chkBreak1.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H20
                End If
                If chkBreak2.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H40
                End If
                If chkBreak3.Checked Then
                    ScanCodeEntry.USBCode1 = ScanCodeEntry.USBCode1 Or &H80
                End If
                ' The four function selections are stored as indexes into the function name table,
                ' in the same field order Load reads them.
                ScanCodeEntry.USBCode0 = cboFunc0.SelectedIndex
                ScanCodeEntry.PS2Set1Code = cboFunc1.SelectedIndex
                ScanCodeEntry.PS2Set2Code = cboFunc2.SelectedIndex
                ScanCodeEntry.PS2Set3Code = cboFunc3.SelectedIndex

            End If
            If rbNormalKey.Checked Then
                '如果是普通键，flag = 0 + shiftnumlock+E0Set3+E0Set12+NotTypematic
                '如果是普通键，inity后4位为0，usbcode的bit2,no use
                ScanCodeEntry.Flag = &H0
                ScanCodeEntry.USBCode1 = 0
                ' Set 3 E0 sets both top bits, so Load still sees a normal key and not the
                ' function-key marker &H40.
                If chkPS2Set3E0.Checked Then
                    ScanCodeEntry.Flag = ScanCodeEntry.Flag Or &HC0
                End If
                If chkPS2Set12E0.Checked Then
                    ScanCodeEntry.Flag = ScanCodeEntry.Flag Or &H8
                End If
                If chkPS2Set12NotTypematic.Checked Then
                    ScanCodeEntry.Flag = ScanCodeEntry.Flag Or &H4
                End If
                If chkPS2Set12ShiftNumlock.Checked Then
                    ScanCodeEntry.Flag = ScanCodeEntry.Flag Or &H1
                End If
                ' The page is encoded in the top two bits of USBCode1: page 7 is 0, page 1 is &H40
                ' and page C is &H80. The high code fills the rest, so page C with high code 5
                ' stores &H85. Load masks with &H3F to split these apart again.
                If rbPage1.Checked Then
                    ScanCodeEntry.USBCode1 = &H40 Or hexUSBCodeHigh.Value
                End If
                If rbPage7.Checked Then
                    ScanCodeEntry.USBCode1 = hexUSBCodeHigh.Value
                End If
                If rbPageC.Checked Then
                    ScanCodeEntry.USBCode1 = &H80 Or hexUSBCodeHigh.Value
                End If
                ScanCodeEntry.USBCode0 = hexUSBCodeLow.Value
                ScanCodeEntry.PS2Set1Code = hexPS2Set1.Value
                ScanCodeEntry.PS2Set2Code = hexPS2Set2.Value
                ScanCodeEntry.PS2Set3Code = hexPS2Set3.Value
            End If

        End If

    End Sub

    Private Sub FrmEditMacroFunc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' All three panels are stacked at the macro panel's position, and only one is made visible
        ' at a time by the CheckedChanged handlers.
        pnlFunction.Left = pnlMacro.Left
        pnlFunction.Top = pnlMacro.Top

        pnlNormal.Left = pnlMacro.Left
        pnlNormal.Top = pnlMacro.Top

        cboKey0.BeginUpdate()
        cboKey1.BeginUpdate()
        cboKey2.BeginUpdate()
        cboKey3.BeginUpdate()
        cboKey4.BeginUpdate()
        ' One item is added per table index, including unnamed ones, so a combo's SelectedIndex
        ' always equals the raw key number. Skipping Nothing entries would shift every later code.
        For i As Integer = 0 To Common.FormatABG.SKKeyName.Length - 1
            If (Common.FormatABG.SKKeyName(i) IsNot Nothing) Then
                cboKey0.Items.Add(Common.FormatABG.SKKeyName(i))
                cboKey1.Items.Add(Common.FormatABG.SKKeyName(i))
                cboKey2.Items.Add(Common.FormatABG.SKKeyName(i))
                cboKey3.Items.Add(Common.FormatABG.SKKeyName(i))
                cboKey4.Items.Add(Common.FormatABG.SKKeyName(i))
            Else
                ' Unnamed key numbers get a hex placeholder label so they can still be picked and
                ' shown.
                cboKey0.Items.Add("SKKey" + Hex(i))
                cboKey1.Items.Add("SKKey" + Hex(i))
                cboKey2.Items.Add("SKKey" + Hex(i))
                cboKey3.Items.Add("SKKey" + Hex(i))
                cboKey4.Items.Add("SKKey" + Hex(i))
            End If
        Next
        cboMacroType.SelectedIndex = 0
        cboKey0.SelectedIndex = 0
        cboKey1.SelectedIndex = 0
        cboKey2.SelectedIndex = 0
        cboKey3.SelectedIndex = 0
        cboKey4.SelectedIndex = 0
        cboKey0.EndUpdate()
        cboKey1.EndUpdate()
        cboKey2.EndUpdate()
        cboKey3.EndUpdate()
        cboKey4.EndUpdate()

        cboFunc0.BeginUpdate()
        cboFunc1.BeginUpdate()
        cboFunc2.BeginUpdate()
        cboFunc3.BeginUpdate()
        ' The function combos follow the same one-item-per-index rule as the key combos, so an
        ' index maps directly to a function number.
        For i As Integer = 0 To Common.FormatABG.SKFuncName.Length - 1
            If (Common.FormatABG.SKFuncName(i) IsNot Nothing) Then
                cboFunc0.Items.Add(Common.FormatABG.SKFuncName(i))
                cboFunc1.Items.Add(Common.FormatABG.SKFuncName(i))
                cboFunc2.Items.Add(Common.FormatABG.SKFuncName(i))
                cboFunc3.Items.Add(Common.FormatABG.SKFuncName(i))
            Else
                cboFunc0.Items.Add("null" + Hex(i))
                cboFunc1.Items.Add("null" + Hex(i))
                cboFunc2.Items.Add("null" + Hex(i))
                cboFunc3.Items.Add("null" + Hex(i))
            End If
        Next
        cboFunc0.SelectedIndex = 0
        cboFunc1.SelectedIndex = 0
        cboFunc2.SelectedIndex = 0
        cboFunc3.SelectedIndex = 0
        cboFunc0.EndUpdate()
        cboFunc1.EndUpdate()
        cboFunc2.EndUpdate()
        cboFunc3.EndUpdate()

        ' These defaults clear the normal-key controls. They remain what is shown for the modes
        ' not being edited, and what gets encoded if the user switches to normal-key mode.
        rbPage7.Checked = True
        hexUSBCodeHigh.Value = 0
        hexUSBCodeLow.Value = 0
        hexPS2Set1.Value = 0
        hexPS2Set2.Value = 0
        hexPS2Set3.Value = 0
        chkPS2Set12E0.Checked = False
        chkPS2Set12NotTypematic.Checked = False
        chkPS2Set12ShiftNumlock.Checked = False
        chkPS2Set3E0.Checked = False

        If ScanCodeEntry Is Nothing Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            ' Closing here still raises FormClosed, where the Nothing check stops any write.
            Me.Close()
        Else
            ' Only the two type bits are compared. &H40 alone means function key; the low bits,
            ' which a normal key uses for its options, are ignored here.
            If (ScanCodeEntry.Flag And &HC0) = &H40 Then
                rbFunctionKey.Checked = True
                ' Each And result is converted to Boolean, so any nonzero bit checks the box. Bit
                ' &H80, for example, checks Break3.
                chkMake0.Checked = ScanCodeEntry.USBCode1 And &H1
                chkMake1.Checked = ScanCodeEntry.USBCode1 And &H2
                chkMake2.Checked = ScanCodeEntry.USBCode1 And &H4
                chkMake3.Checked = ScanCodeEntry.USBCode1 And &H8
                chkBreak0.Checked = ScanCodeEntry.USBCode1 And &H10
                chkBreak1.Checked = ScanCodeEntry.USBCode1 And &H20
                chkBreak2.Checked = ScanCodeEntry.USBCode1 And &H40
                chkBreak3.Checked = ScanCodeEntry.USBCode1 And &H80
                cboFunc0.SelectedIndex = ScanCodeEntry.USBCode0
                cboFunc1.SelectedIndex = ScanCodeEntry.PS2Set1Code
                cboFunc2.SelectedIndex = ScanCodeEntry.PS2Set2Code
                cboFunc3.SelectedIndex = ScanCodeEntry.PS2Set3Code
            ElseIf (ScanCodeEntry.Flag And &HC0) = &H80 Then
                ' Bits &H30 select the macro type. Any other value, such as &H30, leaves the combo
                ' at the default index 0 set above.
                Select Case (ScanCodeEntry.Flag And &H30)
                    Case 0 'make all break all
                        cboMacroType.SelectedIndex = 0
                    Case &H10 'Sequential all at end of make
                        cboMacroType.SelectedIndex = 1
                    Case &H20 'Sequential all at end of break
                        cboMacroType.SelectedIndex = 2
                End Select
                rbMacroKey.Checked = True
                ' A stored code larger than the item count would make these SelectedIndex
                ' assignments throw.
                cboKey0.SelectedIndex = ScanCodeEntry.USBCode1
                cboKey1.SelectedIndex = ScanCodeEntry.USBCode0
                cboKey2.SelectedIndex = ScanCodeEntry.PS2Set1Code
                cboKey3.SelectedIndex = ScanCodeEntry.PS2Set2Code
                cboKey4.SelectedIndex = ScanCodeEntry.PS2Set3Code
            Else
                rbNormalKey.Checked = True
                ' Reaching this branch means the type bits are 0 or &HC0, so testing &H40 alone is
                ' enough to detect the Set 3 E0 option saved as &HC0.
                If ScanCodeEntry.Flag And &H40 Then
                    chkPS2Set3E0.Checked = True
                Else
                    chkPS2Set3E0.Checked = False
                End If
                If ScanCodeEntry.Flag And &H8 Then
                    chkPS2Set12E0.Checked = True
                Else
                    chkPS2Set12E0.Checked = False
                End If
                If ScanCodeEntry.Flag And &H4 Then
                    chkPS2Set12NotTypematic.Checked = True
                Else
                    chkPS2Set12NotTypematic.Checked = False
                End If
                If ScanCodeEntry.Flag And &H1 Then
                    chkPS2Set12ShiftNumlock.Checked = True
                Else
                    chkPS2Set12ShiftNumlock.Checked = False
                End If
                ' Top bits of &HC0 match no case, so the page stays at the page 7 default set
                ' earlier.
                Select Case (ScanCodeEntry.USBCode1 And &HC0) 'page
                    Case &H40 'page 1
                        rbPage1.Checked = True
                    Case &H80 'page c
                        rbPageC.Checked = True
                    Case &H0 'page 7
                        rbPage7.Checked = True
                End Select
                hexUSBCodeHigh.Value = ScanCodeEntry.USBCode1 And &H3F
                hexUSBCodeLow.Value = ScanCodeEntry.USBCode0
                hexPS2Set1.Value = ScanCodeEntry.PS2Set1Code
                hexPS2Set2.Value = ScanCodeEntry.PS2Set2Code
                hexPS2Set3.Value = ScanCodeEntry.PS2Set3Code
            End If
        End If

        ' CheckedChanged fires only on an actual change, so this call makes sure the macro panel
        ' is shown if rbMacroKey was already checked before Load ran. The other two modes got
        ' their panel from their own handlers when they were checked above.
        rbMacroKey_CheckedChanged(sender, e)

    End Sub

    ''' <summary>
    ''' This handler and the two below each act only when their own radio becomes checked. That way
    ''' the unchecking event from the previous radio cannot hide the panel that was just shown.
    ''' </summary>
    Private Sub rbMacroKey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMacroKey.CheckedChanged
        If rbMacroKey.Checked Then
            pnlMacro.Visible = True
            pnlFunction.Visible = False
            pnlNormal.Visible = False
        End If

    End Sub

    Private Sub rbFunctionKey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFunctionKey.CheckedChanged
        If rbFunctionKey.Checked Then
            pnlMacro.Visible = False
            pnlFunction.Visible = True
            pnlNormal.Visible = False
        End If
    End Sub

    Private Sub rbNormalKey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNormalKey.CheckedChanged
        If rbNormalKey.Checked Then
            pnlMacro.Visible = False
            pnlFunction.Visible = False
            pnlNormal.Visible = True
        End If
    End Sub
End Class
