''' <summary>
''' 共通ツール（数値変換・端数処理・税込額・JANチェック）
''' </summary>
Module modMyTool

    '----- 端数処理区分 -----
    Public Const C_切捨 As Integer = 0
    Public Const C_四捨五入 As Integer = 1
    Public Const C_切上 As Integer = 2

    ''' <summary>文字列を数値に（"/" "," は除く、数値でなければ 0）</summary>
    Public Function fncCheck_CInt(ByVal strValue As String) As Integer
        ' CInt throws OverflowException when the Long lies outside the Integer range, so
        ' "3,000,000,000" parses in fncCheck_CLng but fails here.
        Return CInt(fncCheck_CLng(strValue))
    End Function

    Public Function fncCheck_CLng(ByVal strValue As String) As Long
        Dim lngValue As Long
        If strValue Is Nothing Then Return 0
        ' Slashes and commas are stripped before parsing, so "1,234" gives 1234 and "12/31" gives
        ' 1231, while "1.5", an empty string or text all give 0.
        If Long.TryParse(strValue.Replace("/", "").Replace(",", "").Trim, lngValue) Then Return lngValue
        Return 0
    End Function

    ''' <summary>指定桁で端数処理（C_切捨 / C_四捨五入 / C_切上、負数は絶対値で処理）</summary>
    Public Function fncRound(ByVal decValue As Decimal, ByVal intKeta As Integer, ByVal intMode As Integer) As Decimal
        Dim decBai As Decimal = CDec(10 ^ intKeta)
        Dim decAbs As Decimal = Math.Abs(decValue) * decBai
        Select Case intMode
            Case C_四捨五入
                ' Rounding works on the absolute value, so halves go away from zero: -2.345 with
                ' intKeta 2 becomes 234.5, floors from 235.0 to 235, and returns -2.35.
                decAbs = Math.Floor(decAbs + 0.5D)
            Case C_切上
                decAbs = Math.Ceiling(decAbs)
            Case Else
                decAbs = Math.Floor(decAbs)
        End Select
        Return Math.Sign(decValue) * decAbs / decBai
    End Function

    ''' <summary>部門の税区分の税率で税込額を求める</summary>
    Public Function fncGet税込額(ByVal decKIN As Decimal, ByVal intHasu As Integer, ByVal intBUMON As Integer) As Decimal
        Dim objBumon As New clsBUMON.mclsBUMON
        Dim intTAX As Integer = 0
        With objBumon
            .mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBUMON
            If .fnc部門_get() Then intTAX = .mudtBUMON(0).mintSIRTAX
        End With
        ' When fnc部門_get fails, intTAX stays 0 and index 0 is still applied; only a value outside
        ' 0 to 2 returns decKIN unrounded.
        If intTAX < 0 Or 2 < intTAX Then Return decKIN
        Return fncRound(decKIN * (100 + gdec税率(intTAX)) / 100, 0, intHasu)
    End Function

    ''' <summary>商品コードのチェック（数値のみ）　blnMsgNo:True ならメッセージなし</summary>
    Public Function fncCheckJAN_Tool(ByVal strJAN As String, ByVal blnMsgNo As Boolean) As Boolean
        Dim lngJAN As Long
        ' TryParse accepts a leading sign and spaces, so " 12" passes, "-5" is rejected by the
        ' range check, and values beyond the Long range give False.
        If Long.TryParse(strJAN, lngJAN) AndAlso 0 <= lngJAN Then Return True
        If Not blnMsgNo Then
            MessageBox.Show("商品コードは数字で入力して下さい", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return False
    End Function

End Module
