Namespace Global.clsSYSTM
    ''' <summary>
    ''' Reads the company settings row of SYSTM: the company key goes into mudtSYSTM(0).mintKAISYA
    ''' and the results come back in the same element.
    ''' </summary>
    Public Class mclsSYSTM
        Inherits clsCommDB.mclsDBParts
        Public Structure udtSYSTM
            Public mintKAISYA As Integer
            Public mintSIRLOCK As Integer
            Public mintHASU As Integer
            Public mintSIDENGYO As Integer
        End Structure
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ' ReDim without Preserve resets element 0 to zeros, company key included, so
            ' mintKAISYA must be set again before fncシステム_get.
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>Reads the SYSTM row of mudtSYSTM(0).mintKAISYA; False when there is none.</summary>
        Public Function fncシステム_get() As Boolean
            Dim objRow() As Object = mobjcommDB.pfcSelectRow(mcnnMate,
                "SELECT SIRLOCK, HASU, SIDENGYO FROM SYSTM WHERE KAISYA = :KAISYA", "KAISYA", mudtSYSTM(0).mintKAISYA)
            ' On False the earlier SIRLOCK, HASU and SIDENGYO values stay in place.
            If objRow Is Nothing Then Return False
            mudtSYSTM(0).mintSIRLOCK = CInt(objRow(0))
            mudtSYSTM(0).mintHASU = CInt(objRow(1))
            mudtSYSTM(0).mintSIDENGYO = CInt(objRow(2))
            Return True
        End Function
    End Class
End Namespace

Namespace Global.clsSNAME
    ''' <summary>
    ''' Holds two lookups with separate keys: fncその他名_get reads the key in mudtSNAME(0), and
    ''' fncSname_Check reads the mintKaisya, mintMain and mlngSub fields.
    ''' </summary>
    Public Class mclsSNAME
        Inherits clsCommDB.mclsDBParts
        Public Structure udtSNAME
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
            Public mdecVALUE2 As Decimal
        End Structure
        Public mudtSNAME(0) As udtSNAME
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        Public mstrSname_Name As String = ""

        ''' <summary>Reads VALUE1 and VALUE2 of the mudtSNAME(0) key; False when there is no such row.</summary>
        Public Function fncその他名_get() As Boolean
            ' With on the array element writes VALUE1 and VALUE2 back into mudtSNAME(0) itself,
            ' not into a copy.
            With mudtSNAME(0)
                Dim objRow() As Object = mobjcommDB.pfcSelectRow(mcnnMate,
                    "SELECT VALUE1, VALUE2 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB",
                    "KAISYA", .mintKAISYA, "MAIN", .mintMAIN, "SUB", .mlngSUB)
                If objRow Is Nothing Then Return False
                .mdecVALUE1 = CDec(objRow(0))
                .mdecVALUE2 = CDec(objRow(1))
            End With
            Return True
        End Function

        ''' <summary>Reads the name of mintKaisya, mintMain, mlngSub into mstrSname_Name.</summary>
        Public Function fncSname_Check() As Boolean
            Dim objRow() As Object = mobjcommDB.pfcSelectRow(mcnnMate,
                "SELECT NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB",
                "KAISYA", mintKaisya, "MAIN", mintMain, "SUB", mlngSub)
            If objRow Is Nothing Then Return False
            ' A NULL NM gives an empty name with True, since DBNull.ToString returns an empty
            ' string. When there is no row, the previous name is kept.
            mstrSname_Name = objRow(0).ToString
            Return True
        End Function
    End Class
End Namespace

Namespace Global.clsSYOHN
    Public Class mclsSYOHN
        Inherits clsCommDB.mclsDBParts
        ''' <summary>
        ''' 0, the default, checks the product at mintTenpo; any other value checks store 0 instead,
        ''' so lock 1 with store 5 queries TENPO 0.
        ''' </summary>
        Public mintSyohnTenpoLock As Integer = 0
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long

        ''' <summary>
        ''' True when a live product with the code exists: at mintTenpo when the store lock is 0,
        ''' else at store 0.
        ''' </summary>
        Public Function fncSyohn_Check() As Boolean
            ' Only existence counts: any live row (DELDATE 0) gives True, and a failed query gives
            ' False just like a missing product.
            Return mobjcommDB.pfcSelectRow(mcnnMate,
                "SELECT CD FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD AND DELDATE = 0",
                "KAISYA", mintKaisya, "TENPO", If(mintSyohnTenpoLock = 0, mintTenpo, 0), "CD", mlngCd) IsNot Nothing
        End Function
    End Class
End Namespace
