' Holds the program-wide state and the startup and print helpers for YA0302: the settings copied
' from the common DB object's XML initial settings, the shared master and business component
' instances, the colours and labels for each processing mode, and the structures behind the entry
' grid. Main calls fncStartUp, which creates gobjCommDB, runs fncStartMain to copy the settings,
' then runs fncInitDB. fncInitDB opens the connection, hands it and gobjCommDB to every component,
' reads system and name-master settings, and checks that the layout file exists; only after all of
' that does the main form open. For printing, fncMakePrintSQL or fncMakeNowSQL builds the query,
' and fncPrint fills gdtbPrint, rewrites colour and size names and signs, then previews the
' report. The JAN helpers generate new product codes, check whether a code already exists, and
' find a matching product.
Imports System.Drawing
Imports clsCommDB.clsCommDB

Module modYA0302
    Public gstrName As String = "NNS_MATE"                                                      ''//DataBase 名称
    Public gstrVER As String = ""                                                               ''//DataBase Ver
    ''' <summary>
    ''' Program ID, handed to gobjCommDB in fncStartMain and to gobjSITZ before the printed-flag
    ''' update, and written to the error log by the JAN lookups.
    ''' </summary>
    Public gstrPGMID As String = "YA0302"

    ''' <summary>
    ''' The gIni fields below keep their default values until fncStartMain copies them from the XML
    ''' initial settings, so read them only after startup. gintIni会社 is the company key in every
    ''' query this module builds.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gintIni週開始曜日 As Integer
    Public gintIni合計検証 As Integer
    Public gintIni複数実行 As Integer                                                      '//0:複数実行不可、1:複数実行可
    Public gintIni履歴実行 As Integer
    Public gintIniMATE As Integer
    Public gintIni発仕分配 As Integer
    Public gintIni伝票変更Pass As Integer
    Public gintIni伝票削除Pass As Integer
    Public gintIni下代表示 As Integer
    Public gstrAPL_PATH As String                                                           ''//this Application Path 

    ''' <summary>
    ''' Filled in fncInitDB from gobjCommDB's system date and time, right after the connection is
    ''' set up.
    ''' </summary>
    Public gintSTART_Date As Integer                            '//プログラム起動日付
    Public gintSTART_Time As Integer                            '//プログラム起動時刻
    '----- システム部品 -----
    Public gobjCommDB As clsCommDB.mclsCommDB = Nothing                                     ''//各種共通DB処理
    ''' <summary>
    ''' The master components are created when the module loads, but they get their connection and
    ''' gobjCommDB only in fncInitDB.
    ''' </summary>
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjSYOHN As New clsSYOHN.mclsSYOHN
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjTaxmf As New clsTAXMF.mclsTAXMF
    Public gobjSystem As New clsSYSTM.mclsSYSTM
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSName As New clsSNAME.mclsSNAME
    Public gobjHinban As New clsHINBAN.mclsHINBAN
    Public gobjTag As New clsTAGTR.mclsTAGTR

    '----- 業務部品 -----
    Public gobjSITZ As New clsSITZ.ClsSITZ
    Public gobjHACY As New clsHACY.ClsHACY

    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET                                       ''//各種マスタ取得処理画面
    Public gobjPassWord As New cls共通.mFrmPassWord                                             ''//パスワードチェック処理
    Public gobj共通TAX As New cls共通.mclsTAX
    ''' <summary>
    ''' fncGetNewJAN writes mlngInJAN here and reads the finished code back from mlngOutJAN.
    ''' </summary>
    Public gobj共通JAN As New cls共通.mClsＪＡＮ管理
    Public gobj共通4Out5in As New cls共通.mcls4Out5in
    Public mobjDENP_Get As New frmDENP_GET.mFrmDENP_GET
    Public gFrmSizePatern As New frmSIZEPATTERN_Out.mFrmSizePattern_Out

    Public gstrIniプリンター As String = ""                                                 ''//iniファイルの一覧印刷のプリンター名
    ''' <summary>
    ''' Created by fncPrint on first use and reused after that; subSetColorSizeNM rewrites its rows
    ''' in place before the report binds to it.
    ''' </summary>
    Public gdtbPrint As System.Data.DataTable = Nothing
    '----- 処理モードの色 -----
    ''フリー処理の色
    Public gcolFフリー As Color = Color.Black
    ''' <summary>
    ''' Each foreground colour pairs with the gcolB background and gstr label of the same mode; free
    ''' mode uses black on light grey with an empty label.
    ''' </summary>
    Public gcolF新規 As Color = Color.FromArgb(&H28, &HFF, &H28)
    Public gcolF変更 As Color = Color.FromArgb(&HFF, &H82, &H0)
    Public gcolF削除 As Color = Color.FromArgb(&HFF, &H0, &H82)
    Public gcolF印字 As Color = Color.FromArgb(&H0, &H82, &HFF)
    ''フリー処理の色
    Public gcolBフリー As Color = Color.FromArgb(235, 235, 235)
    Public gcolB新規 As Color = Color.FromArgb(&HBE, &HFF, &HBE)
    Public gcolB変更 As Color = Color.FromArgb(&HFF, &HFF, &HBE)
    Public gcolB削除 As Color = Color.FromArgb(&HFF, &HBE, &HFF)
    Public gcolB印字 As Color = Color.FromArgb(&HBE, &HFF, &HFF)

    ''フリー処理の表示文字
    Public gstrフリー処理 As String = ""
    Public gstr新規処理 As String = "[ 新規処理 ]"
    Public gstr変更処理 As String = "[ 変更処理 ]"
    Public gstr削除処理 As String = "[ 削除処理 ]"
    Public gstr印字処理 As String = "[ 印字処理 ]"

    ''' <summary>
    ''' Only three modes are in the enum; printing has a colour and label but no enum value.
    ''' genmMode starts as 新規.
    ''' </summary>
    Public Enum 処理Mode
        新規 = 0
        変更 = 1
        削除 = 2
    End Enum

    ''' <summary>
    ''' Values run from 2 to 14, and C_MAX_項目 is 14, so any KeyCtrl value is a valid index into
    ''' gudt項目; indices 0 and 1 have no enum name.
    ''' </summary>
    Public Enum KeyCtrl
        区分 = 2
        委託仕入 = 3
        伝票印刷 = 4
        店舗 = 5
        仕入先 = 6
        ブランド = 7
        備考 = 8
        担当者 = 9
        掛率 = 10
        処理日付 = 11
        伝票日付 = 12
        伝票番号 = 13
        発注伝番 = 14
    End Enum

    ''' <summary>
    ''' VB array bounds are inclusive, so gudt項目(C_MAX_項目) has 15 elements (0 to 14) and
    ''' gudtMeisaiSub has 11 by 6.
    ''' </summary>
    Public Const C_MAX_項目 As Integer = 14
    Public Const C_MAX_SUB As Integer = 10
    Public Const C_MAX_Fkey As Integer = 24
    '-- ｸﾞﾘｯﾄﾞ用KEY
    Public gudt項目(C_MAX_項目) As 項目
    Public genmMode As 処理Mode = 処理Mode.新規
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until something ReDims it.
    ''' </summary>
    Public gudtMeisai() As clsSITZ.ClsSITZ.Data_M

