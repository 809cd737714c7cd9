' Stand-in for the maker's master classes (clsTENPO, clsSYSTM, clsBUMON, clsSYOHN, clsKMF, clsMAKER,
' clsSNAME): each reads its master table for one key through its connection, with parameters.
' A Clear leaves strings "" and numbers 0; a get returns True and fills entry 0 when the row exists.

Namespace clsMaster
    ''' <summary>What every master class holds: the connection, the common class and a free query.</summary>
    Public MustInherit Class mclsMaster
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mDBTable As DataTable

        ''' <summary>Runs the SQL into mDBTable; False (and a log line) when it fails.</summary>
        Public Function fncSQL_DataTable_EXEC(ByVal strSQL As String) As Boolean
            Try
                mDBTable = DbRun.Table(mcnnMate, strSQL)
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力(ex.Message)
                Return False
            End Try
        End Function
    End Class
End Namespace

Namespace clsTENPO
    Public Class mclsTENPO
        Inherits clsMaster.mclsMaster
        Public Structure TENPO
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mstrKANA As String
        End Structure
        Public mudtTENPO(0) As TENPO

        Public Sub psbClear()
            mudtTENPO(0) = New TENPO With {.mstrNM = "", .mstrKANA = ""}
        End Sub

        Public Function fnc店舗_get() As Boolean
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT NM, KANA FROM TENPO WHERE KAISYA = @p0 AND CD = @p1", mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintCD)
            If row Is Nothing Then Return False
            mudtTENPO(0).mstrNM = DbRun.Str(row, "NM")
            mudtTENPO(0).mstrKANA = DbRun.Str(row, "KANA")
            Return True
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Class mclsSYSTM
        Inherits clsMaster.mclsMaster
        Public Structure SYSTM
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
            Public mstrADDR1 As String
            Public mstrADDR2 As String
            Public mstrNM As String
            Public mstrTEL As String
        End Structure
        Public mudtSYSTM(0) As SYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New SYSTM With {.mstrADDR1 = "", .mstrADDR2 = "", .mstrNM = "", .mstrTEL = ""}
        End Sub

        Public Function fncシステム_get() As Boolean
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT NM, ADDR1, ADDR2, TEL, HAJIME, SIME FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)
            If row Is Nothing Then Return False
            With mudtSYSTM(0)
                .mstrNM = DbRun.Str(row, "NM")
                .mstrADDR1 = DbRun.Str(row, "ADDR1")
                .mstrADDR2 = DbRun.Str(row, "ADDR2")
                .mstrTEL = DbRun.Str(row, "TEL")
                .mintHAJIME = DbRun.Num(row, "HAJIME")
                .mintSIME = DbRun.Num(row, "SIME")
            End With
            Return True
        End Function
    End Class
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Inherits clsMaster.mclsMaster
        Public Structure BUMON
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mintGRUP As Integer
        End Structure
        Public mudtBUMON(0) As BUMON

        Public Sub sub部門_Clear_All()
            mudtBUMON(0) = New BUMON
        End Sub

        Public Function fnc部門_get() As Boolean
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT GRUP FROM BUMON WHERE KAISYA = @p0 AND CD = @p1", mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
            If row Is Nothing Then Return False
            mudtBUMON(0).mintGRUP = DbRun.Num(row, "GRUP")
            Return True
        End Function
    End Class
End Namespace

Namespace clsSYOHN
    Public Class mclsSYOHN
        Inherits clsMaster.mclsMaster
        Public Structure SYOHN
            Public mintKAISYA As Integer
            Public mintTENPO As Integer
            Public mlngCD As Long
            Public mstrNM As String
            Public mstrKIKAKU As String
            Public mintCLASS As Integer
            Public mintREPOT As Integer
        End Structure
        Public mudtSYOHN(0) As SYOHN
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mstrSyohn_Name As String = ""

        Public Sub sub商品_Clear_All()
            mudtSYOHN(0) = New SYOHN With {.mstrNM = "", .mstrKIKAKU = ""}
        End Sub

        Public Function fnc商品_get() As Boolean
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT NM, KIKAKU, CLASS, REPOT FROM SYOHN WHERE KAISYA = @p0 AND TENPO = @p1 AND CD = @p2", _
                                     mudtSYOHN(0).mintKAISYA, mudtSYOHN(0).mintTENPO, mudtSYOHN(0).mlngCD)
            If row Is Nothing Then Return False
            With mudtSYOHN(0)
                .mstrNM = DbRun.Str(row, "NM")
                .mstrKIKAKU = DbRun.Str(row, "KIKAKU")
                .mintCLASS = DbRun.Num(row, "CLASS")
                .mintREPOT = DbRun.Num(row, "REPOT")
            End With
            Return True
        End Function

        ''' <summary>True and the name in mstrSyohn_Name when product mlngCd of store mintTenpo exists.</summary>
        Public Function fncSyohn_Check() As Boolean
            mudtSYOHN(0) = New SYOHN With {.mintKAISYA = mintKaisya, .mintTENPO = mintTenpo, .mlngCD = mlngCd}
            mstrSyohn_Name = ""
            If Not fnc商品_get() Then Return False
            mstrSyohn_Name = mudtSYOHN(0).mstrNM
            Return True
        End Function
    End Class
End Namespace

Namespace clsKMF
    Public Class mclsKMF
        Inherits clsMaster.mclsMaster
        Public mintKaisya As Integer
        Public mlngCd As Long
        Public mstrKmf_Name As String = ""

        ''' <summary>True and the name in mstrKmf_Name when customer mlngCd exists.</summary>
        Public Function fncKmf_Check() As Boolean
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT NM FROM KMF WHERE KAISYA = @p0 AND CCD = @p1", mintKaisya, mlngCd)
            mstrKmf_Name = ""
            If row Is Nothing Then Return False
            mstrKmf_Name = DbRun.Str(row, "NM")
            Return True
        End Function
    End Class
End Namespace

Namespace clsMAKER
    Public Class mclsMAKER
        Inherits clsMaster.mclsMaster
    End Class
End Namespace

Namespace clsSNAME
    Public Class mclsSNAME
        Inherits clsMaster.mclsMaster
        Public Structure SNAME
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mstrNM2 As String
            Public mdecVALUE1 As Decimal
        End Structure
        Public mudtSNAME(0) As SNAME

        Public Function fncその他名_get() As Boolean
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT NM2, VALUE1 FROM SNAME WHERE KAISYA = @p0 AND MAIN = @p1 AND SUB = @p2", _
                                     mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
            If row Is Nothing Then Return False
            mudtSNAME(0).mstrNM2 = DbRun.Str(row, "NM2")
            mudtSNAME(0).mdecVALUE1 = DbRun.Num(row, "VALUE1")
            Return True
        End Function
    End Class
End Namespace
