Namespace Global.cntFkeyPanel
    ''' <summary>The function-key panel at a window's foot: a message and a progress bar.</summary>
    Public Class cntFkeyPanel
        Inherits UserControl
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer                                                      ''//0:最大値 1:現在値
        Private mlblMsg As New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleLeft}
        Private mpgbBar As New ProgressBar With {.Dock = DockStyle.Right, .Width = 200}

        Public Sub New()
            Height = 28
            Controls.Add(mlblMsg)
            Controls.Add(mpgbBar)
        End Sub

        ''' <summary>5: shows mcntFPstrMsg; 6: shows the progress of mcntFPintPbar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpgbBar.Maximum = mcntFPintPbar(0)
                    mpgbBar.Value = Math.Min(mcntFPintPbar(1), mcntFPintPbar(0))
            End Select
        End Sub
    End Class
End Namespace
