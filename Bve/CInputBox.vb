' Asks for a file name; Filename adds DefaultExtension when the name does not end with it.
Public Class CInputBox
    Inherits System.Windows.Forms.Form

    Private _text As New TextBox
    Private _extension As String = ""

    Public Sub New()
        Text = "File Name"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 90)
        Dim l As New Label
        l.Text = "File name:"
        l.SetBounds(10, 10, 280, 16)
        _text.SetBounds(10, 28, 280, 20)
        Dim ok As New Button
        ok.Text = "OK"
        ' Setting DialogResult on a button makes a click close the modal dialog and return that
        ' result from ShowDialog, so no click handler is needed.
        ok.DialogResult = DialogResult.OK
        ok.SetBounds(134, 58, 75, 23)
        Dim cancel As New Button
        cancel.Text = "Cancel"
        cancel.DialogResult = DialogResult.Cancel
        cancel.SetBounds(215, 58, 75, 23)
        Controls.AddRange(New Control() {l, _text, ok, cancel})
        ' Enter presses OK and Escape presses Cancel.
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    Public WriteOnly Property DefaultExtension() As String
        Set(ByVal Value As String)
            _extension = Value
        End Set
    End Property

    Public ReadOnly Property Filename() As String
        Get
            ' The match ignores case, so with extension ".cfg" the name "a.CFG" comes back
            ' unchanged, while "a" becomes "a.cfg".
            If _text.Text.EndsWith(_extension, StringComparison.OrdinalIgnoreCase) Then Return _text.Text
            Return _text.Text & _extension
        End Get
    End Property
End Class
