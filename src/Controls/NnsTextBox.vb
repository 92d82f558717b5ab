Imports System.ComponentModel
Imports System.Globalization
Imports System.Text

Namespace Global.NnsTextBox

    ''' <summary>
    ''' 入力チェック付きテキストボックス
    ''' （数値の範囲・日付・バイト数、項目を離れる時のチェック、Enterで次項目、入った時の全選択）
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            なし
            全ての文字を有効
        End Enum

        ''' <summary>
        ''' Only 半角入力固定, 数値専用 and 日付入力 are checked in fncCheck_Value; in the other modes any
        ''' non-blank text passes.
        ''' </summary>
        Public Enum USE_MODE
            すべての利用
            半角入力固定
            数値専用
            日付入力
            禁止無し
        End Enum

        '----- 全項目共通の終了時チェック（マウスで終了・中止する間は外す） -----
        Public Shared Property NnsExitCheckSh As Boolean = True

        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.なし
        Public Property NnsDecimal As Integer = 0           '小数桁数
        ''' <summary>
        ''' Written into Text when the field is left blank or holds only spaces, without being
        ''' checked.
        ''' </summary>
        Public Property NnsDefault As String = ""           '空欄時の値
        Public Property NnsErrValue As Boolean = False      '直前のチェックで誤り
        Public Property NnsExitCheck As Boolean = True      '終了時チェックする
        Public Property NnsFormat As String = ""            '表示書式
        ''' <summary>
        ''' Counted in Shift_JIS bytes, so a full-width character counts as 2 and a half-width
        ''' character as 1.
        ''' </summary>
        Public Property NnsMaxByte As Integer = 32767       '最大バイト数（Shift_JIS）
        Public Property NnsMaxValue As Decimal = 99999999D
        Public Property NnsMinValue As Decimal = 0D
        Public Property NnsMode As USE_MODE = USE_MODE.すべての利用
        Public Property NnsMsg As String = ""               '誤り時のメッセージ
        Public Property NnsNextFocus As Boolean = True      'Enterで次項目へ
        Public Property NnsOnlyChar As String = ""          '使える文字（空欄は指定なし）
        Public Property NnsSelAll As Boolean = True         '入った時に全選択
        Public Property Nnsﾏｲﾅｽ As Boolean = False

        Private Shared ReadOnly mencSJIS As Encoding = Encoding.GetEncoding("shift_jis")

        ''' <summary>入った時に全選択</summary>
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            ' With everything selected, the first keystroke replaces the whole value.
            If NnsSelAll Then Me.SelectAll()
        End Sub

        ''' <summary>Enterで次項目へ（フォームのKeyDown処理の後、処理済みなら何もしない）</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' If a handler run by the base call has already set Handled, the move to the next
            ' field is skipped.
            If e.Handled Then Exit Sub

            If e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.None AndAlso NnsNextFocus Then
                e.Handled = True
                ' SuppressKeyPress keeps the Enter from being passed on to the box as a key press.
                e.SuppressKeyPress = True
                ' Arguments: forward, tab-stop controls only, include nested containers, and wrap
                ' round to the first control after the last.
                Me.FindForm.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

        ''' <summary>最大バイト数を超えた分は、カーソルの前（今入力した文字）から削る</summary>
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            Dim strText As String = Me.Text
            Dim intPos As Integer = Me.SelectionStart

            If mencSJIS.GetByteCount(strText) > NnsMaxByte Then
                ' Characters just before the caret are removed one at a time until the text fits.
                ' Example: NnsMaxByte 4, text "ab" plus typed "あい" (6 bytes), caret 4: い at index
                ' 3 is removed, leaving "abあ" at 4 bytes. If the caret is at 0, nothing is
                ' removed.
                Do While intPos > 0 AndAlso mencSJIS.GetByteCount(strText) > NnsMaxByte
                    strText = strText.Remove(intPos - 1, 1)
                    intPos -= 1
                Loop
                ' Setting Text raises TextChanged again, and the re-entrant call now passes the
                ' size check and forwards the event. This call therefore exits without calling
                ' MyBase, so the event is sent once, with the trimmed text.
                Me.Text = strText
                ' The caret is put back at the point of removal, because assigning Text moves it.
                Me.SelectionStart = intPos
                Exit Sub
            End If
            MyBase.OnTextChanged(e)
        End Sub

        ''' <summary>
        ''' 項目を離れる時のチェック。空欄は NnsDefault、誤りはメッセージを出して項目に留まる
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            ' The per-box switch and the shared switch must both be on. With either one off, any
            ' text is accepted and NnsErrValue keeps its previous value.
            If NnsExitCheck AndAlso NnsExitCheckSh Then
                If Me.Text.Trim = "" Then
                    Me.Text = NnsDefault
                    NnsErrValue = False
                ElseIf fncCheck_Value() Then
                    NnsErrValue = False
                Else
                    NnsErrValue = True
                    MessageBox.Show(NnsMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.SelectAll()
                    ' Cancel keeps focus in the box, so the user cannot leave until the value
                    ' passes or is cleared.
                    e.Cancel = True
                End If
            End If
            MyBase.OnValidating(e)
        End Sub

        ''' <summary>入力値のチェック（正しい時は NnsFormat で表示し直す）</summary>
        Private Function fncCheck_Value() As Boolean
            Dim strText As String = Me.Text.Trim
            Dim decValue As Decimal
            Dim dteValue As Date

            Select Case NnsMode
                ' Both modes get the same numeric check.
                Case USE_MODE.半角入力固定, USE_MODE.数値専用
                    If NnsOnlyChar <> "" Then
                        For Each chrOne As Char In strText
                            ' When NnsOnlyChar is set, every character must appear in it,
                            ' including any '.', '-' or ','.
                            If NnsOnlyChar.IndexOf(chrOne) < 0 Then Return False
                        Next
                    End If
                    ' With NumberStyles.Number and the invariant culture, a sign, a '.' decimal
                    ' point, thousands commas and surrounding spaces are accepted; e.g. "1,234.5"
                    ' parses to 1234.5.
                    If Not Decimal.TryParse(strText, NumberStyles.Number, CultureInfo.InvariantCulture, decValue) Then Return False
                    ' Values with more decimals than NnsDecimal are rejected. With NnsDecimal 0,
                    ' 12.5 rounds to 12 and differs, so it fails; 12.0 equals 12, so it passes.
                    If decValue <> Decimal.Round(decValue, NnsDecimal) Then Return False
                    ' Both bounds are inclusive.
                    If decValue < NnsMinValue OrElse NnsMaxValue < decValue Then Return False
                    ' The text is rewritten only when a format is set; otherwise the typed text
                    ' stays as entered.
                    If NnsFormat <> "" Then Me.Text = Format(decValue, NnsFormat)

                Case USE_MODE.日付入力
                    '20261215 又は 2026/12/15
                    If Not Date.TryParseExact(strText, New String() {"yyyyMMdd", "yyyy/M/d"},
                                              CultureInfo.InvariantCulture, DateTimeStyles.None, dteValue) Then Return False
                    If NnsFormat <> "" Then
                        ' The date is turned into an eight-digit number first, so a numeric mask
                        ' such as "0000/00/00" puts slashes between its parts.
                        Me.Text = Format(CLng(dteValue.ToString("yyyyMMdd")), NnsFormat)
                    Else
                        Me.Text = dteValue.ToString("yyyyMMdd")
                    End If
            End Select

            ' Modes with no case above reach this line and always pass.
            Return True
        End Function

    End Class

End Namespace
