<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFormatAB
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents mnuFile As ToolStripMenuItem
    Friend WithEvents mnuNew As ToolStripMenuItem
    Friend WithEvents mnuOpen As ToolStripMenuItem
    Friend WithEvents mnuSave As ToolStripMenuItem
    Friend WithEvents mnuSaveAs As ToolStripMenuItem
    Friend WithEvents mnuImport As ToolStripMenuItem
    Friend WithEvents mnuExit As ToolStripMenuItem
    Friend WithEvents mnuHelp As ToolStripMenuItem
    Friend WithEvents mnuAbout As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btnNew As ToolStripButton
    Friend WithEvents btnOpen As ToolStripButton
    Friend WithEvents btnSave As ToolStripButton
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents CtxMenuItemNew As ToolStripMenuItem
    Friend WithEvents CtxMenuItemOpen As ToolStripMenuItem
    Friend WithEvents CtxMenuItemSave As ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents ImportFileDialog1 As OpenFileDialog
    Friend WithEvents tabFAB As TabControl
    Friend WithEvents tpgBasic As TabPage
    Friend WithEvents tpgMatrix0 As TabPage
    Friend WithEvents tpgMatrix1 As TabPage
    Friend WithEvents tpgMatrix2 As TabPage
    Friend WithEvents tpgMatrix3 As TabPage
    Friend WithEvents tpgMacroKeys0 As TabPage
    Friend WithEvents tpgMacroKeys1 As TabPage
    Friend WithEvents tpgMacroKeys2 As TabPage
    Friend WithEvents tpgMacroKeys3 As TabPage
    Friend WithEvents tpgMacroKeys4 As TabPage
    Friend WithEvents tpgMacroKeys5 As TabPage
    Friend WithEvents hexFormatID As UCHexTextBox
    Friend WithEvents hexPadding0 As UCHexTextBox
    Friend WithEvents hexPartNoL As UCHexTextBox
    Friend WithEvents hexPartNoH As UCHexTextBox
    Friend WithEvents hexMfrData0 As UCHexTextBox
    Friend WithEvents hexMfrData1 As UCHexTextBox
    Friend WithEvents hexCol00GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol01GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol02GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol03GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol04GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol05GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol06GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol07GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol08GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol09GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol10GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol11GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol12GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol13GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol14GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol15GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol16GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol17GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol18GhostDisabled As UCHexTextBox
    Friend WithEvents hexCol19GhostDisabled As UCHexTextBox
    Friend WithEvents chkPWMAutoKeyOn As CheckBox

    'Lays out every control that the form's code uses. The key controls of the matrix and macro
    'pages are made in loops; the fields declared for them one by one stay unassigned.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim macroPages() As TabPage
        Dim key As UCFABMacroKey
        Dim i As Integer

        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'MenuStrip1, ToolStrip1, ContextMenuStrip1
        '
        Me.mnuNew = New ToolStripMenuItem("&New")
        Me.mnuOpen = New ToolStripMenuItem("&Open...")
        Me.mnuSave = New ToolStripMenuItem("&Save")
        Me.mnuSaveAs = New ToolStripMenuItem("Save &As...")
        Me.mnuImport = New ToolStripMenuItem("&Import Matrix0 to Matrix3...")
        Me.mnuExit = New ToolStripMenuItem("E&xit")
        Me.mnuFile = New ToolStripMenuItem("&File", Nothing, Me.mnuNew, Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuImport, Me.mnuExit)
        Me.mnuAbout = New ToolStripMenuItem("&About...")
        Me.mnuHelp = New ToolStripMenuItem("&Help", Nothing, Me.mnuAbout)
        Me.MenuStrip1 = New MenuStrip()
        Me.MenuStrip1.Items.AddRange(New ToolStripItem() {Me.mnuFile, Me.mnuHelp})
        Me.btnNew = New ToolStripButton("New")
        Me.btnOpen = New ToolStripButton("Open")
        Me.btnSave = New ToolStripButton("Save")
        Me.ToolStrip1 = New ToolStrip()
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.btnNew, Me.btnOpen, Me.btnSave})
        Me.CtxMenuItemNew = New ToolStripMenuItem("New")
        Me.CtxMenuItemOpen = New ToolStripMenuItem("Open...")
        Me.CtxMenuItemSave = New ToolStripMenuItem("Save")
        Me.ContextMenuStrip1 = New ContextMenuStrip(Me.components)
        Me.ContextMenuStrip1.Items.AddRange(New ToolStripItem() {Me.CtxMenuItemNew, Me.CtxMenuItemOpen, Me.CtxMenuItemSave})
        Me.OpenFileDialog1 = New OpenFileDialog()
        Me.SaveFileDialog1 = New SaveFileDialog()
        Me.ImportFileDialog1 = New OpenFileDialog()
        '
        'tabFAB; each page's Tag is the key that LoadData fills it with
        '
        Me.tabFAB = New TabControl()
        Me.tabFAB.Dock = DockStyle.Fill
        Me.tpgBasic = AddPage("Basic", "Basic")
        Me.tpgSFunc = AddPage("Backlight PWM", "Basic")
        Me.tpgMatrix0 = AddPage("Matrix0", "Matrix0")
        Me.tpgMatrix1 = AddPage("Matrix1", "Matrix1")
        Me.tpgMatrix2 = AddPage("Matrix2", "Matrix2")
        Me.tpgMatrix3 = AddPage("Matrix3", "Matrix3")
        Me.tpgMacroKeys0 = AddPage("MacroKeys0", "MacroKeys0")
        Me.tpgMacroKeys1 = AddPage("MacroKeys1", "MacroKeys1")
        Me.tpgMacroKeys2 = AddPage("MacroKeys2", "MacroKeys2")
        Me.tpgMacroKeys3 = AddPage("MacroKeys3", "MacroKeys3")
        Me.tpgMacroKeys4 = AddPage("MacroKeys4", "MacroKeys4")
        Me.tpgMacroKeys5 = AddPage("MacroKeys5", "MacroKeys5")
        '
        'Basic and backlight fields
        '
        Me.hexLengthL = PlaceField(Me.tpgBasic, New UCHexTextBox, "Length L")
        Me.hexLengthH = PlaceField(Me.tpgBasic, New UCHexTextBox, "Length H")
        Me.hexFormatID = PlaceField(Me.tpgBasic, New UCHexTextBox, "Format ID")
        Me.hexPadding0 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding0")
        Me.hexPartNoL = PlaceField(Me.tpgBasic, New UCHexTextBox, "Part No L")
        Me.hexPartNoH = PlaceField(Me.tpgBasic, New UCHexTextBox, "Part No H")
        Me.hexVersionL = PlaceField(Me.tpgBasic, New UCHexTextBox, "Version L")
        Me.hexVersionH = PlaceField(Me.tpgBasic, New UCHexTextBox, "Version H")
        Me.hexRevision = PlaceField(Me.tpgBasic, New UCHexTextBox, "Revision")
        Me.hexApplication = PlaceField(Me.tpgBasic, New UCHexTextBox, "Application")
        Me.hexMfrData0 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData0")
        Me.hexMfrData1 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData1")
        Me.hexMfrData2 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData2")
        Me.hexMfrData3 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData3")
        Me.hexMfrData4 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData4")
        Me.hexMfrData5 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData5")
        Me.hexMfrData6 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData6")
        Me.hexMfrData7 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData7")
        Me.hexMfrData8 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData8")
        Me.hexMfrData9 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData9")
        Me.hexMfrData10 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData10")
        Me.hexMfrData11 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData11")
        Me.hexMfrData12 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData12")
        Me.hexMfrData13 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData13")
        Me.hexMfrData14 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData14")
        Me.hexMfrData15 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData15")
        Me.hexMfrData16 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData16")
        Me.hexMfrData17 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData17")
        Me.hexMfrData18 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData18")
        Me.hexMfrData19 = PlaceField(Me.tpgBasic, New UCHexTextBox, "MfrData19")
        Me.hexPadding1_0 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_0")
        Me.hexPadding1_1 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_1")
        Me.hexPadding1_2 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_2")
        Me.hexPadding1_3 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_3")
        Me.hexPadding1_4 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_4")
        Me.hexPadding1_5 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_5")
        Me.hexPadding1_6 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_6")
        Me.hexPadding1_7 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_7")
        Me.hexPadding1_8 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_8")
        Me.hexPadding1_9 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_9")
        Me.hexPadding1_10 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_10")
        Me.hexPadding1_11 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_11")
        Me.hexPadding1_12 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_12")
        Me.hexPadding1_13 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_13")
        Me.hexPadding1_14 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_14")
        Me.hexPadding1_15 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_15")
        Me.hexPadding1_16 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_16")
        Me.hexPadding1_17 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_17")
        Me.hexPadding1_18 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_18")
        Me.hexPadding1_19 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_19")
        Me.hexPadding1_20 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_20")
        Me.hexPadding1_21 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_21")
        Me.hexPadding1_22 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_22")
        Me.hexPadding1_23 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_23")
        Me.hexPadding1_24 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_24")
        Me.hexPadding1_25 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_25")
        Me.hexPadding1_26 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_26")
        Me.hexPadding1_27 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_27")
        Me.hexPadding1_28 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_28")
        Me.hexPadding1_29 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_29")
        Me.hexPadding1_30 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_30")
        Me.hexPadding1_31 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_31")
        Me.hexPadding1_32 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_32")
        Me.hexPadding1_33 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_33")
        Me.hexPadding1_34 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_34")
        Me.hexPadding1_35 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_35")
        Me.hexPadding1_36 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_36")
        Me.hexPadding1_37 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_37")
        Me.hexPadding1_38 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_38")
        Me.hexPadding1_39 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_39")
        Me.hexPadding1_40 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_40")
        Me.hexPadding1_41 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_41")
        Me.hexPadding1_42 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_42")
        Me.hexPadding1_43 = PlaceField(Me.tpgBasic, New UCHexTextBox, "Padding1_43")
        Me.hexCol00GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col00 Ghost Disabled")
        Me.hexCol01GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col01 Ghost Disabled")
        Me.hexCol02GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col02 Ghost Disabled")
        Me.hexCol03GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col03 Ghost Disabled")
        Me.hexCol04GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col04 Ghost Disabled")
        Me.hexCol05GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col05 Ghost Disabled")
        Me.hexCol06GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col06 Ghost Disabled")
        Me.hexCol07GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col07 Ghost Disabled")
        Me.hexCol08GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col08 Ghost Disabled")
        Me.hexCol09GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col09 Ghost Disabled")
        Me.hexCol10GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col10 Ghost Disabled")
        Me.hexCol11GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col11 Ghost Disabled")
        Me.hexCol12GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col12 Ghost Disabled")
        Me.hexCol13GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col13 Ghost Disabled")
        Me.hexCol14GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col14 Ghost Disabled")
        Me.hexCol15GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col15 Ghost Disabled")
        Me.hexCol16GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col16 Ghost Disabled")
        Me.hexCol17GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col17 Ghost Disabled")
        Me.hexCol18GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col18 Ghost Disabled")
        Me.hexCol19GhostDisabled = PlaceField(Me.tpgBasic, New UCHexTextBox, "Col19 Ghost Disabled")
        Me.chkPWMAutoOffEn = PlaceField(Me.tpgSFunc, New CheckBox, "PWM Auto Off En")
        Me.chkPWMAutoKeyOn = PlaceField(Me.tpgSFunc, New CheckBox, "PWM Auto Key On")
        Me.chkPWMAutoPorOn = PlaceField(Me.tpgSFunc, New CheckBox, "PWM Auto Por On")
        Me.hexPWM0PeriodL = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM0 Period L")
        Me.hexPWM0PeriodH = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM0 Period H")
        Me.hexPWM0DutyL = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM0 Duty L")
        Me.hexPWM0DutyH = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM0 Duty H")
        Me.hexPWM123PeriodL = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM1-3 Period L")
        Me.hexPWM123PeriodH = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM1-3 Period H")
        Me.hexPWM1DutyL = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM1 Duty L")
        Me.hexPWM1DutyH = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM1 Duty H")
        Me.hexPWM2DutyL = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM2 Duty L")
        Me.hexPWM2DutyH = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM2 Duty H")
        Me.hexPWM3DutyL = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM3 Duty L")
        Me.hexPWM3DutyH = PlaceField(Me.tpgSFunc, New UCHexTextBox, "PWM3 Duty H")
        Me.hexPWMAutoOffTimeL2 = PlaceField(Me.tpgSFunc, New UCHexTextBox, "Auto Off Time L2")
        Me.hexPWMAutoOffTimeL1 = PlaceField(Me.tpgSFunc, New UCHexTextBox, "Auto Off Time L1")
        Me.hexPWMAutoOffTimeH1 = PlaceField(Me.tpgSFunc, New UCHexTextBox, "Auto Off Time H1")
        Me.hexPWMAutoOffTimeH2 = PlaceField(Me.tpgSFunc, New UCHexTextBox, "Auto Off Time H2")
        '
        'Matrix pages: 20 columns of 8 keys, Tag the entry's index in two hex digits
        '
        AddMatrixKeys(Of UCFABMatrix0Key)(Me.tpgMatrix0)
        AddMatrixKeys(Of UCFABMatrix1Key)(Me.tpgMatrix1)
        AddMatrixKeys(Of UCFABMatrix2Key)(Me.tpgMatrix2)
        AddMatrixKeys(Of UCFABMatrix3Key)(Me.tpgMatrix3)
        '
        'Macro pages: one key per ScanCodeTable entry, Tag its decimal index, 43 to a page
        '
        macroPages = New TabPage() {Me.tpgMacroKeys0, Me.tpgMacroKeys1, Me.tpgMacroKeys2, Me.tpgMacroKeys3, Me.tpgMacroKeys4, Me.tpgMacroKeys5}
        For i = 0 To CFormatAB.conScanCodeTableSize - 1
            key = New UCFABMacroKey()
            key.Tag = CStr(i)
            key.Location = New System.Drawing.Point(0, (i Mod 43) * 93)
            macroPages(i \ 43).Controls.Add(key)
        Next
        '
        'FrmFormatAB
        '
        Me.Controls.Add(Me.tabFAB)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.MainMenuStrip = Me.MenuStrip1
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Name = "FrmFormatAB"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private Function AddPage(ByVal text As String, ByVal key As String) As TabPage
        Dim tpg As New TabPage(text)
        tpg.Tag = key
        tpg.AutoScroll = True
        Me.tabFAB.TabPages.Add(tpg)
        Return tpg
    End Function

    'Puts a Label saying which field it is, and the field's control, in the next cell of a
    'six-column grid on the page.
    Private Function PlaceField(ByVal page As Control, ByVal ctl As Control, ByVal caption As String) As Control
        Dim cell As Integer = page.Controls.Count \ 2
        Dim lbl As New Label()
        lbl.AutoSize = True
        lbl.Text = caption
        lbl.Location = New System.Drawing.Point(10 + (cell Mod 6) * 160, 13 + (cell \ 6) * 26)
        ctl.Location = New System.Drawing.Point(135 + (cell Mod 6) * 160, 10 + (cell \ 6) * 26)
        ctl.Size = New System.Drawing.Size(30, 20)
        page.Controls.Add(lbl)
        page.Controls.Add(ctl)
        Return ctl
    End Function

    Private Sub AddMatrixKeys(Of T As {Control, New})(ByVal page As TabPage)
        Dim key As Control
        Dim col, row As Integer

        For col = 0 To 19
            Dim lbl As New Label()
            lbl.AutoSize = True
            lbl.Text = "Col" & col.ToString("00")
            lbl.Location = New System.Drawing.Point(10 + col * 116, 8)
            page.Controls.Add(lbl)
            For row = 0 To 7
                key = New T()
                key.Tag = Hex(col * 8 + row).PadLeft(2, "0"c)
                key.Location = New System.Drawing.Point(10 + col * 116, 28 + row * 28)
                page.Controls.Add(key)
            Next
        Next
    End Sub

    Friend WithEvents hexVersionH As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexVersionL As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData9 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData8 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData7 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData6 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData5 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData4 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData3 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData2 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexLengthH As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexLengthL As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexApplication As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexRevision As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData19 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData18 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData17 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData16 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData15 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData14 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData13 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData12 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData11 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents hexMfrData10 As FlexKeyMatrixEditor.UCHexTextBox
    Friend WithEvents tpgSFunc As TabPage
    Friend WithEvents UcHexTextBox31 As UCHexTextBox
    Friend WithEvents Label204 As Label
    Friend WithEvents Label205 As Label
    Friend WithEvents UcHexTextBox32 As UCHexTextBox
    Friend WithEvents UcHexTextBox33 As UCHexTextBox
    Friend WithEvents UcHexTextBox34 As UCHexTextBox
    Friend WithEvents Label206 As Label
    Friend WithEvents Label207 As Label
    Friend WithEvents Label210 As Label
    Friend WithEvents Label211 As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents hexPWM123PeriodH As UCHexTextBox
    Friend WithEvents Label236 As Label
    Friend WithEvents hexPWMAutoOffTimeH2 As UCHexTextBox
    Friend WithEvents hexPWMAutoOffTimeL2 As UCHexTextBox
    Friend WithEvents hexPWM1DutyH As UCHexTextBox
    Friend WithEvents Label237 As Label
    Friend WithEvents hexPWM0DutyH As UCHexTextBox
    Friend WithEvents Label239 As Label
    Friend WithEvents hexPWM0PeriodH As UCHexTextBox
    Friend WithEvents Label241 As Label
    Friend WithEvents Label243 As Label
    Friend WithEvents UcfabMatrix0Key145 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key146 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key147 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key148 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key149 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key150 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key151 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key152 As UCFABMatrix0Key
    Friend WithEvents Label244 As Label
    Friend WithEvents UcfabMatrix0Key153 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key154 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key155 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key156 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key157 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key158 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key159 As UCFABMatrix0Key
    Friend WithEvents UcfabMatrix0Key160 As UCFABMatrix0Key
    Friend WithEvents Label245 As Label
    Friend WithEvents UcfabMatrix1Key145 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key146 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key147 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key148 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key149 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key150 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key151 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key152 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key153 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key154 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key155 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key156 As UCFABMatrix1Key
    Friend WithEvents UcfabMatrix1Key157 As UCFABMatrix1Key
End Class
