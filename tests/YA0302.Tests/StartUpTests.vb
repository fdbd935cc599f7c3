''' <summary>
''' Checks that start-up reads the INI settings into globals and that fncInitDB then loads the date,
''' the SYSTM row and the SNAME settings rows into further globals. Each failure case shows that
''' fncInitDB returns a message where it would otherwise return "". Those cases are a bad connection
''' string, a company without system data, a JAN header that is bad or absent, and a layout file
''' that is required but missing. The tests change the seeded rows or settings before calling
''' fncInitDB, because it reads them only when it is called.
''' </summary>
Public Class StartUpTests
    Inherits TestBase

    <Fact>
    Public Sub StartUp_ReadsSettingsAndDatabase()
        ' The constructor has already read the INI file, so these rows affect only the fncInitDB
        ' call below.
        subExec("UPDATE SYSTM SET SIRLOCK = 20261130, HASU = 1, SIDENGYO = 20",
                "INSERT INTO SNAME VALUES (1, 999, 40, ' ', 1, 0)", "INSERT INTO SNAME VALUES (1, 999, 23, ' ', 1, 0)")
        Assert.Equal(1, gintIni会社)
        Assert.Equal("Data Source=localhost:3306/ya0302;User Id=ya0302;Password=ya0302", gstrIniオラクル)
        Assert.False(gblnIni実行chk)

        Assert.Equal("", fncInitDB())
        Assert.Equal(CInt(Now.ToString("yyyyMMdd")), gintSTART_Date)
        Assert.Equal(20261130, gintLockDate)
        Assert.Equal(1, gint端数処理)
        Assert.Equal(20, gintMAX仕入伝票行)
        ' 45 is VALUE1 of the SNAME 999/48 row that TestBase seeds.
        Assert.Equal(45, gintJan1Hedda)
        Assert.Equal(1, gobjSYOHN.mintSyohnTenpoLock)
        Assert.False(gblnUse)
        Assert.False(gblnColorNameType)
    End Sub

    <Fact>
    Public Sub StartUp_StopsWithoutSettingsDatabaseOrSystemRow()
        Dim objCommDB As New clsCommDB.mclsCommDB With {.mstrPATH = IO.Path.GetTempPath, .mstrPGMID = "YA0302"}
        ' With mstrPATH pointing at the temp folder, common start-up returns False.
        Assert.False(objCommDB.pfc共通開始(Nothing))

        Dim strOracle As String = gobjCommDB.Xml初期設定.Xmlオラクル
        ' Changing the port to 1 makes the connection fail.
        gobjCommDB.Xml初期設定.Xmlオラクル = strOracle.Replace(":3306", ":1")
        Assert.Equal("データベースに接続できませんでした。強制終了いたします。", fncInitDB())

        gobjCommDB.Xml初期設定.Xmlオラクル = strOracle
        ' Switching to company 2 makes the system-master read fail while the connection still
        ' works.
        gintIni会社 = 2
        Assert.Equal("システムマスター情報の取得に失敗しました。強制終了します。", fncInitDB())
    End Sub

    <Fact>
    Public Sub StartUp_JanHeaderMustBeTwoDigits()
        ' A one-digit value (5) and a missing row 48 both stop start-up with the same message
        ' prefix.
        subExec("UPDATE SNAME SET VALUE1 = 5 WHERE MAIN = 999 AND SUB = 48")
        Assert.StartsWith("ＪＡＮコード作成パラメータ", fncInitDB())
        subExec("DELETE FROM SNAME WHERE MAIN = 999 AND SUB = 48")
        Assert.StartsWith("ＪＡＮコード作成パラメータ", fncInitDB())
    End Sub

    <Fact>
    Public Sub StartUp_LayoutFileFollowsSettings88And153()
        Dim strINI As String = IO.Path.Combine(Application.StartupPath, "INI")
        subExec("INSERT INTO SNAME VALUES (1, 999, 88, ' ', 1, 0)")
        ' Setting 88 makes YA0302A.tbt required, and the Finally block puts the file back so that
        ' later tests find it.
        IO.File.Move(IO.Path.Combine(strINI, "YA0302A.tbt"), IO.Path.Combine(strINI, "YA0302A.bak"))
        Try
            Assert.Equal("ファイル \INI\YA0302A.tbt が在りません。強制終了いたします。", fncInitDB())
            ' Adding setting 153 lets start-up succeed without the file and turns on
            ' gblnTeikaEnable.
            subExec("INSERT INTO SNAME VALUES (1, 999, 153, ' ', 1, 0)")
            Assert.Equal("", fncInitDB())
            Assert.True(gblnTeikaEnable)
        Finally
            IO.File.Move(IO.Path.Combine(strINI, "YA0302A.bak"), IO.Path.Combine(strINI, "YA0302A.tbt"))
        End Try
    End Sub

    <Fact>
    Public Sub StartUp_FillsColourNames()
        Assert.True(fncStartUp())
        ' Colour 1 comes from the seeded SNAME row 1/5/1.
        Assert.Equal("赤", clsCommDB.fncGetNM_MyTable(clsCommDB.gdtbColor, 1))
    End Sub
End Class
