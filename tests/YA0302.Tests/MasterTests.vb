''' <summary>
''' Checks master lookups against the test database: new JAN numbers, the live-product flag of a
''' code per store, and size names.
''' </summary>
Public Class MasterTests
    Inherits TestBase

    <Fact>
    Public Sub NewJAN_AddsCheckDigitAndSkipsCodeInUse()
        subExec("ALTER SEQUENCE LABEL_SEQ_999 RESTART WITH 123",
                "INSERT INTO SYOHN (KAISYA, TENPO, CD, DELDATE) VALUES (1, 5, 4500000001237, 0)")
        Assert.Equal("", fncInitDB())
        ' 4500000001244 is 450000000124 with check digit 4, one past 450000000123, whose full code
        ' 4500000001237 the inserted product holds.
        Assert.Equal(4500000001244, fncGetNewJAN())

        gobj共通JAN.mlngInJAN = 45000000012
        ' Eleven digits fail the 12-digit check.
        Assert.False(gobj共通JAN.fncＪＡＮ_Chk_Add())
    End Sub

    <Fact>
    Public Sub JanFlag_LiveProductOfTheStore()
        subExec("INSERT INTO SYOHN (KAISYA, TENPO, CD, DELDATE) VALUES (1, 0, 4500000000031, 0)")
        Assert.Equal("", fncInitDB())
        Assert.Equal(1, fncGetJAN_Flag(1, 4500000000017))
        Assert.Equal(2, fncGetJAN_Flag(1, 4500000000024))
        Assert.Equal(2, fncGetJAN_Flag(2, 4500000000017))
        Assert.Equal(2, fncGetJAN_Flag(2, 4500000000031))

        subExec("INSERT INTO SNAME VALUES (1, 999, 40, ' ', 1, 0)")
        Assert.Equal("", fncInitDB())
        ' The product sits only at store 0; store 2 finds it once the SNAME row (1, 999, 40, …)
        ' exists and the parts are set up again.
        Assert.Equal(1, fncGetJAN_Flag(2, 4500000000031))
    End Sub

    <Fact>
    Public Sub SizeName_FromNameMaster6()
        Assert.Equal("", fncInitDB())
        Assert.Equal("Mサイズ", fncGetSIZE_NM(6, 3))
        Assert.Equal("", fncGetSIZE_NM(6, 4))
    End Sub
End Class
