''' <summary>The main window: F9 prints the pending slips of the store in the settings, F1 ends.</summary>
Public Class frmYA0302
    Inherits Form
    Private mcntFkey As New cntFkeyPanel.cntFkeyPanel With {.Dock = DockStyle.Bottom}

    Public Sub New()
        Text = gstrPGMID & " " & gstrIni名称
        Size = New Drawing.Size(640, 200)
        ' Lets the form see function keys before the focused control does.
        KeyPreview = True
        Controls.Add(mcntFkey)
        mcntFkey.mcntFPstrMsg = " F1:終了  F9:印刷"
        mcntFkey.cntsubFP_Disp(5)
    End Sub

    Private Sub frmYA0302_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' The F keys are consecutive Keys values, so F1 gives 1 and F9 gives 9 to compare with F終了
        ' and F印刷.
        Select Case e.KeyCode - Keys.F1 + 1
            Case F終了
                Close()
            Case F印刷
                ' The print flags are updated only when printing reports True.
                If fncPrint(mcntFkey, fncMakePrintSQL(gintIni店舗)) = True Then
                    fncUpdatePrintFlg(mcntFkey)
                End If
        End Select
    End Sub
End Class
