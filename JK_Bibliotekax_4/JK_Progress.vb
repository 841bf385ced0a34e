''' <summary>A small window that tells the user a long operation is running.</summary>
Public Class JK_Progress
    Inherits Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Size = New Size(260, 70)
        Text = "Proszę czekać..."
        Controls.Add(New ProgressBar With {.Dock = DockStyle.Fill, .Style = ProgressBarStyle.Marquee})
    End Sub
End Class
