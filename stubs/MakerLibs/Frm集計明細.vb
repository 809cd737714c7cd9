' Stand-in for the maker's aggregate form (Frm集計明細): each ShowDialog sums the receipt lines
' (URMZT with BUMON) by the items the caller groups, with parameters, and closes itself.
Namespace Frm集計明細

    Public Class mFrm集計明細
        Inherits Frmモニター明細.mFrm取得

        Public Structure Para基本
            Public intGroup As Integer
            Public blnWhereFlag As Boolean
            Public lngFrom As Long
            Public lngTo As Long
        End Structure

        Public gcnnMate As OracleConnection
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gPara基本(40) As Para基本
        Public gPara取得(60) As Para取得
        Public gPara明細(20) As Para取得
        Public gudtOutTable_1 As New DataTable

        ''' <summary>Items: 1 date, 3 store, 4 major category, 5 category, 6 department; expression and output name.</summary>
        Private Shared ReadOnly mstrItem As New Dictionary(Of Integer, String()) From {
            {1, {"M.S_DATE", "GDATE"}}, {3, {"M.TENPO", "GTENPO"}}, {4, {"NVL(B.DAI, 0)", "GDAI"}},
            {5, {"NVL(B.GRUP, 0)", "GBUNRI"}}, {6, {"M.BUMON", "GBUMON"}}}

        ''' <summary>No grouping (intGroup -1), no conditions, empty output.</summary>
        Public Sub subPara_new()
            gintDataTableNo = 0
            gintBaraType = 0
            gblnFrmDisp = False
            gintTanaDate = 0
            Array.Clear(gPara基本, 0, gPara基本.Length)
            For i = 0 To gPara基本.Length - 1
                gPara基本(i).intGroup = -1
            Next
            Array.Clear(gPara取得, 0, gPara取得.Length)
            Array.Clear(gPara明細, 0, gPara明細.Length)
            gudtOutTable_1 = New DataTable
        End Sub

        Protected Overrides Sub sub取得()
            Dim values As New List(Of Object)
            Dim sbWhere As New System.Text.StringBuilder(" WHERE 1 = 1")
            Dim lstGroup As New SortedList(Of Integer, String)
            Dim strSelect = ""
            For Each kv In mstrItem
                With gPara基本(kv.Key)
                    If .blnWhereFlag Then subBetween(sbWhere, values, kv.Value(0), .lngFrom, .lngTo)
                    If .intGroup >= 0 Then
                        lstGroup.Add(.intGroup, kv.Value(0))
                        strSelect &= kv.Value(0) & " AS " & kv.Value(1) & ", "
                    Else
                        strSelect &= "0 AS " & kv.Value(1) & ", "
                    End If
                End With
            Next
            Dim strSQL = "SELECT " & strSelect & _
                "SUM(M.KOSU) AS URIALL_KOSU, SUM(M.URKEI) AS URIALL_URKEI, SUM(M.DKEI) AS URIALL_DKEI, " & _
                "COUNT(DISTINCT M.S_DATE, M.TENPO, M.REGNO, M.DENP) AS KYAKU_KSUU " & _
                "FROM URMZT M LEFT JOIN BUMON B ON B.KAISYA = M.KAISYA AND B.CD = M.BUMON" & sbWhere.ToString
            If lstGroup.Count > 0 Then
                Dim strGroup = String.Join(", ", lstGroup.Values)
                strSQL &= " GROUP BY " & strGroup & " ORDER BY " & strGroup
            End If
            gudtOutTable_1 = DbRun.Table(gcnnMate, strSQL, values.ToArray)
        End Sub
    End Class

End Namespace
