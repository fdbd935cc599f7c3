Namespace Global.clsCommDB
    Public Module clsCommDB
        ''' <summary>
        ''' Nothing until assigned; fncGetNM_MyTable treats a Nothing table as no match.
        ''' </summary>
        Public gdtbColor As DataTable = Nothing                                                 ''//色名称 (CD, NM)

        ''' <summary>NM of the row whose CD is objCD, "" when there is none.</summary>
        Public Function fncGetNM_MyTable(ByVal dtbTable As DataTable, ByVal objCD As Object) As String
            If dtbTable Is Nothing Then Return ""
            For Each dr As DataRow In dtbTable.Rows
                ' CLng on both sides lets a CD held as Decimal or as the text 7 match objCD 7. The
                ' first matching row wins, and DBNull on either side throws InvalidCastException.
                If CLng(dr("CD")) = CLng(objCD) Then Return dr("NM").ToString
            Next
            Return ""
        End Function
    End Module

    ''' <summary>
    ''' XmlSerializer needs this root element name. Each field reads the child element of the same
    ''' name and stays Nothing when the file lacks it.
    ''' </summary>
    <Xml.Serialization.XmlRoot("Xml初期設定")>
    Public Class clsXml初期設定
        Public Xml会社, Xml店舗, Xml名称, Xml端末, Xml端末名称, Xml担当者, Xml複数起動, Xmlオラクル As String
        Public XmlCSV_READ_PATH, XmlCSV_READ_PATHLast, XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH, XmlCSV_WRITE_PATHLast, XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH, XmlPDF_PATH, XmlLOG_PATH, XmlLOG As String
        Public Xml端末Level, Xml担当Level, XmlメンテMode, Xml実行チェック, XmlSuperPassWord, XmlPrintNo As String
        Public Xml検索, Xml処理店舗, Xml週開始曜日, Xmlプリンター, Xml合計検証, Xml複数実行, Xml履歴実行 As String
        Public XmlMATE, Xml発仕分配, Xml伝票変更Pass, Xml伝票削除Pass, Xml下代表示 As String
    End Class

    ''' <summary>The connection and component fields that the parts are handed by fncInitDB.</summary>
    Public Class mclsDBParts
        ''' <summary>
        ''' Subclass queries call through mobjcommDB and pass mcnnMate, so both must be assigned
        ''' before any such query runs.
        ''' </summary>
        Public mcnnMate As OracleClient.OracleConnection
        Public mobjcommDB As mclsCommDB
    End Class

    Public Class mclsCommDB
        ''' <summary>
        ''' mstrPATH roots the INI and log folders, and mstrPGMID names both the settings file and
        ''' the error log, so set both before pfc共通開始.
        ''' </summary>
        Public mstrPATH As String = ""
        Public mstrPGMID As String = ""
        Public Xml初期設定 As New clsXml初期設定
        Public mcnnMate As New OracleClient.OracleConnection
        ''' <summary>
        ''' Numbers read from the database clock: 20261201 for the date, while 09:30:15 becomes
        ''' 93015 because the Integer drops the leading zero.
        ''' </summary>
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mintLabelSEQ_999 As Integer

        ''' <summary>Loads INI\(PGMID).xml under mstrPATH into Xml初期設定.</summary>
        Public Function pfc共通開始(ByVal frmOwner As Form) As Boolean
            ' A missing or unfitting file gives False and leaves Xml初期設定 as it was. On success the
            ' whole object is replaced, so settings absent from the file become Nothing.
            Try
                Using stm As New IO.FileStream(IO.Path.Combine(mstrPATH, "INI", mstrPGMID & ".xml"), IO.FileMode.Open, IO.FileAccess.Read)
                    Xml初期設定 = CType(New Xml.Serialization.XmlSerializer(GetType(clsXml初期設定)).Deserialize(stm), clsXml初期設定)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function pfcDBOpen() As Boolean
            Try
                ' Needs a successful pfc共通開始 first, since the connection string comes only from
                ' the settings.
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function pfcGetSysdate() As Boolean
            Dim objRow() As Object = pfcSelectRow(mcnnMate, "SELECT TO_CHAR(SYSDATE,'YYYYMMDD'), TO_CHAR(SYSDATE,'HH24MISS') FROM DUAL")
            If objRow Is Nothing Then Return False
            mintSYSDATE = CInt(objRow(0))
            mintSYSDATE_Time = CInt(objRow(1))
            Return True
        End Function

        Public Function pfcGetLabelSEQ_999() As Boolean
            ' NEXTVAL uses up a number on every call, even when the caller discards it.
            Dim objRow() As Object = pfcSelectRow(mcnnMate, "SELECT LABEL_SEQ_999.NEXTVAL FROM DUAL")
            If objRow Is Nothing Then Return False
            mintLabelSEQ_999 = CInt(objRow(0))
            Return True
        End Function

        ''' <summary>
        ''' The first row of the query, Nothing when there is none or the query fails (logged).
        ''' objPrm holds bind names and values in turn.
        ''' </summary>
        Public Function pfcSelectRow(ByVal cnn As OracleClient.OracleConnection, ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As Object()
            Dim cmdDB As New OracleClient.OracleCommand(strSQL, cnn)
            Dim dataReader As OracleClient.OracleDataReader = Nothing
            Try
                ' Index i holds a name and i + 1 its value. An odd count leaves the last name
                ' unbound, and an empty list binds nothing.
                For i As Integer = 0 To objPrm.Length - 2 Step 2
                    cmdDB.Parameters.AddWithValue(CStr(objPrm(i)), objPrm(i + 1))
                Next
                dataReader = cmdDB.ExecuteReader()
                If dataReader.Read = False Then Return Nothing
                Dim objRow(dataReader.FieldCount - 1) As Object
                ' NULL columns arrive as DBNull.Value, which the callers' CInt and CDec
                ' conversions reject.
                dataReader.GetValues(objRow)
                Return objRow
            Catch ex As Exception
                psbログ出力ERR(mstrPGMID, strSQL, ex)
                Return Nothing
            Finally
                ' Also runs on the early Return Nothing when no row came back.
                If dataReader IsNot Nothing AndAlso Not dataReader.IsClosed Then dataReader.Close()
            End Try
        End Function

        ''' <summary>Appends a dated line to (PGMID)_ERR.log in the log path (under mstrPATH when relative).</summary>
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, ByVal ex As Exception)
            ' Nothing in XmlLOG_PATH becomes empty, which puts the log in mstrPATH itself. An
            ' absolute path such as C:\LOG replaces mstrPATH, because Path.Combine keeps the
            ' rooted part.
            Dim strDir As String = IO.Path.Combine(mstrPATH, "" & Xml初期設定.XmlLOG_PATH)
            IO.Directory.CreateDirectory(strDir)
            IO.File.AppendAllText(IO.Path.Combine(strDir, strPGMID & "_ERR.log"),
                                  Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & strPGMID & vbTab & strSQL &
                                  If(ex Is Nothing, "", vbTab & ex.Message) & vbCrLf)
        End Sub
    End Class
End Namespace
