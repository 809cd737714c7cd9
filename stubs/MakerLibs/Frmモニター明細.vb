' Stand-in for the maker's receipt fetch form (Frmモニター明細) and the aggregate form's common part:
' each ShowDialog runs the fetch the caller set up, with parameters, and closes itself.
Namespace Frmモニター明細

    ''' <summary>
    ''' A fetch form: the work is posted from Load (Mono raises Shown only on the first show), and a
    ''' failure is thrown again from ShowDialog to the caller.
    ''' </summary>
    Public MustInherit Class mFrm取得
        Inherits Form
        Private mexFetch As Exception

        ''' <summary>Whether an item is to be fetched.</summary>
        Public Structure Para取得
            Public blnGetFlag As Boolean
        End Structure

        Protected MustOverride Sub sub取得()

        Private Sub mFrm取得_Load(sender As Object, e As EventArgs) Handles Me.Load
            BeginInvoke(New MethodInvoker(AddressOf sub実行))
        End Sub

        Private Sub sub実行()
            Try
                sub取得()
            Catch ex As Exception
                mexFetch = ex
            End Try
            DialogResult = DialogResult.OK
        End Sub

        Public Shadows Function ShowDialog() As DialogResult
            mexFetch = Nothing
            Dim rtn = MyBase.ShowDialog()
            If mexFetch IsNot Nothing Then Throw mexFetch
            Return rtn
        End Function

        ''' <summary>Adds "AND column BETWEEN from AND to" with its two values.</summary>
        Protected Shared Sub subBetween(ByVal sb As System.Text.StringBuilder, ByVal values As List(Of Object), ByVal strCol As String, ByVal lngFrom As Long, ByVal lngTo As Long)
            sb.AppendFormat(" AND {0} BETWEEN @p{1} AND @p{2}", strCol, values.Count, values.Count + 1)
            values.Add(lngFrom)
            values.Add(lngTo)
        End Sub
    End Class

    ''' <summary>Receipt fetch: URTZT rows (T, totals) and URMZT rows (M, lines) with every column.</summary>
    Public Class mFrmモニター明細
        Inherits mFrm取得

        Public Structure Para基本
            Public intOrderBy As Integer
            Public blnWhereFlag As Boolean
            Public lngFrom As Long
            Public lngTo As Long
        End Structure

        Public gcnnMate As OracleConnection
        Public gintBaraType As Integer
        Public gintTABLE As Integer
        Public gblnGeT明細 As Boolean
        Public gblnGet合計 As Boolean
        Public gblnFrmDisp As Boolean
        Public gblnSort As Boolean
        Public gPara基本(40) As Para基本
        Public gPara取得T(60) As Para取得
        Public gPara取得M(60) As Para取得
        Public gdtbOutTableT As New DataTable
        Public gdtbOutTableM As New DataTable

        ''' <summary>Condition items: 1 date, 3 store, 28 receipt row kind (T table only).</summary>
        Private Shared ReadOnly mstrWhereCol As New Dictionary(Of Integer, String) From {{1, "S_DATE"}, {3, "TENPO"}, {28, "DKUBN"}}

        Public Sub subPara_new()
            gintBaraType = 0
            gintTABLE = 0
            gblnGeT明細 = False
            gblnGet合計 = False
            gblnFrmDisp = False
            gblnSort = False
            Array.Clear(gPara基本, 0, gPara基本.Length)
            Array.Clear(gPara取得T, 0, gPara取得T.Length)
            Array.Clear(gPara取得M, 0, gPara取得M.Length)
            gdtbOutTableT = New DataTable
            gdtbOutTableM = New DataTable
        End Sub

        Protected Overrides Sub sub取得()
            If gblnGeT明細 Then gdtbOutTableM = fnc取得("URMZT", "GYO")
            If gblnGet合計 Then gdtbOutTableT = fnc取得("URTZT", "DKUBN")
        End Sub

        Private Function fnc取得(ByVal strTable As String, ByVal strLastKey As String) As DataTable
            Dim sb As New System.Text.StringBuilder("SELECT * FROM " & strTable & " WHERE 1 = 1")
            Dim values As New List(Of Object)
            For Each kv In mstrWhereCol
                If gPara基本(kv.Key).blnWhereFlag AndAlso (kv.Value <> "DKUBN" OrElse strTable = "URTZT") Then
                    subBetween(sb, values, kv.Value, gPara基本(kv.Key).lngFrom, gPara基本(kv.Key).lngTo)
                End If
            Next
            sb.Append(" ORDER BY S_DATE, TENPO, REGNO, DENP, " & strLastKey)
            Return DbRun.Table(gcnnMate, sb.ToString, values.ToArray)
        End Function
    End Class

End Namespace
