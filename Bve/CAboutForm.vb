''' <summary>
''' The about dialog: product name and version, and an OK button.
''' </summary>
Public Class CAboutForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both controls are created here and placed by fixed coordinates in the constructor, since
    ''' this form is laid out in code without a designer.
    ''' </summary>
    Private lblProduct As New Label
    Private btnOk As New Button

    Public Sub New()
        Me.Text = "About " & Application.ProductName
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(280, 110)

        lblProduct.Text = Application.ProductName & "  Version " & Application.ProductVersion
        lblProduct.TextAlign = ContentAlignment.MiddleCenter
        lblProduct.SetBounds(10, 15, 260, 40)

        btnOk.Text = "OK"
        ' With DialogResult set to OK, clicking the button closes a form shown by ShowDialog with
        ' OK, and no Click handler is needed.
        btnOk.DialogResult = DialogResult.OK
        btnOk.SetBounds(100, 70, 80, 25)

        Me.Controls.Add(lblProduct)
        Me.Controls.Add(btnOk)
        Me.AcceptButton = btnOk
        ' The button is both AcceptButton and CancelButton, so Enter and Esc both close the dialog
        ' with OK.
        Me.CancelButton = btnOk
    End Sub
End Class
