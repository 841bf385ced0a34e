''' <summary>The status window: the lines of a long operation, errors in red.</summary>
Public Class Form_Status
    Inherits Form

    Public ReadOnly Opis As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}

    Public Sub New()
        Text = "Status"
        Size = New Size(600, 400)
        Controls.Add(Opis)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Closing only hides the window, so the next operation writes to it again.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
