''' <summary>
''' Checks the purchase-slip helpers against the rows seeded in TestBase, calling fncInitDB first
''' wherever the result depends on settings read from the database. Product matching is tested
''' through fncGetSameDataJAN, record clearing and text trimming through plain calls, and slip
''' queries by running the SQL text from fncMakePrintSQL and fncMakeNowSQL through
''' gobjSITZ.FncSQL_DataTable_EXEC. The print test also depends on call order: fncUpdatePrintFlg
''' changes the rows that the same print query returns afterwards.
''' </summary>
Public Class SlipTests
    Inherits TestBase

    <Fact>
    Public Sub SameDataJAN_MatchesLiveProductByNumberOrName()
        Dim udtM As New clsSITZ.ClsSITZ.Data_M With {.intMAKER = 3, .strHINBAN = "B'01", .intBUMON = 2,
            .strCOLONAME = "レッド", .intCOLONO = 1, .strSIZENAME = "M", .intSIZENO = 3,
            .decUKIN = 3900, .decDKIN = 1950, .decUKINS = 3500, .decDKINS = 1750}
        Assert.Equal("", fncInitDB())
        ' The seed has two SYOHN rows that differ only in JAN, name and last column, and only the
        ' row with 0 in that last column is returned.
        Assert.Equal(4500000000017, fncGetSameDataJAN(udtM, 1))
        udtM.intCOLONO = 9
        udtM.intSIZENO = 9
        Assert.Equal(0L, fncGetSameDataJAN(udtM, 1))

        ' With settings 49 and 50 present, colour and size numbers of 9 still match, yet a changed
        ' decDKINS still returns 0.
        subExec("INSERT INTO SNAME VALUES (1, 999, 49, ' ', 1, 0)", "INSERT INTO SNAME VALUES (1, 999, 50, ' ', 1, 0)")
        Assert.Equal("", fncInitDB())
        Assert.Equal(4500000000017, fncGetSameDataJAN(udtM, 1))
        udtM.decDKINS = 1700
        Assert.Equal(0L, fncGetSameDataJAN(udtM, 1))
    End Sub

    <Fact>
    Public Sub ClearTotals_And_TrimCrLf()
        Dim udtT As New clsSITZ.ClsSITZ.Data_T With {.intGYO = 3, .decTKOSU = 5, .decTUKEIN = 100, .strMEMO = "メモ", .intDENPR = 1}
        subClearT(udtT)
        Assert.Equal(0, udtT.intGYO)
        Assert.Equal(0D, udtT.decTKOSU)
        Assert.Equal(0D, udtT.decTUKEIN)
        Assert.Equal(" ", udtT.strMEMO)
        Assert.Equal(0, udtT.intDENPR)

        Assert.Equal("ab", TrimCrLf("a" & vbCrLf & "b" & vbLf))
        Assert.Equal("", TrimCrLf(Nothing))
    End Sub

    <Fact>
    Public Sub PrintSQL_PendingSlipsOfTheStore_CurrentSlip_ThenMarkedPrinted()
        Dim dtb As New DataTable
        Assert.Equal("", fncInitDB())
        Assert.Equal(3, gobjSITZ.FncSQL_DataTable_EXEC(fncMakePrintSQL(1), dtb))
        ' Store 1 slips 3 (flag 0) and 4 (print date 20261205) are left out, and so is slip 1's
        ' SITZM row that has 1 in its tenth column.
        Assert.Equal({"1-1", "1-2", "2-1"}, dtb.Rows.Cast(Of DataRow).Select(Function(r) r("DENP").ToString & "-" & r("GYO").ToString))
        Assert.Equal({"ブラウス", "本店", "東京商事", "山田", "婦人"}, {"JAN_NM", "TENPO_NM", "SIIRE_NM", "TANTO_NM", "BUMON_NM"}.Select(Function(c) dtb.Rows(0)(c).ToString))
        ' JAN 4599999999990, staff 8 and department 9 have no master rows, so their names come
        ' back as a single space.
        Assert.Equal({" ", " ", " "}, {"JAN_NM", "TANTO_NM", "BUMON_NM"}.Select(Function(c) dtb.Rows(1)(c).ToString))

        gobjSITZ.mudtKey = New clsSITZ.ClsSITZ.Data_Key With {.intS_DATE = 20261203, .intTENPO = 1, .intKUBN = 1,
            .intSIIRE = 10, .intDDATE = 20261203, .intDENP = 3, .intSEQ = 1}
        Assert.Equal(1, gobjSITZ.FncSQL_DataTable_EXEC(fncMakeNowSQL(), dtb))
        Assert.Equal(3, CInt(dtb.Rows(0)("DENP")))

        Assert.True(fncUpdatePrintFlg(New cntFkeyPanel.cntFkeyPanel))
        ' Once fncUpdatePrintFlg succeeds, the same store-1 print query returns no rows.
        Assert.Equal(0, gobjSITZ.FncSQL_DataTable_EXEC(fncMakePrintSQL(1), dtb))

        ' A failed query returns -1 and writes its SQL text to LOG\YA0302_ERR.log under the
        ' startup path.
        Assert.Equal(-1, gobjSITZ.FncSQL_DataTable_EXEC("SELECT CD FROM NOTABLE", dtb))
        Assert.Contains("NOTABLE", IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "LOG", "YA0302_ERR.log")))
    End Sub
End Class
