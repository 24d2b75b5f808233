''' <summary>
''' Shows and edits the key code stored in one entry of FormatABG.Matrix3, using the control's Tag
''' as a hex index. The list is full only while the combo has focus: Enter fills it from SKKeyName
''' and selects the stored code, and Leave reduces it through LoadData to that code's name alone.
''' IsInInit keeps these rebuilds from overwriting the matrix.
''' </summary>
Public Class UCFABMatrix3Key
    Dim IsInInit As Boolean
    Private Sub UCFABMatrix3Key_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub cboKey_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKey.SelectedIndexChanged
        If Not IsInInit And Not (cboKey.SelectedIndex = -1) Then
            ' A user pick stores its index as a byte, so position 5 writes code 5 to the entry
            ' named by Tag.
            FormatABG.Matrix3(CInt("&H" + Me.Tag)) = CByte(cboKey.SelectedIndex)
        End If

    End Sub

    Public Sub LoadData()
        IsInInit = True
        Dim CurrentV As Integer

        If Me.Tag IsNot Nothing Then
            CurrentV = FormatABG.Matrix3(CInt("&H" + Me.Tag))
        Else
            CurrentV = 0
        End If

        cboKey.BeginUpdate()
        cboKey.Items.Clear()

        ' A null name becomes SKKey plus the hex code, so code 255 shows as SKKeyFF.
        If FormatABG.SKKeyName(CurrentV) IsNot Nothing Then
            cboKey.Items.Add(FormatABG.SKKeyName(CurrentV))
        Else
            cboKey.Items.Add("SKKey" + Hex(CurrentV))

        End If

        cboKey.EndUpdate()
        cboKey.SelectedIndex = 0
        IsInInit = False

    End Sub
    Private Sub cboKey_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKey.Enter
        IsInInit = True
        Dim i As Integer
        Dim CurrentV As Integer

        If Me.Tag IsNot Nothing Then
            CurrentV = FormatABG.Matrix3(CInt("&H" + Me.Tag))
        Else
            CurrentV = 0
        End If

        cboKey.Items.Clear()

        If FormatABG.SKKeyName IsNot Nothing Then
            cboKey.BeginUpdate()
            ' If SKKeyName is Nothing, the list stays empty after Clear and nothing is selected.
            For i = 0 To FormatABG.SKKeyName.Length - 1
                If FormatABG.SKKeyName(i) IsNot Nothing Then
                    cboKey.Items.Add(FormatABG.SKKeyName(i))
                Else
                    cboKey.Items.Add("SKKey" + Hex(i))

                End If
            Next
            cboKey.EndUpdate()

            If Me.Tag IsNot Nothing Then
                cboKey.SelectedIndex = CurrentV
            End If

        End If

        IsInInit = False

    End Sub

    ''' <summary>
    ''' Reloading replaces the full list with one item, leaving the stored value untouched.
    ''' </summary>
    Private Sub cboKey_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboKey.Leave
        LoadData()
    End Sub
End Class
