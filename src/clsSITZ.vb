Namespace Global.clsSITZ
    Public Class ClsSITZ
        Inherits clsCommDB.mclsDBParts

        Public Structure Data_M
            Public intMAKER As Integer
            Public strHINBAN As String
            Public intBUMON As Integer
            Public strCOLONAME As String
            Public intCOLONO As Integer
            Public strSIZENAME As String
            Public intSIZENO As Integer
            Public decUKIN As Decimal
            Public decDKIN As Decimal
            Public decUKINS As Decimal
            Public decDKINS As Decimal
        End Structure

        Public Structure Data_T
            Public intGYO As Integer
            Public lngTANTO As Long
            Public decTKOSU, decTDKEI, decTDKEIS, decTDKEIN, decTUKEI, decTUKEIS, decTUKEIN As Decimal
            Public decSZEI_TAISYO_D, decSZEI_TAISYO_U, decUZEI_TAISYO_D, decUZEI_TAISYO_U As Decimal
            Public decHZEI_TAISYO_D, decHZEI_TAISYO_U As Decimal
            Public decNEBIKI, decSORYO, decTAXKIN As Decimal
            Public intITAK As Integer
            Public decSKEI As Decimal
            Public lngTEGATA As Long
            Public intTEDATE As Integer
            Public decTESURYO As Decimal
            Public lngZAN As Long
            Public strMEMO As String
            Public intDENPR As Integer
        End Structure

        ''' <summary>
        ''' Key of one slip line; the current-slip print test fills all seven fields before building
        ''' its query.
        ''' </summary>
        Public Structure Data_Key
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDDATE As Integer
            Public intDENP As Integer
            Public intSEQ As Integer
        End Structure

        ''' <summary>
        ''' Assigned as a whole by callers; every field is an Integer, so the tests put dates in as
        ''' numbers such as 20261201.
        ''' </summary>
        Public mudtKey As Data_Key
        Public mintKaisya As Integer
        ''' <summary>
        ''' Used by FncSITZ_Update_DENPR for UPDPGM and its log, while FncSQL_DataTable_EXEC logs
        ''' under mobjcommDB.mstrPGMID, so the two are set separately.
        ''' </summary>
        Public mstrPGMID As String = ""

        ''' <summary>
        ''' Replaces the rows and columns of dtb with the query's result and returns the row count;
        ''' -1 when the query fails (logged).
        ''' </summary>
        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Try
                ' Reset drops rows, columns and constraints first, so the schema comes fresh from
                ' each query and a failed query leaves dtb empty.
                dtb.Reset()
                ' Fill returns the rows added: two slip lines give 2 and no rows give 0, which
                ' keeps them apart from the -1 of a failure.
                Return New OracleClient.OracleDataAdapter(strSQL, mcnnMate).Fill(dtb)
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mobjcommDB.mstrPGMID, strSQL, ex)
                Return -1
            End Try
        End Function

        ''' <summary>Sets DENPR on the company's slip headers still marked for printing (DENPR = 1).</summary>
        Public Function FncSITZ_Update_DENPR(ByVal intDENPR As Integer) As Boolean
            ' There is no slip key: every row of mintKaisya that has DENPR 1 when this runs
            ' receives intDENPR.
            Dim strSQL As String = "UPDATE SITZT SET DENPR = :DENPR, UPDPGM = :PGMID WHERE KAISYA = :KAISYA AND DENPR = 1"
            Dim cmdDB As New OracleClient.OracleCommand(strSQL, mcnnMate)
            Try
                cmdDB.Parameters.AddWithValue("DENPR", intDENPR)
                cmdDB.Parameters.AddWithValue("PGMID", mstrPGMID)
                cmdDB.Parameters.AddWithValue("KAISYA", mintKaisya)
                ' The affected row count is not checked, so zero updated rows still return True.
                cmdDB.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function
    End Class
End Namespace
