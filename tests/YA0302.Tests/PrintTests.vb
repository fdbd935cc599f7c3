''' <summary>
''' Prints through the preview and reads the viewer text: store 1's pending slips, the same after
''' name-master and quantity changes, and one slip chosen by its key.
''' </summary>
Public Class PrintTests
    Inherits TestBase

    <Fact>
    Public Sub Print_PendingSlipsOfTheStore()
        Assert.True(fncStartUp())
        Assert.True(fncPrintYes(fncMakePrintSQL(1)))
        Dim strText As String = frmView.Viewer1.Text
        Assert.Contains("---- 2 / 2 ----", strText)
        Assert.Contains("赤", strText)
        Assert.Contains("Mサイズ", strText)
        Assert.Contains("-3900.00", strText)
        Assert.Contains("合計数量:-2", strText)

        ' After these rows the color reads レッド instead of 赤, and Mサイズ no longer appears.
        subExec("INSERT INTO SNAME VALUES (1, 999, 49, ' ', 1, 0)", "INSERT INTO SNAME VALUES (1, 999, 50, ' ', 1, 0)",
                "UPDATE SITZM SET KOSU = 1.5 WHERE KUBN = 2", "UPDATE SITZT SET TKOSU = 1.5 WHERE KUBN = 2")
        Assert.Equal("", fncInitDB())
        Assert.True(fncPrintYes(fncMakePrintSQL(1)))
        Assert.Contains("レッド", frmView.Viewer1.Text)
        ' The stored 1.5 prints as -1.50 on a KUBN 2 slip; padded to the quantity field's width of
        ' 8, it leaves three spaces before the unit cost.
        Assert.Contains("-1.50   1950.00", frmView.Viewer1.Text)
        Assert.Contains("合計数量:-1.50", frmView.Viewer1.Text)
        Assert.DoesNotContain("Mサイズ", frmView.Viewer1.Text)
    End Sub

    <Fact>
    Public Sub Print_CurrentSlip()
        Assert.True(fncStartUp())
        gobjSITZ.mudtKey = New clsSITZ.ClsSITZ.Data_Key With {.intS_DATE = 20261201, .intTENPO = 1, .intKUBN = 1,
            .intSIIRE = 10, .intDDATE = 20261201, .intDENP = 1, .intSEQ = 1}
        Assert.True(fncPrintYes(fncMakeNowSQL()))
        Assert.Contains("---- 1 / 1 ----", frmView.Viewer1.Text)
        Assert.Contains("備考:初回", frmView.Viewer1.Text)
    End Sub
End Class
