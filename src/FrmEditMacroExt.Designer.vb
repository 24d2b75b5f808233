<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEditMacroExt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbMacroKey = New System.Windows.Forms.RadioButton()
        Me.pnlMacro = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboKey14 = New System.Windows.Forms.ComboBox()
        Me.cboKey13 = New System.Windows.Forms.ComboBox()
        Me.cboKey12 = New System.Windows.Forms.ComboBox()
        Me.cboKey11 = New System.Windows.Forms.ComboBox()
        Me.cboKey10 = New System.Windows.Forms.ComboBox()
        Me.cboKey9 = New System.Windows.Forms.ComboBox()
        Me.cboKey8 = New System.Windows.Forms.ComboBox()
        Me.cboKey7 = New System.Windows.Forms.ComboBox()
        Me.cboKey6 = New System.Windows.Forms.ComboBox()
        Me.cboKey5 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboKey4 = New System.Windows.Forms.ComboBox()
        Me.cboKey3 = New System.Windows.Forms.ComboBox()
        Me.cboKey2 = New System.Windows.Forms.ComboBox()
        Me.cboKey1 = New System.Windows.Forms.ComboBox()
        Me.cboKey0 = New System.Windows.Forms.ComboBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbEdit = New System.Windows.Forms.GroupBox()
        Me.cboMacroType = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlMacro.SuspendLayout()
        Me.gbEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbMacroKey
        '
        Me.rbMacroKey.AutoSize = True
        Me.rbMacroKey.Checked = True
        Me.rbMacroKey.Location = New System.Drawing.Point(25, 29)
        Me.rbMacroKey.Name = "rbMacroKey"
        Me.rbMacroKey.Size = New System.Drawing.Size(91, 17)
        Me.rbMacroKey.TabIndex = 254
        Me.rbMacroKey.TabStop = True
        Me.rbMacroKey.Text = "ExtMacro Key"
        Me.rbMacroKey.UseVisualStyleBackColor = True
        '
        'pnlMacro
        '
        Me.pnlMacro.Controls.Add(Me.Label12)
        Me.pnlMacro.Controls.Add(Me.cboMacroType)
        Me.pnlMacro.Controls.Add(Me.Label14)
        Me.pnlMacro.Controls.Add(Me.Label16)
        Me.pnlMacro.Controls.Add(Me.Label17)
        Me.pnlMacro.Controls.Add(Me.Label18)
        Me.pnlMacro.Controls.Add(Me.Label11)
        Me.pnlMacro.Controls.Add(Me.Label1)
        Me.pnlMacro.Controls.Add(Me.Label2)
        Me.pnlMacro.Controls.Add(Me.Label3)
        Me.pnlMacro.Controls.Add(Me.Label9)
        Me.pnlMacro.Controls.Add(Me.Label10)
        Me.pnlMacro.Controls.Add(Me.cboKey14)
        Me.pnlMacro.Controls.Add(Me.cboKey13)
        Me.pnlMacro.Controls.Add(Me.cboKey12)
        Me.pnlMacro.Controls.Add(Me.cboKey11)
        Me.pnlMacro.Controls.Add(Me.cboKey10)
        Me.pnlMacro.Controls.Add(Me.cboKey9)
        Me.pnlMacro.Controls.Add(Me.cboKey8)
        Me.pnlMacro.Controls.Add(Me.cboKey7)
        Me.pnlMacro.Controls.Add(Me.cboKey6)
        Me.pnlMacro.Controls.Add(Me.cboKey5)
        Me.pnlMacro.Controls.Add(Me.Label8)
        Me.pnlMacro.Controls.Add(Me.Label7)
        Me.pnlMacro.Controls.Add(Me.Label6)
        Me.pnlMacro.Controls.Add(Me.Label5)
        Me.pnlMacro.Controls.Add(Me.Label4)
        Me.pnlMacro.Controls.Add(Me.cboKey4)
        Me.pnlMacro.Controls.Add(Me.cboKey3)
        Me.pnlMacro.Controls.Add(Me.cboKey2)
        Me.pnlMacro.Controls.Add(Me.cboKey1)
        Me.pnlMacro.Controls.Add(Me.cboKey0)
        Me.pnlMacro.Location = New System.Drawing.Point(8, 17)
        Me.pnlMacro.Name = "pnlMacro"
        Me.pnlMacro.Size = New System.Drawing.Size(682, 180)
        Me.pnlMacro.TabIndex = 256
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(350, 113)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 13)
        Me.Label14.TabIndex = 287
        Me.Label14.Text = "Key 14"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(242, 113)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 13)
        Me.Label16.TabIndex = 286
        Me.Label16.Text = "Key 13"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(132, 113)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 13)
        Me.Label17.TabIndex = 285
        Me.Label17.Text = "Key 12"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(23, 113)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(40, 13)
        Me.Label18.TabIndex = 284
        Me.Label18.Text = "Key 11"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(566, 63)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 13)
        Me.Label11.TabIndex = 283
        Me.Label11.Text = "Key 10"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(460, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 282
        Me.Label1.Text = "Key 9"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(351, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 281
        Me.Label2.Text = "Key 8"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(244, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 280
        Me.Label3.Text = "Key 7"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(134, 63)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(34, 13)
        Me.Label9.TabIndex = 279
        Me.Label9.Text = "Key 6"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(25, 63)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.TabIndex = 278
        Me.Label10.Text = "Key 5"
        '
        'cboKey14
        '
        Me.cboKey14.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey14.Location = New System.Drawing.Point(352, 130)
        Me.cboKey14.Name = "cboKey14"
        Me.cboKey14.Size = New System.Drawing.Size(105, 21)
        Me.cboKey14.TabIndex = 275
        '
        'cboKey13
        '
        Me.cboKey13.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey13.Location = New System.Drawing.Point(242, 130)
        Me.cboKey13.Name = "cboKey13"
        Me.cboKey13.Size = New System.Drawing.Size(105, 21)
        Me.cboKey13.TabIndex = 274
        '
        'cboKey12
        '
        Me.cboKey12.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey12.Location = New System.Drawing.Point(134, 130)
        Me.cboKey12.Name = "cboKey12"
        Me.cboKey12.Size = New System.Drawing.Size(105, 21)
        Me.cboKey12.TabIndex = 273
        '
        'cboKey11
        '
        Me.cboKey11.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey11.Location = New System.Drawing.Point(22, 130)
        Me.cboKey11.Name = "cboKey11"
        Me.cboKey11.Size = New System.Drawing.Size(105, 21)
        Me.cboKey11.TabIndex = 272
        '
        'cboKey10
        '
        Me.cboKey10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey10.Location = New System.Drawing.Point(568, 80)
        Me.cboKey10.Name = "cboKey10"
        Me.cboKey10.Size = New System.Drawing.Size(105, 21)
        Me.cboKey10.TabIndex = 271
        '
        'cboKey9
        '
        Me.cboKey9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey9.Location = New System.Drawing.Point(459, 80)
        Me.cboKey9.Name = "cboKey9"
        Me.cboKey9.Size = New System.Drawing.Size(105, 21)
        Me.cboKey9.TabIndex = 270
        '
        'cboKey8
        '
        Me.cboKey8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey8.Location = New System.Drawing.Point(352, 80)
        Me.cboKey8.Name = "cboKey8"
        Me.cboKey8.Size = New System.Drawing.Size(105, 21)
        Me.cboKey8.TabIndex = 269
        '
        'cboKey7
        '
        Me.cboKey7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey7.Location = New System.Drawing.Point(242, 80)
        Me.cboKey7.Name = "cboKey7"
        Me.cboKey7.Size = New System.Drawing.Size(105, 21)
        Me.cboKey7.TabIndex = 268
        '
        'cboKey6
        '
        Me.cboKey6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey6.Location = New System.Drawing.Point(134, 80)
        Me.cboKey6.Name = "cboKey6"
        Me.cboKey6.Size = New System.Drawing.Size(105, 21)
        Me.cboKey6.TabIndex = 267
        '
        'cboKey5
        '
        Me.cboKey5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey5.Location = New System.Drawing.Point(23, 80)
        Me.cboKey5.Name = "cboKey5"
        Me.cboKey5.Size = New System.Drawing.Size(104, 21)
        Me.cboKey5.TabIndex = 266
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(566, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(34, 13)
        Me.Label8.TabIndex = 263
        Me.Label8.Text = "Key 4"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(459, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 13)
        Me.Label7.TabIndex = 262
        Me.Label7.Text = "Key 3"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(352, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 13)
        Me.Label6.TabIndex = 261
        Me.Label6.Text = "Key 2"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(239, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 260
        Me.Label5.Text = "Key 1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(130, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 259
        Me.Label4.Text = "Key 0"
        '
        'cboKey4
        '
        Me.cboKey4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey4.Location = New System.Drawing.Point(568, 35)
        Me.cboKey4.Name = "cboKey4"
        Me.cboKey4.Size = New System.Drawing.Size(105, 21)
        Me.cboKey4.TabIndex = 237
        '
        'cboKey3
        '
        Me.cboKey3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey3.Location = New System.Drawing.Point(459, 35)
        Me.cboKey3.Name = "cboKey3"
        Me.cboKey3.Size = New System.Drawing.Size(105, 21)
        Me.cboKey3.TabIndex = 236
        '
        'cboKey2
        '
        Me.cboKey2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey2.Location = New System.Drawing.Point(350, 35)
        Me.cboKey2.Name = "cboKey2"
        Me.cboKey2.Size = New System.Drawing.Size(105, 21)
        Me.cboKey2.TabIndex = 235
        '
        'cboKey1
        '
        Me.cboKey1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey1.Location = New System.Drawing.Point(241, 35)
        Me.cboKey1.Name = "cboKey1"
        Me.cboKey1.Size = New System.Drawing.Size(105, 21)
        Me.cboKey1.TabIndex = 234
        '
        'cboKey0
        '
        Me.cboKey0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKey0.Location = New System.Drawing.Point(132, 35)
        Me.cboKey0.Name = "cboKey0"
        Me.cboKey0.Size = New System.Drawing.Size(105, 21)
        Me.cboKey0.TabIndex = 233
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(25, 84)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 288
        Me.btnClear.Text = "C&lear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(838, 45)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 258
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(838, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 259
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gbEdit
        '
        Me.gbEdit.Controls.Add(Me.pnlMacro)
        Me.gbEdit.Location = New System.Drawing.Point(117, 12)
        Me.gbEdit.Name = "gbEdit"
        Me.gbEdit.Size = New System.Drawing.Size(696, 209)
        Me.gbEdit.TabIndex = 260
        Me.gbEdit.TabStop = False
        '
        'cboMacroType
        '
        Me.cboMacroType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMacroType.FormattingEnabled = True
        Me.cboMacroType.Items.AddRange(New Object() {"Make All Break All", "Sequential at Press"})
        Me.cboMacroType.Location = New System.Drawing.Point(22, 35)
        Me.cboMacroType.Name = "cboMacroType"
        Me.cboMacroType.Size = New System.Drawing.Size(105, 21)
        Me.cboMacroType.TabIndex = 288
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(25, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 13)
        Me.Label12.TabIndex = 289
        Me.Label12.Text = "Type"
        '
        'FrmEditMacroExt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(943, 227)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.gbEdit)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.rbMacroKey)
        Me.Name = "FrmEditMacroExt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit a Sequential Macro Key"
        Me.pnlMacro.ResumeLayout(False)
        Me.pnlMacro.PerformLayout()
        Me.gbEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbMacroKey As System.Windows.Forms.RadioButton
    Friend WithEvents pnlMacro As System.Windows.Forms.Panel
    Friend WithEvents cboKey4 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey0 As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbEdit As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboKey14 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey13 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey12 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey11 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey10 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey9 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey8 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey7 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey6 As System.Windows.Forms.ComboBox
    Friend WithEvents cboKey5 As System.Windows.Forms.ComboBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboMacroType As System.Windows.Forms.ComboBox
End Class
