<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts as the program does, with the settings read and the database put back to the
''' schema's rows plus the masters and slips below.
''' </summary>
Public MustInherit Class TestBase
    ''' <summary>
    ''' xUnit creates a new instance for each test, so this runs before every test, and the assembly
    ''' attribute runs tests one at a time because they all share globals and one database.
    ''' </summary>
    Protected Sub New()
        ' A new object makes fncStartMain read the settings afresh, which undoes any change a
        ' previous test made to the connection string.
        gobjCommDB = New clsCommDB.mclsCommDB
        Assert.True(fncStartMain())
        ' Slip tables are cleared before the masters. The settings row 999/48 with VALUE1 45
        ' supplies the two-digit JAN header that fncInitDB needs. 'B''01' is SQL escaping for
        ' B'01. The store-1 slips 1 to 4 vary the thirteenth and fourteenth columns to cover the
        ' printing cases, and slip 5 belongs to store 2.
        subExec("DELETE FROM SITZT", "DELETE FROM SITZM", "DELETE FROM SYOHN", "DELETE FROM TENPO", "DELETE FROM SIIRE",
                "DELETE FROM TANTO", "DELETE FROM BUMON", "DELETE FROM SNAME",
                "INSERT INTO SNAME VALUES (1, 999, 48, ' ', 45, 0)", "UPDATE SYSTM SET SIRLOCK = 0, HASU = 0, SIDENGYO = 0",
                "INSERT INTO TENPO VALUES (1, 1, '本店')", "INSERT INTO SIIRE VALUES (1, 10, '東京商事')",
                "INSERT INTO TANTO VALUES (1, 7, '山田')", "INSERT INTO BUMON VALUES (1, 2, '婦人')",
                "INSERT INTO SNAME VALUES (1, 5, 1, '赤', 0, 0)", "INSERT INTO SNAME VALUES (1, 6, 3, 'Mサイズ', 0, 0)",
                "INSERT INTO SYOHN VALUES (1, 1, 4500000000017, 'ブラウス', 3, 'B''01', 2, 'レッド', 1, 'M', 3, 3900, 1950, 3500, 1750, 0)",
                "INSERT INTO SYOHN VALUES (1, 1, 4500000000024, '旧ブラウス', 3, 'B''01', 2, 'レッド', 1, 'M', 3, 3900, 1950, 3500, 1750, 20261101)",
                "INSERT INTO SITZT VALUES (1, 20261201, 1, 1, 10, 20261201, 1, 1, '初回', 3, 5850, 11700, 1, 0, NULL)",
                "INSERT INTO SITZM VALUES (1, 20261201, 1, 1, 10, 20261201, 1, 1, 1, 0, 7, 4500000000017, 2, 'B''01', 'レッド', 'M', 1, 3, 2, 1950, 3900, 3900, 7800)",
                "INSERT INTO SITZM VALUES (1, 20261201, 1, 1, 10, 20261201, 1, 1, 2, 0, 8, 4599999999990, 9, 'X', ' ', ' ', 0, 0, 1, 1950, 3900, 1950, 3900)",
                "INSERT INTO SITZM VALUES (1, 20261201, 1, 1, 10, 20261201, 1, 1, 2, 1, 7, 4500000000017, 2, 'B''01', 'レッド', 'M', 1, 3, 1, 0, 0, 0, 0)",
                "INSERT INTO SITZT VALUES (1, 20261202, 1, 2, 10, 20261202, 2, 1, ' ', 2, 3900, 7800, 1, 99999999, NULL)",
                "INSERT INTO SITZM VALUES (1, 20261202, 1, 2, 10, 20261202, 2, 1, 1, 0, 7, 4500000000017, 2, 'B''01', 'レッド', 'M', 1, 3, 2, 1950, 3900, 3900, 7800)",
                "INSERT INTO SITZT VALUES (1, 20261203, 1, 1, 10, 20261203, 3, 1, ' ', 1, 1950, 3900, 0, 0, NULL)",
                "INSERT INTO SITZM VALUES (1, 20261203, 1, 1, 10, 20261203, 3, 1, 1, 0, 7, 4500000000017, 2, 'B''01', 'レッド', 'M', 1, 3, 1, 1950, 3900, 1950, 3900)",
                "INSERT INTO SITZT VALUES (1, 20261204, 1, 1, 10, 20261204, 4, 1, ' ', 1, 1950, 3900, 1, 20261205, NULL)",
                "INSERT INTO SITZM VALUES (1, 20261204, 1, 1, 10, 20261204, 4, 1, 1, 0, 7, 4500000000017, 2, 'B''01', 'レッド', 'M', 1, 3, 1, 1950, 3900, 1950, 3900)",
                "INSERT INTO SITZT VALUES (1, 20261205, 2, 1, 10, 20261205, 5, 1, ' ', 1, 1950, 3900, 1, 0, NULL)",
                "INSERT INTO SITZM VALUES (1, 20261205, 2, 1, 10, 20261205, 5, 1, 1, 0, 7, 4500000000017, 2, 'B''01', 'レッド', 'M', 1, 3, 1, 1950, 3900, 1950, 3900)")
    End Sub

    Protected Shared Sub subExec(ByVal ParamArray strSQL() As String)
        ' There is no transaction, so each statement takes effect on its own.
        Dim cnn As New System.Data.OracleClient.OracleConnection With {.ConnectionString = gobjCommDB.Xml初期設定.Xmlオラクル}
        cnn.Open()
        For Each strOne As String In strSQL
            ' Statements run in the order given, so deletes come before the inserts that follow
            ' them.
            Call New System.Data.OracleClient.OracleCommand(strOne, cnn).ExecuteNonQuery()
        Next
        cnn.Close()
    End Sub

    ''' <summary>fncPrint with frmView closed by its 印刷 button (DialogResult.Yes).</summary>
    Protected Shared Function fncPrintYes(ByVal strSQL As String) As Boolean
        ' fncPrint blocks while frmView is shown modally, but the message loop keeps running, so
        ' this Forms timer ticks every 100 ms and sets Yes only once the form is visible.
        Dim tmrClose As New Timer With {.Interval = 100}
        AddHandler tmrClose.Tick, Sub() If frmView.Visible Then frmView.DialogResult = DialogResult.Yes
        tmrClose.Start()
        Try
            Return fncPrint(New cntFkeyPanel.cntFkeyPanel, strSQL)
        Finally
            ' Disposing the timer stops it, so it cannot close a form shown by a later test.
            tmrClose.Dispose()
        End Try
    End Function

    Protected Shared ReadOnly Property frmView As frmView
        Get
            ' My.Forms returns the default instance, creating it on first access and reusing it
            ' afterwards.
            Return YA0302.My.MyProject.Forms.frmView
        End Get
    End Property
End Class