#Region "f印字用変数"
    Public gblnFlgGuidMsg残す As Boolean = False
    Public gudtGoukei As clsSITZ.ClsSITZ.Data_T
    ''' <summary>
    ''' Default line limit; fncInitDB replaces it only when the system master holds a positive
    ''' value.
    ''' </summary>
    Public gintMAX仕入伝票行 As Integer = 100
    Public gintTAXKUBN As Integer
    Public gintTAXCOMP As Integer
    ''' <summary>
    ''' gintLockDate and gint端数処理 come from the system master row read in fncInitDB.
    ''' </summary>
    Public gintLockDate As Integer
    Public gintReadMax As Integer
    Public gint端数処理 As Integer
    Public gintLastMGYO As Integer
    Public gint発注区分 As Integer '発注時外税区分
    Public gint発注方法 As Integer  '発注時発注方法
#End Region
    Public Const C_SIZE_INIT As Integer = 5
    Public Const C_本部店舗 As Integer = 99999
    ''' <summary>
    ''' These flags keep the defaults shown until fncInitDB reads the MAIN 999 name-master settings
    ''' rows.
    ''' </summary>
    Public gblnUse As Boolean = True
    Public gbln数量少数桁 As Boolean = False
    ''' <summary>
    ''' When this is 1, the print queries join SYOHN rows with TENPO 0; fncGetSameDataJAN filters on
    ''' the given store only when it is 0.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer = 0
    ''' <summary>
    ''' fncInitDB rejects a value that is not exactly two characters long; fncGetNewJAN places it in
    ''' front of the ten-digit sequence.
    ''' </summary>
    Public gintJan1Hedda As Integer = 0
    Public gintJan2Hedda As Integer = 0
    Public gblnColorNameType As Boolean = False
    Public gblnSizeNameType As Boolean = False
    Public gblnNameEnable As Boolean = False
    Public gdec掛率 As Decimal = 0
    Public gblnTeikaEnable As Boolean = False

    Public Const C_OFSET_PATERN As Integer = 700

    ''' <summary>
    ''' 0 to C_MAX_SUB rows by 0 to C_SIZE_INIT sizes.
    ''' </summary>
    Public gudtMeisaiSub(C_MAX_SUB, C_SIZE_INIT) As MrsSub

    ''' <summary>
    ''' A value type, so copying an array element into a variable copies its fields; write changes
    ''' back through the array index.
    ''' </summary>
    Public Structure MrsSub
        Public lngJAN As Long
        Public intJAN_Flag As Integer
        Public intGYO As Integer
        Public intSIZENO As Integer
        Public intCOLONO As Integer
        Public decKOSU As Decimal
        Public intSIENDDATE As Integer
        Public intHDATE As Integer
        Public decNowSIIRE As Decimal
        Public intSIDATE As Integer
        Public decSIKOSU As Decimal
        Public intSIDENP As Integer
        Public intH_Gyo As Integer
        Public decH_KOSU As Decimal
        Public strSIZE_NM As String
        Public intSIZEPAT As Integer
        Public intMPOS As Integer
    End Structure

    ''' <summary>
    ''' Settings for one input item, stored in gudt項目 under its KeyCtrl index.
    ''' </summary>
    Public Structure 項目
        Public strName As String
        Public intLevel As Integer
        Public intInit As Integer
        Public intIndex As Integer
        Public intTabStop As Integer
        Public intFocus As Integer
        Public strNewSet As String
        Public strMemo1 As String
        Public strMemo2 As String
    End Structure

    ''' <summary>
    ''' Function-key numbers; keys 2, 4, 10 and 14 to 16 have no constant here.
    ''' </summary>
    Public Const F終了 As Integer = 1
    Public Const F中止 As Integer = 3 
    Public Const Fフリー As Integer = 5
    Public Const F新規 As Integer = 6
    Public Const F変更 As Integer = 7
    Public Const F削除 As Integer = 8 
    Public Const F印刷 As Integer = 9
    Public Const F検索 As Integer = 11
    Public Const F実行 As Integer = 12
    Public Const F担当 As Integer = 13
    Public Const F設定 As Integer = 17

    Public glstLayOut As New List(Of String)

#Region "起動＆終了処理"
    ''' <summary>
    ''' Sets the application folder and program ID on gobjCommDB, runs its common start, then copies
    ''' each XML setting into its gIni field. CInt, CLng and CBool raise an exception on text they
    ''' cannot convert, so a malformed setting throws instead of returning False.
    ''' </summary>
    Public Function fncStartMain() As Boolean
        Dim strMSG As String = ""

        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH
        gobjCommDB.mstrPGMID = gstrPGMID
        ' On failure Main never opens the form, because fncStartUp passes this False back.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            strMSG = "プログラム開始できませんでした。強制終了いたします。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni合計検証 = CInt(gobjCommDB.Xml初期設定.Xml合計検証)
        gintIni複数実行 = CInt(gobjCommDB.Xml初期設定.Xml複数実行)
        gintIni履歴実行 = CInt(gobjCommDB.Xml初期設定.Xml履歴実行)
        gintIniMATE = CInt(gobjCommDB.Xml初期設定.XmlMATE)
        gintIni発仕分配 = CInt(gobjCommDB.Xml初期設定.Xml発仕分配)
        gintIni伝票変更Pass = CInt(gobjCommDB.Xml初期設定.Xml伝票変更Pass)
        gintIni伝票削除Pass = CInt(gobjCommDB.Xml初期設定.Xml伝票削除Pass)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)

        Return True
    End Function

    ''' <summary>
    ''' Returns "" on success, or a message that fncStartUp shows before aborting. The steps run in
    ''' order: connection, component wiring, system master, name-master settings, layout-file check.
    ''' </summary>
    Public Function fncInitDB() As String
        '' ＤＢのオープン
        If gobjCommDB.mcnnMate.State = ConnectionState.Closed Then
            ' Opens only a closed connection, so a second call reuses the one already open.
            If gobjCommDB.pfcDBOpen() = False Then
                Return "データベースに接続できませんでした。強制終了いたします。"
            End If
        End If

        '' DBをセット
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        ' Every component gets the same connection and gobjCommDB, so their database calls share
        ' the single connection opened above.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjSYOHN.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystem.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjTag.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate

        gobjSITZ.mcnnMate = gobjCommDB.mcnnMate
        gobjHACY.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        mobjDENP_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrmSizePatern.mcnnMate = gobjCommDB.mcnnMate

        gobjTanto.mobjcommDB = gobjCommDB
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjSYOHN.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTaxmf.mobjcommDB = gobjCommDB
        gobjSystem.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjTag.mobjcommDB = gobjCommDB

        gobjSITZ.mobjcommDB = gobjCommDB
        gobjHACY.mobjcommDB = gobjCommDB

        gFrmMs_Get.mobjCmn = gobjCommDB
        mobjDENP_Get.gobjCommDB = gobjCommDB

        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, which are copied just below.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Reads the system master row for the company; if the read fails, startup stops. A line
        ' count of zero or less keeps the default of 100.
        With gobjSystem
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            If .fncシステム_get() = True Then
                gintLockDate = .mudtSYSTM(0).mintSIRLOCK
                gint端数処理 = .mudtSYSTM(0).mintHASU
                If .mudtSYSTM(0).mintSIDENGYO > 0 Then
                    gintMAX仕入伝票行 = .mudtSYSTM(0).mintSIDENGYO
                End If
            Else
                Return "システムマスター情報の取得に失敗しました。強制終了します。"
            End If
        End With

        ' Each block below reuses element 0 of mudtSNAME, setting the company, MAIN 999 and a SUB
        ' key before fncその他名_get; if the read fails, the default assigned just before it stays.
        ' Here, a positive VALUE1 for SUB 23 clears gblnUse.
        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 23
            gblnUse = True
            If gobjSName.fncその他名_get = True Then
                If gobjSName.mudtSNAME(0).mdecVALUE1 > 0 Then
                    gblnUse = False
                End If
            End If
        End With

        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            ' SUB 40's VALUE1 is also pushed to gobjSYOHN, so its product checks follow the same
            ' store rule as the SQL built here.
            gintSyohnTenpoLock = 0
            If gobjSName.fncその他名_get = True Then
                gintSyohnTenpoLock = gobjSName.mudtSNAME(0).mdecVALUE1
            End If
            gobjSYOHN.mintSyohnTenpoLock = gintSyohnTenpoLock
        End With


        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 48
            ' SUB 48 supplies both JAN prefixes; both stay 0 if the row is missing, and the check
            ' below then fails.
            gintJan1Hedda = 0
            gintJan2Hedda = 0
            If gobjSName.fncその他名_get = True Then
                gintJan1Hedda = gobjSName.mudtSNAME(0).mdecVALUE1
                gintJan2Hedda = gobjSName.mudtSNAME(0).mdecVALUE2
            End If
        End With
        ' The length of the number's text is checked. For example, 45 gives "45" and passes; 0
        ' gives "0" and fails, and so does 100.
        If gintJan1Hedda.ToString.Length <> 2 Then
            Return "ＪＡＮコード作成パラメータ(先頭２桁）が不正です。" + vbCrLf + _
                   "              強制終了いたします。"
        End If

        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 49
            gblnColorNameType = False
            ' And evaluates both sides, so the flag is set only when the read succeeds and VALUE1
            ' is positive.
            If gobjSName.fncその他名_get = True And gobjSName.mudtSNAME(0).mdecVALUE1 > 0 Then
                gblnColorNameType = True
            End If
        End With
        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 50
            gblnSizeNameType = False
            If gobjSName.fncその他名_get = True And gobjSName.mudtSNAME(0).mdecVALUE1 > 0 Then
                gblnSizeNameType = True
            End If
        End With

        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 88
            gblnNameEnable = False
            If gobjSName.fncその他名_get = True And gobjSName.mudtSNAME(0).mdecVALUE1 > 0 Then
                gblnNameEnable = True
            End If
        End With
        ' SUB 309's VALUE1 becomes the rate, or 0 when the row is missing.
        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 309
            gdec掛率 = 0
            If gobjSName.fncその他名_get = True Then
                gdec掛率 = gobjSName.mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' Turning on SUB 153 sets both gblnTeikaEnable and gblnNameEnable.
        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社 ''マスタ取得
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 153
            gblnTeikaEnable = False
            If gobjSName.fncその他名_get = True And gobjSName.mudtSNAME(0).mdecVALUE1 > 0 Then
                gblnTeikaEnable = True
                gblnNameEnable = True '定価設定がＯＮなら画面色が白色になるのに色が付くのでガイドメッセージを表示する
            End If
        End With


        ' Picks the layout file from the flags, with B checked last so it wins. For example, name
        ' only gives YA0302A.tbt, teika gives YA0302B.tbt, and neither gives YA0302.tbt. The file
        ' must exist under the application folder.
        Dim strINI As String = "\INI\YA0302.tbt"
        If gblnNameEnable = True Then
            strINI = "\INI\YA0302A.tbt"
        End If
        If gblnTeikaEnable = True Then
            strINI = "\INI\YA0302B.tbt"
        End If
        If System.IO.File.Exists(gstrAPL_PATH & strINI) = False Then
            Return "ファイル " & strINI & " が在りません。強制終了いたします。"
        End If

        Return ""
    End Function

    ''' <summary>
    ''' When startup fails, Main returns without a form and the program ends.
    ''' </summary>
    Public Sub Main()
        If fncStartUp() = True Then Application.Run(frmYA0302)
    End Sub

    ''' <summary>
    ''' Sub Main's start-up short of the window: settings, database, and the colour names of name
    ''' master 5 in gdtbColor. Shows fncInitDB's message and returns False when it gives one.
    ''' </summary>
    Public Function fncStartUp() As Boolean
        Dim strMSG As String
        Dim adpColor As System.Data.OracleClient.OracleDataAdapter

        ' Must be created before fncStartMain, which writes to its fields.
        gobjCommDB = New clsCommDB.mclsCommDB
        If fncStartMain() = False Then Return False
        strMSG = fncInitDB()
        If strMSG <> "" Then
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' The company is passed as the bound parameter :KAISYA. The CD and NM columns form the
        ' colour table that subSetColorSizeNM searches by COLONO.
        adpColor = New System.Data.OracleClient.OracleDataAdapter("SELECT SUB AS CD, NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = 5", gobjCommDB.mcnnMate)
        adpColor.SelectCommand.Parameters.AddWithValue("KAISYA", gintIni会社)
        gdtbColor = New DataTable
        ' Fill on a connection that is already open leaves it open for later queries.
        adpColor.Fill(gdtbColor)
        Return True
    End Function
#End Region
#Region "入力関連処理"
    ''' <summary>
    ''' Zeroes every total of the structure passed ByRef, so the caller's variable itself is
    ''' cleared. MEMO is reset to a single space, not an empty string.
    ''' </summary>
    Public Sub subClearT(ByRef udtT As clsSITZ.ClsSITZ.Data_T)
        udtT.intGYO = 0
        udtT.lngTANTO = 0
        udtT.decTKOSU = 0
        udtT.decTDKEI = 0
        udtT.decTDKEIS = 0
        udtT.decTDKEIN = 0
        udtT.decTUKEI = 0
        udtT.decTUKEIS = 0
        udtT.decTUKEIN = 0
        udtT.decSZEI_TAISYO_D = 0
        udtT.decSZEI_TAISYO_U = 0
        udtT.decUZEI_TAISYO_D = 0
        udtT.decUZEI_TAISYO_U = 0
        udtT.decHZEI_TAISYO_D = 0
        udtT.decHZEI_TAISYO_U = 0
        udtT.decNEBIKI = 0
        udtT.decSORYO = 0
        udtT.decTAXKIN = 0
        udtT.intITAK = 0
        udtT.decSKEI = 0
        udtT.lngTEGATA = 0
        udtT.intTEDATE = 0
        udtT.decTESURYO = 0
        udtT.lngZAN = 0
        udtT.strMEMO = " "
        udtT.intDENPR = 0
    End Sub

#End Region
#Region "印刷処理"
    ''' <summary>
    ''' Runs the query into gdtbPrint, adjusts the rows, builds a landscape preview and shows it.
    ''' Returns True only when the viewer closes with Yes, and False on no rows, a query error, or
    ''' any other dialog result. The progress bar runs from 0 to 30 to 100.
    ''' </summary>
    Public Function fncPrint(ByVal CntFP As cntFkeyPanel.cntFkeyPanel, ByVal strSQL As String) As Boolean
        Dim intCNT As Integer = -1
        Dim rpt As rptSITZ
        Dim strMsg As String = ""

        'ー>プログレスバー更新
        CntFP.mcntFPstrMsg = " 印刷データ収集中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        CntFP.mcntFPintPbar(0) = 100
        CntFP.mcntFPintPbar(1) = 0

        If gdtbPrint Is Nothing Then gdtbPrint = New DataTable
        ' The return value is a row count: 0 shows a message, while a negative count (an error)
        ' returns False silently.
        intCNT = gobjSITZ.FncSQL_DataTable_EXEC(strSQL, gdtbPrint)
        If intCNT = 0 Then
            strMsg = "印刷する伝票はありません。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        ElseIf intCNT < 0 Then
            Return False
        End If

        ' Names and signs must be fixed before the report binds to the table.
        subSetColorSizeNM(gdtbPrint)

        'ー>プログレスバー更新
        CntFP.mcntFPintPbar(1) = 30
        CntFP.cntsubFP_Disp(6)

        rpt = New rptSITZ
        rpt.DataSource = gdtbPrint
        ' The viewer gets the document before Run, so the preview shows the pages Run generates.
        rpt.Document.Printer.Landscape = True : frmView.Viewer1.Document = rpt.Document

        rpt.Run()       '---プレビュー作成
        'ー>プログレスバー更新
        CntFP.mcntFPintPbar(1) = 100
        CntFP.cntsubFP_Disp(6)

        If frmView.ShowDialog = Windows.Forms.DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Selects detail rows (BGYO = 0) joined to their header on the full slip key, for one company
    ''' and store, with header DENPR = 1 and DELDATE 0 or 99999999. The (+) outer joins keep rows
    ''' that have no master entry, and NVL gives ' ' names for them. Rows are ordered by kind,
    ''' store, supplier, date, slip and line.
    ''' </summary>
    Public Function fncMakePrintSQL(ByVal intTenpo As Integer) As String
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & " SELECT "
        strSQL = strSQL & "   NVL(A.KUBN    ,0 ) AS KUBN    "
        strSQL = strSQL & "  ,NVL(A.TENPO   ,0 ) AS TENPO   "
        strSQL = strSQL & "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "
        strSQL = strSQL & "  ,NVL(D.NM   ,' '  ) AS SIIRE_NM "
        strSQL = strSQL & "  ,NVL(A.DDATE   ,0 ) AS DDATE  "
        strSQL = strSQL & "  ,NVL(A.DENP    ,0 ) AS DENP   "
        strSQL = strSQL & "  ,NVL(G.MEMO  ,' ' ) AS MEMO "
        strSQL = strSQL & "  ,NVL(A.GYO     ,0 ) AS GYO    "
        strSQL = strSQL & "  ,NVL(A.TANTO   ,0 ) AS TANTO  "
        strSQL = strSQL & "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "
        strSQL = strSQL & "  ,NVL(A.JAN     ,0 ) AS JAN    "
        strSQL = strSQL & "  ,NVL(A.BUMON   ,0 ) AS BUMON  "
        strSQL = strSQL & "  ,NVL(B.NM     ,' ') AS JAN_NM "
        strSQL = strSQL & "  ,NVL(F.NM     ,' ') AS BUMON_NM "
        strSQL = strSQL & "  ,NVL(A.KOSU    ,0 ) AS KOSU   "
        strSQL = strSQL & "  ,NVL(A.DKINN   ,0 ) AS DKINN  "
        strSQL = strSQL & "  ,NVL(A.UKINN   ,0 ) AS UKINN  "
        strSQL = strSQL & "  ,NVL(A.DKEIN   ,0 ) AS DKEIN  "
        strSQL = strSQL & "  ,NVL(A.UKEIN   ,0 ) AS UKEIN  "
        strSQL = strSQL & "  ,NVL(A.HINBAN ,' ') AS HINBAN "
        strSQL = strSQL & "  ,NVL(A.COLOR ,' ' ) AS COLOR_NM "
        strSQL = strSQL & "  ,NVL(A.SSIZE ,' ' ) AS SIZE_NM "
        strSQL = strSQL & "  ,NVL(A.COLONO  ,0 ) AS COLONO "
        strSQL = strSQL & "  ,NVL(A.SIZENO  ,0 ) AS SIZENO "
        strSQL = strSQL & "  ,NVL(G.TKOSU    ,0 ) AS TKOSU   "
        strSQL = strSQL & "  ,NVL(G.TDKEIN   ,0 ) AS TDKEIN  "
        strSQL = strSQL & "  ,NVL(G.TUKEIN   ,0 ) AS TUKEIN  "
        strSQL = strSQL & " FROM SITZM A, SYOHN B, TENPO C, SIIRE D, TANTO E, BUMON F, SITZT G"
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "      A.KAISYA  = G.KAISYA "
        strSQL = strSQL & "  AND A.S_DATE  = G.S_DATE "
        strSQL = strSQL & "  AND A.TENPO  = G.TENPO "
        strSQL = strSQL & "  AND A.KUBN  = G.KUBN "
        strSQL = strSQL & "  AND A.SIIRE  = G.SIIRE "
        strSQL = strSQL & "  AND A.SEQ  = G.SEQ "
        strSQL = strSQL & "  AND A.DDATE  = G.DDATE "
        strSQL = strSQL & "  AND A.DENP  = G.DENP "
        strSQL = strSQL & "  AND A.BGYO = 0 "
        strSQL = strSQL & "  AND G.KAISYA = " & gintIni会社.ToString
        strSQL = strSQL & "  AND G.TENPO = " & intTenpo.ToString
        strSQL = strSQL & "  AND G.DENPR = 1 "
        strSQL = strSQL & "  AND (G.DELDATE = 0 OR G.DELDATE = 99999999)"
        strSQL = strSQL & "  AND A.KAISYA = B.KAISYA(+)"
        ' When the store lock is 1, product names come from the shared TENPO 0 rows; otherwise
        ' they come from the row's own store.
        If gintSyohnTenpoLock = 1 Then
            strSQL = strSQL & "  AND 0 = B.TENPO(+)"
        Else
            strSQL = strSQL & "  AND A.TENPO  = B.TENPO(+)"
        End If
        strSQL = strSQL & "  AND A.JAN    = B.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = C.KAISYA(+)"
        strSQL = strSQL & "  AND A.TENPO = C.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = D.KAISYA(+)"
        strSQL = strSQL & "  AND A.SIIRE = D.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = E.KAISYA(+)"
        strSQL = strSQL & "  AND A.TANTO = E.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = F.KAISYA(+)"
        strSQL = strSQL & "  AND A.BUMON  = F.CD(+)"
        strSQL = strSQL & " ORDER BY A.KUBN, A.TENPO, A.SIIRE, A.DDATE, A.DENP, A.GYO "

        Return strSQL
    End Function

    ''' <summary>
    ''' Uses the same columns and joins as fncMakePrintSQL, but selects one slip by gobjSITZ.mudtKey
    ''' with no store or DENPR filter, so set mudtKey first.
    ''' </summary>
    Public Function fncMakeNowSQL() As String
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & " SELECT "
        strSQL = strSQL & "   NVL(A.KUBN    ,0 ) AS KUBN    "
        strSQL = strSQL & "  ,NVL(A.TENPO   ,0 ) AS TENPO   "
        strSQL = strSQL & "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "
        strSQL = strSQL & "  ,NVL(D.NM   ,' '  ) AS SIIRE_NM "
        strSQL = strSQL & "  ,NVL(A.DDATE   ,0 ) AS DDATE  "
        strSQL = strSQL & "  ,NVL(A.DENP    ,0 ) AS DENP   "
        strSQL = strSQL & "  ,NVL(G.MEMO  ,' ' ) AS MEMO "
        strSQL = strSQL & "  ,NVL(A.GYO     ,0 ) AS GYO    "
        strSQL = strSQL & "  ,NVL(A.TANTO   ,0 ) AS TANTO  "
        strSQL = strSQL & "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "
        strSQL = strSQL & "  ,NVL(A.JAN     ,0 ) AS JAN    "
        strSQL = strSQL & "  ,NVL(A.BUMON   ,0 ) AS BUMON  "
        strSQL = strSQL & "  ,NVL(B.NM     ,' ') AS JAN_NM "
        strSQL = strSQL & "  ,NVL(F.NM     ,' ') AS BUMON_NM "
        strSQL = strSQL & "  ,NVL(A.KOSU    ,0 ) AS KOSU   "
        strSQL = strSQL & "  ,NVL(A.DKINN   ,0 ) AS DKINN  "
        strSQL = strSQL & "  ,NVL(A.UKINN   ,0 ) AS UKINN  "
        strSQL = strSQL & "  ,NVL(A.DKEIN   ,0 ) AS DKEIN  "
        strSQL = strSQL & "  ,NVL(A.UKEIN   ,0 ) AS UKEIN  "
        strSQL = strSQL & "  ,NVL(A.HINBAN ,' ') AS HINBAN "
        strSQL = strSQL & "  ,NVL(A.COLOR ,' ' ) AS COLOR_NM "
        strSQL = strSQL & "  ,NVL(A.SSIZE ,' ' ) AS SIZE_NM "
        strSQL = strSQL & "  ,NVL(A.COLONO  ,0 ) AS COLONO "
        strSQL = strSQL & "  ,NVL(A.SIZENO  ,0 ) AS SIZENO "
        strSQL = strSQL & "  ,NVL(G.TKOSU    ,0 ) AS TKOSU   "
        strSQL = strSQL & "  ,NVL(G.TDKEIN   ,0 ) AS TDKEIN  "
        strSQL = strSQL & "  ,NVL(G.TUKEIN   ,0 ) AS TUKEIN  "
        strSQL = strSQL & " FROM SITZM A, SYOHN B, TENPO C, SIIRE D, TANTO E, BUMON F, SITZT G"
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "      A.KAISYA  = G.KAISYA "
        strSQL = strSQL & "  AND A.S_DATE  = G.S_DATE "
        strSQL = strSQL & "  AND A.TENPO  = G.TENPO "
        strSQL = strSQL & "  AND A.KUBN  = G.KUBN "
        strSQL = strSQL & "  AND A.SIIRE  = G.SIIRE "
        strSQL = strSQL & "  AND A.SEQ  = G.SEQ "
        strSQL = strSQL & "  AND A.DDATE  = G.DDATE "
        strSQL = strSQL & "  AND A.DENP  = G.DENP "
        strSQL = strSQL & "  AND A.BGYO = 0 "
        strSQL = strSQL & "  AND G.KAISYA = " & gintIni会社.ToString
        strSQL = strSQL & "  AND (G.DELDATE = 0 OR G.DELDATE = 99999999)"
        With gobjSITZ
            strSQL = strSQL & "  AND G.S_DATE   = " & .mudtKey.intS_DATE.ToString
            strSQL = strSQL & "  AND G.TENPO   = " & .mudtKey.intTENPO.ToString
            strSQL = strSQL & "  AND G.KUBN   = " & .mudtKey.intKUBN.ToString
            strSQL = strSQL & "  AND G.SIIRE   = " & .mudtKey.intSIIRE.ToString
            strSQL = strSQL & "  AND G.DDATE   = " & .mudtKey.intDDATE.ToString
            strSQL = strSQL & "  AND G.DENP   = " & .mudtKey.intDENP.ToString
            strSQL = strSQL & "  AND G.SEQ   = " & .mudtKey.intSEQ.ToString
        End With
        strSQL = strSQL & "  AND A.KAISYA = B.KAISYA(+)"
        If gintSyohnTenpoLock = 1 Then
            strSQL = strSQL & "  AND 0 = B.TENPO(+)"
        Else
            strSQL = strSQL & "  AND A.TENPO  = B.TENPO(+)"
        End If
        strSQL = strSQL & "  AND A.JAN    = B.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = C.KAISYA(+)"
        strSQL = strSQL & "  AND A.TENPO = C.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = D.KAISYA(+)"
        strSQL = strSQL & "  AND A.SIIRE = D.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = E.KAISYA(+)"
        strSQL = strSQL & "  AND A.TANTO = E.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = F.KAISYA(+)"
        strSQL = strSQL & "  AND A.BUMON  = F.CD(+)"
        strSQL = strSQL & " ORDER BY A.KUBN, A.TENPO, A.SIIRE, A.DDATE, A.DENP, A.GYO "

        Return strSQL
    End Function

    ''' <summary>
    ''' For each row, replaces COLOR_NM from gdtbColor by COLONO and SIZE_NM from name master 6 by
    ''' SIZENO, unless the name-type flags are on; a size that is not found becomes "".
    ''' </summary>
    Private Sub subSetColorSizeNM(ByRef dtbPrint As DataTable)
        Dim intKubun As Integer
        Dim dr As DataRow
        For Each dr In dtbPrint.Rows
            If gblnColorNameType = False Then
                dr("COLOR_NM") = fncGetNM_MyTable(gdtbColor, dr("COLONO"))
            End If
            If gblnSizeNameType = False Then
                dr("SIZE_NM") = fncGetSIZE_NM(6, CInt(dr("SIZENO")))
            End If
            intKubun = CInt(dr("KUBN"))                                                 '//処理区分
            ' Kinds 2 and 12 print negated. For example, KOSU 3 becomes -3 and TDKEIN 1500 becomes
            ' -1500. The header totals repeat on every row, so each row is negated.
            If intKubun = 2 Or intKubun = 12 Then
                dr("KOSU") = -1 * CDec(dr("KOSU"))
                dr("DKEIN") = -1 * CDec(dr("DKEIN"))
                dr("UKEIN") = -1 * CDec(dr("UKEIN"))
                dr("TKOSU") = -1 * CDec(dr("TKOSU"))
                dr("TDKEIN") = -1 * CDec(dr("TDKEIN"))
                dr("TUKEIN") = -1 * CDec(dr("TUKEIN"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the progress message, sets the company and program ID on gobjSITZ, and returns the
    ''' result of FncSITZ_Update_DENPR.
    ''' </summary>
    Public Function fncUpdatePrintFlg(ByVal CntFP As cntFkeyPanel.cntFkeyPanel) As Boolean
        CntFP.mcntFPstrMsg = " 印刷済フラグ更新中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        With gobjSITZ
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID
        End With
        Return gobjSITZ.FncSITZ_Update_DENPR(0)
    End Function
#End Region
    ''' <summary>
    ''' Loops until it finds a code that is not in SYOHN. Prefix 45 with sequence 123 gives
    ''' 450000000123 before the check digit. A failed check-digit step or an existing code moves on
    ''' to the next sequence; a lookup error returns 0.
    ''' </summary>
    Public Function fncGetNewJAN() As Long
        Dim lngJAN As Long = 0
        Dim intRet As Integer

        intRet = 0
        Do
            gobjCommDB.pfcGetLabelSEQ_999()
            ' The literal is a Long, so the product is computed in Long and does not overflow
            ' Integer.
            gobj共通JAN.mlngInJAN = gintJan1Hedda * 10000000000 + gobjCommDB.mintLabelSEQ_999            ''新JanNO算出
            If gobj共通JAN.fncＪＡＮ_Chk_Add() = True Then                                           ''JANチェックディジット算出
                lngJAN = gobj共通JAN.mlngOutJAN
                intRet = CheckJanExist(lngJAN)
                If intRet = 0 Then
                    Exit Do
                ElseIf intRet = -1 Then
                    Return 0
                End If
            End If
        Loop

        Return lngJAN
    End Function

    ''' <summary>
    ''' Counts SYOHN rows for the company with this code across all stores. Returns the count (0
    ''' means the code is free) or -1 after logging the SQL on error.
    ''' </summary>
    Public Function CheckJanExist(ByVal lngJan As Long) As Integer
        Dim strSQL As String
        Dim dataReader As System.Data.OracleClient.OracleDataReader = Nothing
        Dim cmdDB As New System.Data.OracleClient.OracleCommand
        Dim intRet As Integer

        strSQL = ""
        intRet = 0
        strSQL = strSQL & "select count(*) from SYOHN"
        strSQL = strSQL & " where KAISYA  = " & gintIni会社.ToString
        strSQL = strSQL & "   and CD = " & lngJan.ToString

        Try
            With cmdDB
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
            End With
            dataReader = cmdDB.ExecuteReader()

            If dataReader.Read Then
                intRet = CInt(dataReader.Item(0))
            End If

        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
            intRet = -1
        End Try

        ' Closes the reader whether or not the query succeeded.
        If dataReader IsNot Nothing AndAlso Not dataReader.IsClosed Then dataReader.Close()

        Return intRet
    End Function

    ''' <summary>
    ''' Returns 1 when fncSyohn_Check finds the code for this company and store, otherwise 2.
    ''' </summary>
    Public Function fncGetJAN_Flag(ByVal intTenpo As Integer, ByVal lngJAN As Long) As Integer
        gobjSYOHN.mintKaisya = gintIni会社
        gobjSYOHN.mintTenpo = intTenpo
        gobjSYOHN.mlngCd = lngJAN
        If gobjSYOHN.fncSyohn_Check = True Then
            Return 1
        End If

        Return 2
    End Function

    ''' <summary>
    ''' Finds an undeleted product that matches maker, HINBAN, BUMON, colour, size and all four
    ''' prices. Returns its CD, 0 when there is none, or -1 after logging on error. ROWNUM = 1 keeps
    ''' only one match.
    ''' </summary>
    Public Function fncGetSameDataJAN(ByVal udtM As clsSITZ.ClsSITZ.Data_M, ByVal intTenpo As Integer) As Long
        Dim strSQL As String
        Dim dataReader As System.Data.OracleClient.OracleDataReader = Nothing
        Dim cmdDB As New System.Data.OracleClient.OracleCommand
        Dim lngJAN As Long

        strSQL = ""
        lngJAN = 0

        strSQL = strSQL & " select CD from SYOHN"
        strSQL = strSQL & " where KAISYA = " & gintIni会社.ToString
        If gintSyohnTenpoLock = 0 Then
            strSQL = strSQL & "   and TENPO = " & intTenpo.ToString
        Else
            strSQL = strSQL & "   and TENPO = 0"
        End If
        strSQL = strSQL & "   and MAKER = " & udtM.intMAKER.ToString
        ' Single quotes are doubled so the text stays inside the SQL literal.
        strSQL = strSQL & "   and HINBAN = '" & Replace(udtM.strHINBAN, "'", "''") & "'"
        strSQL = strSQL & "   and BUMON = " & udtM.intBUMON.ToString
        ' When the name-type flags are on, colour and size are matched by name; otherwise they are
        ' matched by number.
        If gblnColorNameType = True Then
            strSQL = strSQL & "   and COLOR = '" & Replace(udtM.strCOLONAME, "'", "''") & "'"
        Else
            strSQL = strSQL & "   and COLONO = " & udtM.intCOLONO
        End If
        If gblnSizeNameType = True Then
            strSQL = strSQL & "   and SSIZE = '" & Replace(udtM.strSIZENAME, "'", "''") & "'"
        Else
            strSQL = strSQL & "   and SIZENO = " & udtM.intSIZENO
        End If
        strSQL = strSQL & "   and UKIN = " & udtM.decUKIN.ToString
        strSQL = strSQL & "   and DKIN = " & udtM.decDKIN.ToString
        strSQL = strSQL & "   and UKINS = " & udtM.decUKINS.ToString
        strSQL = strSQL & "   and DKINS = " & udtM.decDKINS.ToString
        strSQL = strSQL & "   and DELDATE = 0"
        strSQL = strSQL & "   and ROWNUM = 1"

        Try
            With cmdDB
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
            End With
            dataReader = cmdDB.ExecuteReader()

            If dataReader.Read Then
                lngJAN = CLng(dataReader.Item(0))
            End If

        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
            lngJAN = -1
        End Try

        If dataReader IsNot Nothing AndAlso Not dataReader.IsClosed Then dataReader.Close()
        Return lngJAN
    End Function

    ''' <summary>
    ''' Looks up the name-master entry for this main key and size number and returns its name, or ""
    ''' when it is not found.
    ''' </summary>
    Public Function fncGetSIZE_NM(ByVal intMainKey As Integer, ByVal intSIZENO As Integer) As String
        With gobjSName
            .mintKaisya = gintIni会社
            .mintMain = intMainKey
            .mlngSub = intSIZENO
        End With
        If gobjSName.fncSname_Check() = True Then
            Return gobjSName.mstrSname_Name
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Removes every CR and LF, including those in the middle. For example, "AB" + CRLF + "C"
    ''' becomes "ABC". Nothing and "" both return "".
    ''' </summary>
    Public Function TrimCrLf(ByVal strSorce As String) As String
        If strSorce Is Nothing OrElse strSorce = "" Then Return ""

        Return Replace(Replace(strSorce, vbCr, ""), vbLf, "")

    End Function

End Module
