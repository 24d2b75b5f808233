' Shows a borderless, centred splash with no taskbar button, its label filling the form with the
' product name over "V" and the version. A single handler closes it on the first timer tick or on
' a click on the label or the form.
Namespace HidCmd
    ''' <summary>
    ''' The splash shown at start-up and by About: the product's name and version. It closes
    ''' itself on a click or when its timer runs out.
    ''' </summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Public Class FrmLogo
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The designer's container owns the timer, so disposing it here also disposes
            ' tmrClose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents lblProduct As System.Windows.Forms.Label
        ''' <summary>
        ''' Enabled with a 1500 ms interval in InitializeComponent, so it starts counting at
        ''' construction rather than when the form is shown.
        ''' </summary>
        Friend WithEvents tmrClose As System.Windows.Forms.Timer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.lblProduct = New System.Windows.Forms.Label()
            Me.tmrClose = New System.Windows.Forms.Timer(Me.components)
            Me.SuspendLayout()
            '
            'lblProduct
            '
            Me.lblProduct.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lblProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
            Me.lblProduct.Name = "lblProduct"
            Me.lblProduct.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'tmrClose
            '
            Me.tmrClose.Interval = 1500
            Me.tmrClose.Enabled = True
            '
            'FrmLogo
            '
            Me.ClientSize = New System.Drawing.Size(400, 160)
            Me.Controls.Add(Me.lblProduct)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            Me.Name = "FrmLogo"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)

        End Sub

        Private Sub FrmLogo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Both values come from the application's assembly attributes; vbCrLf puts the version
            ' on a second line of the centred label.
            lblProduct.Text = Application.ProductName & vbCrLf & "V" & Application.ProductVersion
        End Sub

        ''' <summary>
        ''' One handler serves the timer and both click targets, so whichever comes first closes the
        ''' splash.
        ''' </summary>
        Private Sub FrmLogo_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick, lblProduct.Click, MyBase.Click
            ' Stopping the timer first means no later tick re-enters this handler after an early
            ' click has already closed the form.
            tmrClose.Enabled = False
            Me.Close()
        End Sub
    End Class
End Namespace
