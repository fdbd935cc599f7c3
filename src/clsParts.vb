' Parts that this program only creates and hands the connection; their screens and queries are not
' used here.
Namespace Global.clsTANTO
    ''' <summary>
    ''' Adds nothing to mclsDBParts, like the other parts down to ClsHACY, so assigning mcnnMate and
    ''' mobjcommDB is all their setup takes.
    ''' </summary>
    Public Class mclsTANTO
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsTENPO
    Public Class mclsTENPO
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsSIIRE
    Public Class mclsSIIRE
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsBUMON
    Public Class mclsBUMON
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsTAXMF
    Public Class mclsTAXMF
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsMAKER
    Public Class mclsMAKER
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsHINBAN
    Public Class mclsHINBAN
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsTAGTR
    Public Class mclsTAGTR
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.clsHACY
    Public Class ClsHACY
        Inherits clsCommDB.mclsDBParts
    End Class
End Namespace

Namespace Global.frmMASTER_GET
    ''' <summary>
    ''' Not an mclsDBParts: the form carries its own fields, and its common object is named mobjCmn,
    ''' not mobjcommDB.
    ''' </summary>
    Public Class mfrmMASTER_GET
        Public mcnnMate As OracleClient.OracleConnection
        Public mobjCmn As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.frmDENP_GET
    ''' <summary>
    ''' Here the common object is named gobjCommDB, a third name for the same type.
    ''' </summary>
    Public Class mFrmDENP_GET
        Public mcnnMate As OracleClient.OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.frmSIZEPATTERN_Out
    ''' <summary>
    ''' Holds only a connection and no mclsCommDB field.
    ''' </summary>
    Public Class mFrmSizePattern_Out
        Public mcnnMate As OracleClient.OracleConnection
    End Class
End Namespace
