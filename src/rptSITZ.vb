''' <summary>The purchase slip: one page a slip, its lines, and its totals.</summary>
Public Class rptSITZ
    Inherits ReportEngine.Report

    Public Sub New()
        ' A change in any of these columns starts a new page, so a slip is told apart by KUBN,
        ' store, supplier name, date and number together.
        GroupFields.AddRange({"KUBN", "TENPO", "SIIRE_NM", "DDATE", "DENP"})
        Header.AddRange({New ReportEngine.Field("店舗", "TENPO_NM", 0), New ReportEngine.Field("仕入先", "SIIRE_NM", 0),
                         New ReportEngine.Field("伝票日付", "DDATE", 0), New ReportEngine.Field("伝票番号", "DENP", 0),
                         New ReportEngine.Field("担当者", "TANTO_NM", 0), New ReportEngine.Field("備考", "MEMO", 0)})
        ' Each Field gives a caption, a source column and a width; every column named in these
        ' lists must come from the print query.
        Detail.AddRange({New ReportEngine.Field("行", "GYO", 4), New ReportEngine.Field("JAN", "JAN", 15),
                         New ReportEngine.Field("商品名", "JAN_NM", 20), New ReportEngine.Field("品番", "HINBAN", 12),
                         New ReportEngine.Field("色", "COLOR_NM", 8), New ReportEngine.Field("サイズ", "SIZE_NM", 8),
                         New ReportEngine.Field("数量", "KOSU", 8), New ReportEngine.Field("原単価", "DKINN", 10),
                         New ReportEngine.Field("原価金額", "DKEIN", 12), New ReportEngine.Field("売単価", "UKINN", 10),
                         New ReportEngine.Field("売価金額", "UKEIN", 12)})
        ' The footer reads TKOSU, TDKEIN and TUKEIN, the slip totals, not the detail columns KOSU,
        ' DKEIN and UKEIN.
        Footer.AddRange({New ReportEngine.Field("合計数量", "TKOSU", 0), New ReportEngine.Field("原価金額計", "TDKEIN", 0),
                         New ReportEngine.Field("売価金額計", "TUKEIN", 0)})
    End Sub
End Class
