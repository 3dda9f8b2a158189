' Waits for one key press and keeps its key code; Escape cancels (DialogResult.Cancel).
Public Class InputForm
    Inherits System.Windows.Forms.Form

    Private _keyCode As Keys

    Public Sub New()
        Text = "Key Assignment"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(240, 60)
        Dim l As New Label
        l.Text = "Press a key to assign (Esc to cancel)."
        l.Dock = DockStyle.Fill
        l.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(l)
    End Sub

    Public ReadOnly Property KeyCode() As Keys
        Get
            Return _keyCode
        End Get
    End Property

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Taken here so that Tab, Enter and the arrow keys are caught as well.
        _keyCode = keyData And Keys.KeyCode
        If _keyCode = Keys.Escape Then
            DialogResult = DialogResult.Cancel
        Else
            DialogResult = DialogResult.OK
        End If
        Return True
    End Function
End Class
