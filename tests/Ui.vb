Imports System.Reflection

''' <summary>
''' Drives the program's forms as a user would, on the test's thread.
''' </summary>
Module Ui
    ''' <summary>
    ''' Shows the main window; its Load loads the template and shows the splash until it closes itself.
    ''' </summary>
    Function ShowMain() As FlexKeyMatrixEditor.FrmFormatAB
        Dim frm As New FlexKeyMatrixEditor.FrmFormatAB
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' Runs show, which opens a modal dialog, and acts on the dialog once its message loop runs.
    ''' </summary>
    Sub WithModal(ByVal show As Action, ByVal act As Action)
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 tmr.Stop()
                                 act()
                             End Sub
        tmr.Start()
        show()
        tmr.Dispose()
    End Sub

    ''' <summary>
    ''' Calls a private method of the form, for the paths behind a file dialog.
    ''' </summary>
    Sub CallPrivate(ByVal obj As Object, ByVal name As String, ParamArray args() As Object)
        obj.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Sub

    Sub Type(ByVal box As FlexKeyMatrixEditor.UCHexTextBox, ByVal text As String)
        box.txtInput.Text = text
    End Sub

    Function KeyAt(Of T As Control)(ByVal page As TabPage, ByVal tag As String) As T
        Return page.Controls.OfType(Of T)().First(Function(c) CStr(c.Tag) = tag)
    End Function

    Function TempFile() As String
        Return System.IO.Path.GetTempFileName()
    End Function

    Function LoadFile(ByVal path As String) As FlexKeyMatrixEditor.CFormatAB
        Dim f As New FlexKeyMatrixEditor.CFormatAB
        f.Load(System.IO.File.OpenRead(path))
        Return f
    End Function

    Sub SaveFile(ByVal f As FlexKeyMatrixEditor.CFormatAB, ByVal path As String)
        f.Save(System.IO.File.Create(path))
    End Sub

    ''' <summary>
    ''' Runs show and answers each dialog it opens: the first with first, every later one with
    ''' Cancel. Returns how many dialogs were answered.
    ''' </summary>
    Function AnswerDialogs(ByVal show As Action, ByVal first As DialogResult) As Integer
        Dim count = 0
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                 If dlg Is Nothing Then Return
                                 dlg.DialogResult = If(count = 0, first, DialogResult.Cancel)
                                 count += 1
                             End Sub
        tmr.Start()
        show()
        tmr.Dispose()
        Return count
    End Function
End Module
