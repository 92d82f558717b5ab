Namespace Global.clsIDOT

    ''' <summary>
    ''' 組替伝票（IDOTZ）の読込・登録・変更・削除
    ''' </summary>
    Public Class ClsIDOT

        Public Structure Data_Key
            Dim intKAISYA As Integer
            Dim intS_DATE As Integer
            Dim intTENPO As Integer
            Dim intATEN As Integer
            Dim intKUBN As Integer        '11:分解 12:統合
            Dim intDDATE As Integer
            Dim intDENP As Integer
            Dim intSEQ As Integer
        End Structure

        Public Structure Data_M
            Dim intLine As Integer
            Dim lngTANTO As Long
            Dim intMKUBN As Integer
            Dim intBGYO As Integer
            Dim intSIIRE As Integer
            Dim intMAKER As Integer
            Dim intBUMON As Integer
            Dim intABUMON As Integer
            Dim lngJAN As Long
            Dim intITAK As Integer
            Dim intTAXKUBN As Integer
            Dim decKOSU As Decimal
            Dim decDKIN As Decimal
            Dim decDKINS As Decimal
            Dim decUKIN As Decimal
            Dim decUKINS As Decimal
            Dim decDKEI As Decimal
            Dim decDKEIS As Decimal
            Dim decUKEI As Decimal
            Dim decUKEIS As Decimal
            Dim intFRKUBN As Integer
            Dim intSKUBN As Integer
            Dim intZKOSIN As Integer
            Dim intNDATE As Integer
            Dim strHINBAN As String
            Dim intCOLONO As Integer
            Dim intSIZENO As Integer
            Dim intKISETU As Integer
            Dim strCOLONAME As String
            Dim strSIZENAME As String
            Dim strMEMO As String
            ''' <summary>
            ''' Lines with a nonzero value here are skipped when saving, and GYO is numbered over
            ''' the remaining lines only.
            ''' </summary>
            Dim intchkDelete As Integer   '1:削除（登録しない）
            Dim intERR As Integer
        End Structure

        '----- 明細の列（Data_M の項目名から先頭3文字を除いた名前） -----
        Private Const C_明細列 As String = "TANTO,MKUBN,BGYO,SIIRE,MAKER,BUMON,ABUMON,JAN,ITAK,TAXKUBN,KOSU,DKIN,DKINS,UKIN,UKINS,DKEI,DKEIS,UKEI,UKEIS," & _
                                          "FRKUBN,SKUBN,ZKOSIN,NDATE,HINBAN,COLONO,SIZENO,KISETU,COLONAME,SIZENAME,MEMO"
        ''' <summary>
        ''' DDATE 0 matches every slip date, and GYO = 1 counts each slip once by its first line
        ''' however many lines it has.
        ''' </summary>
        Private Const C_伝票条件 As String = " FROM IDOTZ WHERE KAISYA = @KAISYA AND S_DATE = @S_DATE AND TENPO = @TENPO AND KUBN = @KUBN" & _
                                           " AND DENP = @DENP AND (@DDATE = 0 OR DDATE = @DDATE) AND GYO = 1"

        Public mudtKey As Data_Key
        ''' <summary>
        ''' Lines are 1-based; element 0 is left unused by both the read and the save.
        ''' </summary>
        Public mudtM() As Data_M
        Public mudtMB() As Data_M
        Public mintKaisya As Integer
        Public mintTNMTNO As Integer
        Public mlngTANTO As Long
        Public mstrPGMID As String
        ''' <summary>
        ''' Number of lines the save walks, set by the caller and no greater than the upper bound of
        ''' mudtM; mintM_Raed_Max is the count from the last read.
        ''' </summary>
        Public mintM_udt_Max As Integer
        Public mintMB_udt_Max As Integer
        Public mintM_Raed_Max As Integer

        ''' <summary>
        ''' Name and value pairs in the order fncSelect takes them; SEQ and ATEN are left out
        ''' because C_伝票条件 does not use them.
        ''' </summary>
        Private Function fncKeyPrm() As Object()
            With mudtKey
                Return New Object() {"KAISYA", .intKAISYA, "S_DATE", .intS_DATE, "TENPO", .intTENPO, "KUBN", .intKUBN, "DENP", .intDENP, "DDATE", .intDDATE}
            End With
        End Function

        ''' <summary>キーの伝票数（伝票日付 0 は日付を問わない）　-1:エラー</summary>
        Public Function FncIdotz_Check_SEQ() As Integer
            Try
                ' Any exception gives -1, so a failed query is told apart from a count of 0.
                Return CInt(fncSelect("SELECT COUNT(*) AS CNT" & C_伝票条件, fncKeyPrm()).Rows(0).Item("CNT"))
            Catch ex As Exception
                Return -1
            End Try
        End Function

        ''' <summary>キーの伝票の連番（SEQ）を mudtKey.intSEQ へ</summary>
        Public Function FncIdotz_SEQ_Get() As Boolean
            ' When several slips match, for example with DDATE 0, the lowest SEQ is taken.
            Dim dtb As DataTable = fncSelect("SELECT SEQ" & C_伝票条件 & " ORDER BY SEQ", fncKeyPrm())
            If dtb.Rows.Count = 0 Then Return False
            mudtKey.intSEQ = CInt(dtb.Rows(0).Item("SEQ"))
            Return True
        End Function

        ''' <summary>伝票（会社＋連番）の明細を mudtM(1..n) へ、キー項目も取得</summary>
        Public Function FncIdotz_DATA_Get() As Boolean
            ' Reads by company and SEQ only, so mudtKey.intSEQ must be set first, for example by
            ' FncIdotz_SEQ_Get.
            Dim dtb As DataTable = fncSelect("SELECT * FROM IDOTZ WHERE KAISYA = @KAISYA AND SEQ = @SEQ ORDER BY GYO", _
                                             "KAISYA", mudtKey.intKAISYA, "SEQ", mudtKey.intSEQ)
            mintM_Raed_Max = dtb.Rows.Count
            If mintM_Raed_Max = 0 Then Return False
            ' ReDim to n gives indexes 0 to n, leaving element 0 empty so the lines sit at 1 to n.
            ReDim mudtM(mintM_Raed_Max)
            For i As Integer = 1 To mintM_Raed_Max
                mudtM(i) = CType(fncRowToData(dtb.Rows(i - 1), New Data_M, 3), Data_M)
                ' Set after the row copy, so intLine always equals the read position.
                mudtM(i).intLine = i
            Next
            ' Key fields such as S_DATE, ATEN and DDATE are refreshed from the first line,
            ' replacing the values used to find the slip.
            mudtKey = CType(fncRowToData(dtb.Rows(0), mudtKey, 3), Data_Key)
            Return True
        End Function

        Public Function FncIdotz_Insert_Syori() As Boolean
            ' New slip: takes a fresh SEQ and inserts the lines without deleting.
            Return fnc伝票更新(True, True)
        End Function

        Public Function FncIdotz_Update_Syori() As Boolean
            ' Change: deletes the slip's old lines and inserts the current ones under the same
            ' SEQ.
            Return fnc伝票更新(False, True)
        End Function

        Public Function FncIdotz_Delete_Syori() As Boolean
            ' Delete: removes the lines and inserts nothing.
            Return fnc伝票更新(False, False)
        End Function

        ''' <summary>
        ''' 1トランザクションで 旧明細削除（変更・削除時）→ 明細1..mintM_udt_Max 登録（削除チェック行を除く）
        ''' </summary>
        Private Function fnc伝票更新(ByVal bln新規 As Boolean, ByVal bln登録 As Boolean) As Boolean
            ' Every command below gets trn, so the delete and all inserts are committed together
            ' or rolled back together.
            Dim trn As Npgsql.NpgsqlTransaction = gobjCommDB.mcnnMate.BeginTransaction()
            Try
                If bln新規 Then
                    ' The new SEQ is written to mudtKey before the inserts, so every line shares
                    ' it and the caller can read it afterwards.
                    mudtKey.intSEQ = CInt(fncCommand("SELECT nextval('IDOTZ_SEQ')", trn).ExecuteScalar())
                Else
                    fncCommand("DELETE FROM IDOTZ WHERE KAISYA = @KAISYA AND SEQ = @SEQ", trn, "KAISYA", mudtKey.intKAISYA, "SEQ", mudtKey.intSEQ).ExecuteNonQuery()
                End If
                If bln登録 Then
                    Dim intGYO As Integer = 0
                    ' Maps each column name to the Data_M field whose name minus its first three
                    ' letters matches, e.g. decKOSU to KOSU; every name must have such a field or
                    ' the loop below throws and the save rolls back. intLine, intchkDelete and
                    ' intERR are not listed and are never stored.
                    Dim fldCol() As Reflection.FieldInfo = Array.ConvertAll(Split(C_明細列, ","), _
                        Function(strName) Array.Find(GetType(Data_M).GetFields, Function(f) f.Name.Substring(3) = strName))
                    ' Replace turns TANTO,MKUBN,... into TANTO,@MKUBN,... and the leading @
                    ' completes the first name, so the value list follows C_明細列 in the same order.
                    Dim strSQL As String = "INSERT INTO IDOTZ (KAISYA,SEQ,GYO,S_DATE,TENPO,ATEN,KUBN,DDATE,DENP,TNMTNO,PGMID," & C_明細列 & _
                        ") VALUES (@KAISYA,@SEQ,@GYO,@S_DATE,@TENPO,@ATEN,@KUBN,@DDATE,@DENP,@TNMTNO,@PGMID,@" & Replace(C_明細列, ",", ",@") & ")"
                    For i As Integer = 1 To mintM_udt_Max
                        If mudtM(i).intchkDelete <> 0 Then Continue For
                        intGYO += 1
                        ' Each written line takes mlngTANTO, overwriting the line's own value in
                        ' mudtM as well.
                        mudtM(i).lngTANTO = mlngTANTO
                        With mudtKey
                            ' A Nothing mstrPGMID is sent as an empty string.
                            Dim cmd As Npgsql.NpgsqlCommand = fncCommand(strSQL, trn, "KAISYA", .intKAISYA, "SEQ", .intSEQ, "GYO", intGYO, "S_DATE", .intS_DATE, _
                                "TENPO", .intTENPO, "ATEN", .intATEN, "KUBN", .intKUBN, "DDATE", .intDDATE, "DENP", .intDENP, "TNMTNO", mintTNMTNO, "PGMID", If(mstrPGMID, ""))
                            For Each fld As Reflection.FieldInfo In fldCol
                                ' The parameter name equals the column name used after @ in the
                                ' INSERT; a String field left Nothing is sent as an empty string.
                                cmd.Parameters.AddWithValue(fld.Name.Substring(3), If(fld.GetValue(mudtM(i)), ""))
                            Next
                            cmd.ExecuteNonQuery()
                        End With
                    Next
                End If
                trn.Commit()
                Return True
            Catch ex As Exception
                ' Any failure on any line undoes the whole transaction, including the delete of
                ' the old lines, and the method returns False.
                trn.Rollback()
                Return False
            End Try
        End Function

    End Class

End Namespace
