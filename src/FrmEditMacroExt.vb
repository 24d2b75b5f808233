''' <summary>
''' Edits one keyboard macro stored across up to three scan-code entries, showing each macro key as
''' a dropdown whose selected index is the key's position in the SKKeyName table. Load reads the
''' macro type and key count from the high and low nibbles of the first entry's Flag, clamps the
''' count to the entries that exist, and fills the dropdowns; the macro-type dropdown then shows
''' either 5 or 15 key slots. On an OK close the entries are zeroed and rewritten in place from the
''' dropdowns, so ScanCodeEntry must be filled before the form loads and read back after it closes.
''' OriginalMacroKeyNumber carries the loaded key count from Load to FormClosed.
''' </summary>
Public Class FrmEditMacroExt
    ''' <summary>
    ''' Only slots 0 to 2 are read or written; slot 0 holds the Flag byte plus keys 1 to 5, slot 1
    ''' holds keys 6 to 11 in all six fields, and slot 2 holds keys 12 to 15 in its first four
    ''' fields. A Nothing in slot 1 or 2 caps the macro length and disables the matching dropdowns.
    ''' </summary>
    Public ScanCodeEntry(5) As CFormatAB.CScanCodeEntry

    ''' <summary>
    ''' Key count as loaded and clamped by Load; FormClosed uses it to decide which extra slots held
    ''' old keys and must be zeroed.
    ''' </summary>
    Private OriginalMacroKeyNumber As Byte

    ''' <summary>
    ''' Rewrites the entries only when the dialog closes with OK. The key count is the position of
    ''' the last dropdown not on index 0, so blanks inside the sequence are kept as index-0 keys
    ''' while trailing blanks are dropped.
    ''' </summary>
    Private Sub FrmEditMacroExt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim NewMacroKeyNumber As Integer


        ' A missing first entry means Load already closed the form with Cancel, and there is
        ' nothing to write.
        If ScanCodeEntry(0) Is Nothing Then Exit Sub
        If DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' With rbMacroKey unchecked the count stays 0, so the Flag is written with a zero low
        ' nibble while the key fields still copy the dropdowns.
        If rbMacroKey.Checked = True Then

            ' Walks down from the last dropdown; each index-0 dropdown lowers the count by one
            ' until a non-zero one stops the descent. Example: only cboKey0 and cboKey2 set gives
            ' 3, and all blank gives 0.
            NewMacroKeyNumber = 15
            If cboKey14.SelectedIndex = 0 Then
                NewMacroKeyNumber = 14
                If cboKey13.SelectedIndex = 0 Then
                    NewMacroKeyNumber = 13
                    If cboKey12.SelectedIndex = 0 Then
                        NewMacroKeyNumber = 12
                        If cboKey11.SelectedIndex = 0 Then
                            NewMacroKeyNumber = 11
                            If cboKey10.SelectedIndex = 0 Then
                                NewMacroKeyNumber = 10
                                If cboKey9.SelectedIndex = 0 Then
                                    NewMacroKeyNumber = 9
                                    If cboKey8.SelectedIndex = 0 Then
                                        NewMacroKeyNumber = 8
                                        If cboKey7.SelectedIndex = 0 Then
                                            NewMacroKeyNumber = 7
                                            If cboKey6.SelectedIndex = 0 Then
                                                NewMacroKeyNumber = 6
                                                If cboKey5.SelectedIndex = 0 Then
                                                    NewMacroKeyNumber = 5
                                                    If cboKey4.SelectedIndex = 0 Then
                                                        NewMacroKeyNumber = 4
                                                        If cboKey3.SelectedIndex = 0 Then
                                                            NewMacroKeyNumber = 3
                                                            If cboKey2.SelectedIndex = 0 Then
                                                                NewMacroKeyNumber = 2
                                                                If cboKey1.SelectedIndex = 0 Then
                                                                    NewMacroKeyNumber = 1
                                                                    If cboKey0.SelectedIndex = 0 Then
                                                                        NewMacroKeyNumber = 0
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Zeroing uses the loaded count, not the new one, so a macro that shrinks leaves no stale
        ' keys in slots 1 or 2. Load clamps that count to 5 or 11 when slot 1 or 2 is Nothing,
        ' which keeps these lines from touching a missing slot.
        If OriginalMacroKeyNumber >= 12 Then
            ScanCodeEntry(2).Flag = 0
            ScanCodeEntry(2).USBCode1 = 0
            ScanCodeEntry(2).USBCode0 = 0
            ScanCodeEntry(2).PS2Set1Code = 0
            ScanCodeEntry(2).PS2Set2Code = 0
            ScanCodeEntry(2).PS2Set3Code = 0
        End If
        If OriginalMacroKeyNumber >= 6 Then
            ScanCodeEntry(1).Flag = 0
            ScanCodeEntry(1).USBCode1 = 0
            ScanCodeEntry(1).USBCode0 = 0
            ScanCodeEntry(1).PS2Set1Code = 0
            ScanCodeEntry(1).PS2Set2Code = 0
            ScanCodeEntry(1).PS2Set3Code = 0
        End If
        ' Slot 0 is always cleared, so a macro type other than 0 or 1 leaves it all zero.
        ScanCodeEntry(0).Flag = 0
        ScanCodeEntry(0).USBCode1 = 0
        ScanCodeEntry(0).USBCode0 = 0
        ScanCodeEntry(0).PS2Set1Code = 0
        ScanCodeEntry(0).PS2Set2Code = 0
        ScanCodeEntry(0).PS2Set3Code = 0

        ' Type 0 packs the Flag as &H80 plus the count and uses only the five slot-0 key fields,
        ' matching the &H80 test in Load.
        If cboMacroType.SelectedIndex = 0 Then
            If NewMacroKeyNumber > 5 Then NewMacroKeyNumber = 5             'limit to 6 keys for this type.
            ' Example: three keys give 128 + 3 = 131, which Load reads back as high nibble &H80
            ' and low nibble 3.
            ScanCodeEntry(0).Flag = 128 + NewMacroKeyNumber
            ScanCodeEntry(0).USBCode1 = cboKey0.SelectedIndex
            ScanCodeEntry(0).USBCode0 = cboKey1.SelectedIndex
            ScanCodeEntry(0).PS2Set1Code = cboKey2.SelectedIndex
            ScanCodeEntry(0).PS2Set2Code = cboKey3.SelectedIndex
            ScanCodeEntry(0).PS2Set3Code = cboKey4.SelectedIndex

        ElseIf cboMacroType.SelectedIndex = 1 Then
            ' Type 1 packs the Flag as &H90 plus the count; the count is at most 15, so it fits
            ' the low nibble that Load masks with &HF.
            ScanCodeEntry(0).Flag = 144 + NewMacroKeyNumber
            ScanCodeEntry(0).USBCode1 = cboKey0.SelectedIndex
            ScanCodeEntry(0).USBCode0 = cboKey1.SelectedIndex
            ScanCodeEntry(0).PS2Set1Code = cboKey2.SelectedIndex
            ScanCodeEntry(0).PS2Set2Code = cboKey3.SelectedIndex
            ScanCodeEntry(0).PS2Set3Code = cboKey4.SelectedIndex
            ' Slot 1 is written only when the sequence reaches a sixth key and the slot exists;
            ' otherwise keys 6 to 11 are dropped even if chosen.
            If (NewMacroKeyNumber >= 6) And (ScanCodeEntry(1) IsNot Nothing) Then
                ScanCodeEntry(1).Flag = cboKey5.SelectedIndex
                ScanCodeEntry(1).USBCode1 = cboKey6.SelectedIndex
                ScanCodeEntry(1).USBCode0 = cboKey7.SelectedIndex
                ScanCodeEntry(1).PS2Set1Code = cboKey8.SelectedIndex
                ScanCodeEntry(1).PS2Set2Code = cboKey9.SelectedIndex
                ScanCodeEntry(1).PS2Set3Code = cboKey10.SelectedIndex
                ' Slot 2 holds keys 12 to 15 in its first four fields; its last two fields are
                ' zeroed because no dropdown maps to them.
                If (NewMacroKeyNumber >= 12) And (ScanCodeEntry(2) IsNot Nothing) Then
                    ScanCodeEntry(2).Flag = cboKey11.SelectedIndex
                    ScanCodeEntry(2).USBCode1 = cboKey12.SelectedIndex
                    ScanCodeEntry(2).USBCode0 = cboKey13.SelectedIndex
                    ScanCodeEntry(2).PS2Set1Code = cboKey14.SelectedIndex
                    ScanCodeEntry(2).PS2Set2Code = 0
                    ScanCodeEntry(2).PS2Set3Code = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills every dropdown with the same list so an index means the same key in each, then decodes
    ''' the first entry. Selecting index 0 first gives every dropdown a defined value before the
    ''' stored keys are applied.
    ''' </summary>
    Private Sub FrmEditMacroExt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I As Integer

        cboKey0.BeginUpdate()
        cboKey1.BeginUpdate()
        cboKey2.BeginUpdate()
        cboKey3.BeginUpdate()
        cboKey4.BeginUpdate()
        cboKey5.BeginUpdate()
        cboKey6.BeginUpdate()
        cboKey7.BeginUpdate()
        cboKey8.BeginUpdate()
        cboKey9.BeginUpdate()
        cboKey10.BeginUpdate()
        cboKey11.BeginUpdate()
        cboKey12.BeginUpdate()
        cboKey13.BeginUpdate()
        cboKey14.BeginUpdate()
        ' One item is added per table position, including Nothing names, so item index equals
        ' table index and stored key bytes can be used as SelectedIndex directly.
        For I = 0 To Common.FormatABG.SKKeyName.Length - 1
            If Common.FormatABG.SKKeyName(I) IsNot Nothing Then
                cboKey0.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey1.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey2.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey3.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey4.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey5.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey6.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey7.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey8.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey9.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey10.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey11.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey12.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey13.Items.Add(Common.FormatABG.SKKeyName(I))
                cboKey14.Items.Add(Common.FormatABG.SKKeyName(I))
            Else
                ' A Nothing name becomes a placeholder with the index in hex, for example index 26
                ' becomes SKKey1A, so positions stay aligned.
                cboKey0.Items.Add("SKKey" + Hex(I))
                cboKey1.Items.Add("SKKey" + Hex(I))
                cboKey2.Items.Add("SKKey" + Hex(I))
                cboKey3.Items.Add("SKKey" + Hex(I))
                cboKey4.Items.Add("SKKey" + Hex(I))
                cboKey5.Items.Add("SKKey" + Hex(I))
                cboKey6.Items.Add("SKKey" + Hex(I))
                cboKey7.Items.Add("SKKey" + Hex(I))
                cboKey8.Items.Add("SKKey" + Hex(I))
                cboKey9.Items.Add("SKKey" + Hex(I))
                cboKey10.Items.Add("SKKey" + Hex(I))
                cboKey11.Items.Add("SKKey" + Hex(I))
                cboKey12.Items.Add("SKKey" + Hex(I))
                cboKey13.Items.Add("SKKey" + Hex(I))
                cboKey14.Items.Add("SKKey" + Hex(I))
            End If
        Next

        ' Index 0 is the blank key; FormClosed treats a trailing run of index-0 dropdowns as
        ' unused slots.
        cboKey0.SelectedIndex = 0
        cboKey1.SelectedIndex = 0
        cboKey2.SelectedIndex = 0
        cboKey3.SelectedIndex = 0
        cboKey4.SelectedIndex = 0
        cboKey5.SelectedIndex = 0
        cboKey6.SelectedIndex = 0
        cboKey7.SelectedIndex = 0
        cboKey8.SelectedIndex = 0
        cboKey9.SelectedIndex = 0
        cboKey10.SelectedIndex = 0
        cboKey11.SelectedIndex = 0
        cboKey12.SelectedIndex = 0
        cboKey13.SelectedIndex = 0
        cboKey14.SelectedIndex = 0

        cboKey0.EndUpdate()
        cboKey1.EndUpdate()
        cboKey2.EndUpdate()
        cboKey3.EndUpdate()
        cboKey4.EndUpdate()
        cboKey5.EndUpdate()
        cboKey6.EndUpdate()
        cboKey7.EndUpdate()
        cboKey8.EndUpdate()
        cboKey9.EndUpdate()
        cboKey10.EndUpdate()
        cboKey11.EndUpdate()
        cboKey12.EndUpdate()
        cboKey13.EndUpdate()
        cboKey14.EndUpdate()

        ' Without a first entry there is no Flag to decode; the form closes with Cancel, and
        ' FormClosed returns early on the same check.
        If ScanCodeEntry(0) Is Nothing Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        'differentiate the macro types
        If (ScanCodeEntry(0).Flag And &HF0) = &H90 Then
            ' High nibble &H90 is the sequence type; its low nibble is the key count.
            cboMacroType.SelectedIndex = 1
            OriginalMacroKeyNumber = (ScanCodeEntry(0).Flag And &HF)
            'SEQ At Press macro type.
            'find the total macro size
            If ScanCodeEntry(1) Is Nothing Then
                ' Without slot 1 only the five slot-0 key fields exist, so the count is capped at
                ' 5; without slot 2 it is capped at 11.
                If OriginalMacroKeyNumber > 5 Then OriginalMacroKeyNumber = 5
            ElseIf ScanCodeEntry(2) Is Nothing Then
                If OriginalMacroKeyNumber > 11 Then OriginalMacroKeyNumber = 11
            End If

            If ScanCodeEntry(2) Is Nothing Then
                cboKey11.Enabled = False
                cboKey12.Enabled = False
                cboKey13.Enabled = False
                cboKey14.Enabled = False
            End If
            If ScanCodeEntry(1) Is Nothing Then
                cboKey5.Enabled = False
                cboKey6.Enabled = False
                cboKey7.Enabled = False
                cboKey8.Enabled = False
                cboKey9.Enabled = False
                cboKey10.Enabled = False
            End If

            ' Each dropdown is loaded only when the count reaches its position, so dropdowns past
            ' the count stay at index 0. Stored bytes must be below the number of items, since
            ' SelectedIndex rejects an index outside the list.
            If OriginalMacroKeyNumber >= 1 Then cboKey0.SelectedIndex = ScanCodeEntry(0).USBCode1
            If OriginalMacroKeyNumber >= 2 Then cboKey1.SelectedIndex = ScanCodeEntry(0).USBCode0
            If OriginalMacroKeyNumber >= 3 Then cboKey2.SelectedIndex = ScanCodeEntry(0).PS2Set1Code
            If OriginalMacroKeyNumber >= 4 Then cboKey3.SelectedIndex = ScanCodeEntry(0).PS2Set2Code
            If OriginalMacroKeyNumber >= 5 Then cboKey4.SelectedIndex = ScanCodeEntry(0).PS2Set3Code
            If OriginalMacroKeyNumber >= 6 Then cboKey5.SelectedIndex = ScanCodeEntry(1).Flag
            If OriginalMacroKeyNumber >= 7 Then cboKey6.SelectedIndex = ScanCodeEntry(1).USBCode1
            If OriginalMacroKeyNumber >= 8 Then cboKey7.SelectedIndex = ScanCodeEntry(1).USBCode0
            If OriginalMacroKeyNumber >= 9 Then cboKey8.SelectedIndex = ScanCodeEntry(1).PS2Set1Code
            If OriginalMacroKeyNumber >= 10 Then cboKey9.SelectedIndex = ScanCodeEntry(1).PS2Set2Code
            If OriginalMacroKeyNumber >= 11 Then cboKey10.SelectedIndex = ScanCodeEntry(1).PS2Set3Code
            If OriginalMacroKeyNumber >= 12 Then cboKey11.SelectedIndex = ScanCodeEntry(2).Flag
            If OriginalMacroKeyNumber >= 13 Then cboKey12.SelectedIndex = ScanCodeEntry(2).USBCode1
            If OriginalMacroKeyNumber >= 14 Then cboKey13.SelectedIndex = ScanCodeEntry(2).USBCode0
            If OriginalMacroKeyNumber >= 15 Then cboKey14.SelectedIndex = ScanCodeEntry(2).PS2Set1Code
        ElseIf (ScanCodeEntry(0).Flag And &HF0) = &H80 Then
            cboMacroType.SelectedIndex = 0
            ' High nibble &H80 is the make-all break-all type; the count is capped at 5 because
            ' only slot 0 stores its keys.
            OriginalMacroKeyNumber = (ScanCodeEntry(0).Flag And &HF)
            'Make All Break All Macro Type.
            'SUPPORTS a total of 6 keys.
            If OriginalMacroKeyNumber > 5 Then OriginalMacroKeyNumber = 5

            ' All five slot-0 fields are loaded whatever the count, unlike the sequence type.
            cboKey0.SelectedIndex = ScanCodeEntry(0).USBCode1
            cboKey1.SelectedIndex = ScanCodeEntry(0).USBCode0
            cboKey2.SelectedIndex = ScanCodeEntry(0).PS2Set1Code
            cboKey3.SelectedIndex = ScanCodeEntry(0).PS2Set2Code
            cboKey4.SelectedIndex = ScanCodeEntry(0).PS2Set3Code
        Else
            ' Any other Flag is shown as type 0 with count 0, so on OK neither slot 1 nor slot 2
            ' is zeroed and slot 0 is overwritten as type 0.
            cboMacroType.SelectedIndex = 0
            OriginalMacroKeyNumber = 0
        End If
        ' Applies to every macro type: a missing slot disables its dropdowns, so those keys stay
        ' at index 0 and are not saved.
        If ScanCodeEntry(1) Is Nothing Then
            cboKey5.Enabled = False
            cboKey6.Enabled = False
            cboKey7.Enabled = False
            cboKey8.Enabled = False
            cboKey9.Enabled = False
            cboKey10.Enabled = False
        End If

        If ScanCodeEntry(2) Is Nothing Then
            cboKey11.Enabled = False
            cboKey12.Enabled = False
            cboKey13.Enabled = False
            cboKey14.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Resets every dropdown to the blank key; on an OK close this yields a key count of 0 and
    ''' zeroed key fields.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        cboKey0.SelectedIndex = 0
        cboKey1.SelectedIndex = 0
        cboKey2.SelectedIndex = 0
        cboKey3.SelectedIndex = 0
        cboKey4.SelectedIndex = 0
        cboKey5.SelectedIndex = 0
        cboKey6.SelectedIndex = 0
        cboKey7.SelectedIndex = 0
        cboKey8.SelectedIndex = 0
        cboKey9.SelectedIndex = 0
        cboKey10.SelectedIndex = 0
        cboKey11.SelectedIndex = 0
        cboKey12.SelectedIndex = 0
        cboKey13.SelectedIndex = 0
        cboKey14.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Type 0 shows only the first five dropdowns, since its slot-0 fields hold at most five keys;
    ''' type 1 shows all fifteen. Hidden dropdowns keep their selection, and for type 0 they can
    ''' raise the computed count only up to the clamp of 5 in FormClosed.
    ''' </summary>
    Private Sub cboMacroType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMacroType.SelectedIndexChanged
        Select Case cboMacroType.SelectedIndex
            Case 0
                cboKey5.Visible = False
                cboKey6.Visible = False
                cboKey7.Visible = False
                cboKey8.Visible = False
                cboKey9.Visible = False
                cboKey10.Visible = False
                cboKey11.Visible = False
                cboKey12.Visible = False
                cboKey13.Visible = False
                cboKey14.Visible = False
            Case 1
                cboKey5.Visible = True
                cboKey6.Visible = True
                cboKey7.Visible = True
                cboKey8.Visible = True
                cboKey9.Visible = True
                cboKey10.Visible = True
                cboKey11.Visible = True
                cboKey12.Visible = True
                cboKey13.Visible = True
                cboKey14.Visible = True
        End Select
    End Sub
End Class
