''' <summary>
''' Shows one entry of Common.FormatABG.ScanCodeTable, chosen by the integer in Tag, as a function
''' key, a macro key or a normal key, each on its own panel. Load stacks the three panels in one
''' spot and calls LoadData, which reads the entry's Flag to choose and fill exactly one panel.
''' LoadData does nothing while Tag is Nothing, so a Tag set after Load shows only when LoadData is
''' called again. The Edit button passes the same entry to FrmEditMacroFunc and, on OK, reloads and
''' raises DefinitionChanged.
''' </summary>
Public Class UCFABMacroKey
    Private IsInInit As Boolean

    ''' <summary>
    ''' Raised after the Edit dialog has changed this key's entry.
    ''' </summary>
    Public Event DefinitionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub UCFABMacroKey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All three panels share pnlMacro's position, so LoadData switches the layout only by
        ' toggling Visible.
        pnlFunction.Left = pnlMacro.Left
        pnlFunction.Top = pnlMacro.Top
        pnlNormal.Left = pnlMacro.Left
        pnlNormal.Top = pnlMacro.Top

        LoadData()
    End Sub

    Public Sub LoadData()
        If Me.Tag Is Nothing Then
            Exit Sub
        End If
        ' Any exception, such as a Tag that is not a number, ends the update silently and keeps
        ' the labels already set.
        Try
            With Common.FormatABG.ScanCodeTable(CInt(Me.Tag))
                lblSKeyName.Text = "Key " & Me.Tag & " (" & Common.FormatABG.SKKeyName(CInt(Me.Tag)) & ")"
                ' The top two bits of Flag pick the mode: 01 is a function key, 10 a macro, and 00
                ' or 11 a normal key; for example, Flag &H5x gives &H40.
                If (.Flag And &HC0) = &H40 Then
                    '====================
                    'If it is function key
                    '====================

                    'Top Levels
                    lblControl.Text = Hex(.USBCode1)
                    lblFunc0.Text = Common.FormatABG.SKFuncName(.USBCode0)
                    lblFunc1.Text = Common.FormatABG.SKFuncName(.PS2Set1Code)
                    lblFunc2.Text = Common.FormatABG.SKFuncName(.PS2Set2Code)
                    lblFunc3.Text = Common.FormatABG.SKFuncName(.PS2Set3Code)
                    pnlFunction.Visible = True
                    pnlMacro.Visible = False
                    pnlNormal.Visible = False

                ElseIf (.Flag And &HC0) = &H80 Then
                    '=====================
                    'Macro Forward
                    '=====================
                    Select Case .Flag And &H30
                        ' Bits &H30 pick the macro variant; only &H30 gives MacroCont, which hides
                        ' the Edit button.
                        Case 0
                            lblMacro.Text = "Macro"
                        Case &H10
                            lblMacro.Text = "Macro(@Press)"
                        Case &H20
                            lblMacro.Text = "Macro(@Release)"
                        Case Else
                            lblMacro.Text = "MacroCont"
                            'Can not be edit
                            btnEdit.Visible = False
                    End Select

                    'Top Level
                    lblKey0.Text = Common.FormatABG.SKKeyName(.USBCode1)
                    lblKey1.Text = Common.FormatABG.SKKeyName(.USBCode0)
                    lblKey2.Text = Common.FormatABG.SKKeyName(.PS2Set1Code)
                    lblKey3.Text = Common.FormatABG.SKKeyName(.PS2Set2Code)
                    lblKey4.Text = Common.FormatABG.SKKeyName(.PS2Set3Code)

                    'Make Current Layout
                    pnlFunction.Visible = False
                    pnlMacro.Visible = True
                    pnlNormal.Visible = False
                Else
                    '=====================
                    'Normal key
                    '=====================

                    'Control
                    lblNormalControl.Text = Hex(.Flag)
                    ' The top two bits of USBCode1 name the page, and its low six bits lead the
                    ' code; USBCode1 &H45 with USBCode0 &H1A shows "Pg1 - 51A". Hex adds no
                    ' leading zeros, so USBCode0 &H05 shows as "5".
                    Select Case .USBCode1 And &HC0
                        Case 0
                            lblUSBCode.Text = "Pg7"
                        Case &H40
                            lblUSBCode.Text = "Pg1"
                        Case &H80
                            lblUSBCode.Text = "PgC"
                        Case Else
                            lblUSBCode.Text = ""
                    End Select
                    lblUSBCode.Text = lblUSBCode.Text & " - " & Hex(.USBCode1 And &H3F) & (Hex(.USBCode0))

                    'PS2 Set3
                    If (.Flag And &H40) Then
                        ' Here the top bits of Flag are 00 or 11, so the E0 prefix for Set 3
                        ' appears only when both bits are set.
                        lblPS2Set3Code.Text = "E0 " & Hex(.PS2Set3Code)
                    Else
                        lblPS2Set3Code.Text = Hex(.PS2Set3Code)
                    End If

                    'PS2 Set1 and 2
                    If (.Flag And &H08) Then
                        ' Flag bit &H08 adds the E0 prefix to both Set 1 and Set 2.
                        lblPS2Set1Code.Text = "E0 " & Hex(.PS2Set1Code)
                        lblPS2Set2Code.Text = "E0 " & Hex(.PS2Set2Code)
                    Else
                        lblPS2Set1Code.Text = Hex(.PS2Set1Code)
                        lblPS2Set2Code.Text = Hex(.PS2Set2Code)
                    End If

                    'Make Current Layout
                    pnlFunction.Visible = False
                    pnlMacro.Visible = False
                    pnlNormal.Visible = True
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim xForm As New FrmEditMacroFunc
        ' The dialog gets the table entry itself, and LoadData later reads it back from the table.
        xForm.ScanCodeEntry = Common.FormatABG.ScanCodeTable(CInt(Me.Tag))
        If xForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            LoadData()
            RaiseEvent DefinitionChanged(Me, System.EventArgs.Empty)
        End If
        ' The dialog is disposed whether or not OK was chosen.
        xForm.Dispose()
    End Sub
End Class
