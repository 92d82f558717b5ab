Option Explicit On

''' <summary>
''' ＪＡＮ共通処理（チェックディジット付加）
''' </summary>
Public Class cls共通JAN

    Public mlngInJAN As Long        ' 入力：12桁(JAN13用) または 7桁(JAN8用)
    Public mlngOutJAN As Long       ' 出力：チェックディジット付きＪＡＮ

    ''' <summary>
    ''' チェックディジット（モジュラス10・ウェイト3/1）を付加する
    ''' </summary>
    ''' <returns>True:付加した  False:桁数エラー</returns>
    Public Function fncＪＡＮ_Chk_Add() As Boolean
        ' The digit count is the length of the plain decimal text, so the input must have exactly
        ' 12 or 7 digits with no leading zero; any other length, or a negative value, returns
        ' False.
        Dim strJAN As String = mlngInJAN.ToString
        Dim intSum As Integer = 0
        Dim intWeight As Integer = 3
        Dim i As Integer

        ' The output is cleared before the checks, so a failed call leaves 0 and not the result of
        ' an earlier call.
        mlngOutJAN = 0
        If mlngInJAN < 0 OrElse (strJAN.Length <> 12 AndAlso strJAN.Length <> 7) Then Return False

        ' 右端の桁からウェイト 3,1,3,1…
        For i = strJAN.Length - 1 To 0 Step -1
            intSum += CInt(strJAN.Substring(i, 1)) * intWeight
            ' 4 - 3 = 1 and 4 - 1 = 3, so each pass flips the weight, starting with 3 on the
            ' rightmost digit.
            intWeight = 4 - intWeight
        Next
        ' The outer Mod 10 turns a sum already ending in 0 into check digit 0 instead of 10.
        ' Example: 490123456789 sums to 126, so (10 - 6) Mod 10 = 4 and the output is
        ' 4901234567894.
        mlngOutJAN = mlngInJAN * 10 + (10 - intSum Mod 10) Mod 10
        Return True
    End Function

End Class
