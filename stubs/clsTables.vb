' Stand-in for the maker's shared table classes behind gobjSystm, gobjSname, gobjBaihen and
' gobjSyohn配列: only the members H1116MT calls, doing their SQL on PostgreSQL.
Namespace clsCommDB

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
        Public mintSIDENGYO As Integer
    End Structure

    'システム
    Public Class clsSYSTM
        Inherits clsCommBase
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        Public Function fncシステム_get() As Boolean
            Using rdr = mcnn.FncCommand(mtrn, "SELECT HAJIME, SIME, SIDENGYO FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA).ExecuteReader()
                If Not rdr.Read() Then Return False
                mudtSYSTM(0).mintHAJIME = CInt(rdr(0))
                mudtSYSTM(0).mintSIME = CInt(rdr(1))
                mudtSYSTM(0).mintSIDENGYO = CInt(rdr(2))
            End Using
            Return True
        End Function
    End Class

    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
    End Structure

    'その他名称
    Public Class clsSNAME
        Inherits clsCommBase
        Public mudtSNAME(0) As udtSNAME

        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Using cmd = mcnn.FncCommand(mtrn, "SELECT VALUE1 FROM SNAME WHERE KAISYA = @p0 AND MAIN = @p1 AND SUB = @p2", .mintKAISYA, .mintMAIN, .mlngSUB)
                    Dim obj = cmd.ExecuteScalar()
                    If obj Is Nothing Then Return False
                    .mdecVALUE1 = CDec(obj)
                End Using
            End With
            Return True
        End Function
    End Class

    '予約売価変更
    Public Class clsBAIHEN
        Inherits clsCommBase
        Public mintKaisya As Integer
        Public IsBAIHN_K As Boolean

        '店舗・予約コードの範囲と適用日の予約を dt に読む
        Public Function Fnc売変適用取得(ByVal dt As DataTable, ByVal intTenpo_S As Integer, ByVal intTenpo_E As Integer, ByVal intDate As Integer, ByVal intCd_S As Integer, ByVal intCd_E As Integer) As Boolean
            Dim strSQL = "SELECT TENPO, JAN, UKINS, UKIN, DKINS, DKIN, TAXNO, TAXNO2, TAXNO_D, UKINS_K2, UKIN_K2 FROM BAIHEN" &
                " WHERE KAISYA = @p0 AND TENPO BETWEEN @p1 AND @p2 AND TEKIDATE = @p3 AND YOYAKU_CD BETWEEN @p4 AND @p5"
            If IsBAIHN_K Then strSQL &= " AND BAIHN_K = 1"
            Using rdr = mcnn.FncCommand(mtrn, strSQL & " ORDER BY TENPO, JAN", mintKaisya, intTenpo_S, intTenpo_E, intDate, intCd_S, intCd_E).ExecuteReader()
                dt.Load(rdr)
            End Using
            Return True
        End Function
    End Class

    '商品マスタ（配列更新）
    Public Class clsSyohn配列
        Inherits clsCommBase
        Public mbln有効(150) As Boolean
        Public gintMax As Integer
        Public mintKAISYA(), mintTENPO(), mintTNMTNO(), mintHENDATE(), mintKOSDATE(), mintKOSTIME() As Integer
        Public mlngCD() As Long
        Public mstrPGMID() As String
        Public mdecUKINS(), mdecUKIN(), mdecDKINS(), mdecDKIN(), mdecUKINS_K2(), mdecUKIN_K2() As Decimal
        Public mintTAXNO(), mintTAXNO2(), mintTAXNO_D() As Integer

        '有効フラグの番号と列名
        Private Shared ReadOnly mint項目No() As Integer = {33, 34, 35, 36, 138, 139, 140, 141, 142}
        Private Shared ReadOnly mstr項目名() As String = {"UKINS", "UKIN", "DKINS", "DKIN", "TAXNO_D", "TAXNO", "TAXNO2", "UKINS_K2", "UKIN_K2"}

        Public Sub SubSyohn配列_Clear()
            gintMax = 0
            SubSyohn配列_ReDim(0)
        End Sub

        Public Sub SubSyohn配列_ReDim(ByVal intCnt As Integer)
            ReDim mintKAISYA(intCnt), mintTENPO(intCnt), mintTNMTNO(intCnt), mintHENDATE(intCnt), mintKOSDATE(intCnt), mintKOSTIME(intCnt)
            ReDim mlngCD(intCnt), mstrPGMID(intCnt)
            ReDim mdecUKINS(intCnt), mdecUKIN(intCnt), mdecDKINS(intCnt), mdecDKIN(intCnt), mdecUKINS_K2(intCnt), mdecUKIN_K2(intCnt)
            ReDim mintTAXNO(intCnt), mintTAXNO2(intCnt), mintTAXNO_D(intCnt)
        End Sub

        '有効フラグの立った列と更新情報を KAISYA, TENPO, CD で更新
        Public Function FncSyohn_UpDate配列() As Boolean
            Dim arr() As Array = {mdecUKINS, mdecUKIN, mdecDKINS, mdecDKIN, mintTAXNO_D, mintTAXNO, mintTAXNO2, mdecUKINS_K2, mdecUKIN_K2}
            Dim lst有効 = Enumerable.Range(0, mint項目No.Length).Where(Function(c) mbln有効(mint項目No(c))).ToList()
            Dim strSet = "TNMTNO = @p3, PGMID = @p4, HENDATE = @p5, KOSDATE = @p6, KOSTIME = @p7"
            For k = 0 To lst有効.Count - 1
                strSet &= ", " & mstr項目名(lst有効(k)) & " = @p" & (k + 8)
            Next
            Return Fnc全件実行("UPDATE SYOHN SET " & strSet & " WHERE KAISYA = @p0 AND TENPO = @p1 AND CD = @p2",
                               Function(i) New Object() {mintTNMTNO(i), mstrPGMID(i), mintHENDATE(i), mintKOSDATE(i), mintKOSTIME(i)}.Concat(lst有効.Select(Function(c) arr(c).GetValue(i))))
        End Function

        Public Function FncSSyohn_Delete配列() As Boolean
            Return Fnc全件実行("DELETE FROM SSYOHN WHERE KAISYA = @p0 AND TENPO = @p1 AND CD = @p2")
        End Function

        Public Function FncSSyohn_InsertSelect配列() As Boolean
            Return Fnc全件実行("INSERT INTO SSYOHN SELECT * FROM SYOHN WHERE KAISYA = @p0 AND TENPO = @p1 AND CD = @p2")
        End Function

        '配列の各キー（@p0–@p2）と、あればその行の値（@p3 以降）で SQL を実行
        Private Function Fnc全件実行(ByVal strSQL As String, Optional ByVal fnc値 As Func(Of Integer, IEnumerable(Of Object)) = Nothing) As Boolean
            Try
                For i = 0 To gintMax - 1
                    Dim values = New Object() {mintKAISYA(i), mintTENPO(i), mlngCD(i)}.Concat(If(fnc値 Is Nothing, {}, fnc値(i)))
                    Using cmd = mcnn.FncCommand(mtrn, strSQL, values.ToArray())
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力("商品マスタ更新エラー," & ex.Message)
                Return False
            End Try
        End Function
    End Class

End Namespace
