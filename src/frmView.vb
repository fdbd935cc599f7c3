''' <summary>The print preview: 印刷 closes it with DialogResult.Yes, 閉じる without.</summary>
Public Class frmView
    Inherits Form
    ''' <summary>
    ''' Friend, so the tests read the shown pages from frmView.Viewer1.Text.
    ''' </summary>
    Friend Viewer1 As New ReportEngine.Viewer With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' A button with a DialogResult closes the modal form with that result, so ShowDialog returns
    ''' Yes only through 印刷.
    ''' </summary>
    Private mbtn印刷 As New Button With {.Text = "印刷", .DialogResult = DialogResult.Yes, .Dock = DockStyle.Right}
    Private mbtn閉じる As New Button With {.Text = "閉じる", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}

    Public Sub New()
        Dim pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 32}
        Text = "印刷プレビュー"
        Size = New Drawing.Size(1000, 700)
        pnlButton.Controls.AddRange({mbtn印刷, mbtn閉じる})
        Controls.AddRange({Viewer1, pnlButton})
        ' Esc presses 閉じる.
        CancelButton = mbtn閉じる
    End Sub
End Class
