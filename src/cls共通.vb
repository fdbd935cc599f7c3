Namespace Global.cls共通
    Public Class mClsＪＡＮ管理
        Public mlngInJAN As Long
        Public mlngOutJAN As Long

        ''' <summary>Appends the JAN (EAN-13) check digit to the 12 digits of mlngInJAN.</summary>
        Public Function fncＪＡＮ_Chk_Add() As Boolean
            Dim strJAN As String = mlngInJAN.ToString
            Dim intSum As Integer = 0
            ' Only 12-digit inputs pass; otherwise mlngOutJAN keeps its old value.
            If mlngInJAN < 100000000000 OrElse mlngInJAN > 999999999999 Then Return False
            For i As Integer = 0 To 11
                ' Weights alternate 1, 3 from the left. For 450000000123 the sum is 4+15+3+2+9 =
                ' 33, so the digit is (10 - 3) Mod 10 = 7, giving 4500000001237.
                intSum += CInt(strJAN.Substring(i, 1)) * If(i Mod 2 = 0, 1, 3)
            Next
            mlngOutJAN = mlngInJAN * 10 + (10 - intSum Mod 10) Mod 10
            Return True
        End Function
    End Class

    Public Class mFrmPassWord
    End Class

    Public Class mclsTAX
    End Class

    Public Class mcls4Out5in
    End Class
End Namespace
