Option Explicit On

''' <summary>
''' 組替伝票の検索（登録済み伝票の一覧から選択）
''' </summary>
Public Class FrmDENP_GET
    Inherits System.Windows.Forms.Form

    '----- 入力 -----
    Public mcnnMate As Npgsql.NpgsqlConnection      ' 接続
    Public gintInMode As Integer                    ' 呼出しモード（1:一覧）
    Public gintInDenpNo As Integer                  ' 伝票種別（81:組替）
    Public gintInIKaisya As Integer                 ' 会社
    Public gintIn区分 As Integer                    ' 区分（1:組替）
    Public gintIn処理日付 As Integer                ' 処理日付 この日以前（99999999:全て）
    Public gintIn伝票日付 As Integer                ' 伝票日付 この日以前（99999999:全て）
    Public gintIn店舗 As Integer                    ' 店舗（0:全店）
    Public glngIn担当者 As Long                     ' 担当者（0:全て）
    Public gintIn伝票番号 As Integer                ' 伝票番号（0:全て）
    Public gintIn店舗in As Integer                  ' 相手店舗 ATEN（0:全て）
    ''' <summary>
    ''' Any value other than 1 is treated as 統合 (KUBN 12), in both the title and the query.
    ''' </summary>
    Public glngIn振替Sub As Long                    ' 1:分解(KUBN 11)  2:統合(KUBN 12)

    '----- 出力 -----
    Public gblnOutFlag As Boolean
    ''' <summary>
    ''' The outputs below are meaningful only when gblnOutFlag is True.
    ''' </summary>
    Public gintOut処理日付 As Integer
    Public gintOut伝票日付 As Integer
    Public gintOut伝票番号 As Integer
    Public gintOut店舗 As Integer
    Public gintOut区分 As Integer
    Public gintOut連番 As Integer

    Private WithEvents mlvw As ListView

    Public Sub New()
        subInitDialog(Me, 820, 420)
        mlvw = fncNewList(Me)
        With mlvw.Columns
            .Add("処理日付", 100)
            .Add("伝票日付", 100)
            .Add("伝票番号", 90, HorizontalAlignment.Right)
            .Add("店舗", 140)
            .Add("担当者", 140)
            .Add("メモ", 170)
            .Add("SEQ", 60, HorizontalAlignment.Right)
        End With
    End Sub

    ''' <summary>表示のたびに伝票を読み直す</summary>
    Private Sub FrmDENP_GET_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        ' Reset on each showing, so closing by any route other than a choice reports no selection.
        gblnOutFlag = False
        Me.Text = "伝票検索（" & IIf(glngIn振替Sub = 1, "分解", "統合") & "）"
        subList_Disp()
        Me.ActiveControl = mlvw
    End Sub

    ''' <summary>伝票（上段 GYO=1 の行）を新しい順に一覧表示する</summary>
    Private Sub subList_Disp()
        Dim strSQL As String
        Dim lvi As ListViewItem

        ' GYO = 1 picks one header row per slip. The LEFT JOINs keep slips whose shop or staff
        ' code has no master row, with a blank name.
        strSQL = "SELECT I.S_DATE, I.DDATE, I.DENP, I.TENPO, I.TANTO, I.MEMO, I.SEQ, I.KUBN," &
                 " COALESCE(T.NM, '') AS TENPO_NM, COALESCE(S.NM, '') AS TANTO_NM" &
                 " FROM IDOTZ I" &
                 " LEFT JOIN TENPO T ON T.KAISYA = I.KAISYA AND T.CD = I.TENPO" &
                 " LEFT JOIN TANTO S ON S.KAISYA = I.KAISYA AND S.CD = I.TANTO" &
                 " WHERE I.KAISYA = @KAISYA AND I.GYO = 1 AND I.KUBN = @KUBN"
        ' Each filter is added only for a positive input, so 0 means no restriction. A 99999999
        ' date also keeps every row, because the test is <=.
        If gintIn店舗 > 0 Then strSQL &= " AND I.TENPO = @TENPO"
        If gintIn処理日付 > 0 Then strSQL &= " AND I.S_DATE <= @S_DATE"
        If gintIn伝票日付 > 0 Then strSQL &= " AND I.DDATE <= @DDATE"
        If glngIn担当者 > 0 Then strSQL &= " AND I.TANTO = @TANTO"
        If gintIn伝票番号 > 0 Then strSQL &= " AND I.DENP = @DENP"
        If gintIn店舗in > 0 Then strSQL &= " AND I.ATEN = @ATEN"
        ' Newest first; SEQ breaks ties between slips with the same dates.
        strSQL &= " ORDER BY I.S_DATE DESC, I.DDATE DESC, I.SEQ DESC"

        mlvw.BeginUpdate()
        mlvw.Items.Clear()
        Try
            For Each row As DataRow In fncSelectCnn(mcnnMate, strSQL,
                    "KAISYA", gintInIKaisya, "KUBN", IIf(glngIn振替Sub = 1, 11, 12),
                    "TENPO", gintIn店舗, "S_DATE", gintIn処理日付, "DDATE", gintIn伝票日付,
                    "TANTO", glngIn担当者, "DENP", gintIn伝票番号, "ATEN", gintIn店舗in).Rows
                ' sub選択 reads columns 0, 1, 2 and 6 back as numbers, so changing their display
                ' text or their order changes the values returned. Dates are shown with the
                ' 0000/00/00 mask.
                lvi = New ListViewItem(New String() {
                    Format(CInt(row("S_DATE")), "0000/00/00"),
                    Format(CInt(row("DDATE")), "0000/00/00"),
                    row("DENP").ToString,
                    String.Format("{0,3} {1}", row("TENPO"), row("TENPO_NM")),
                    String.Format("{0,3} {1}", row("TANTO"), row("TANTO_NM")),
                    row("MEMO").ToString,
                    row("SEQ").ToString})
                ' 戻り値用（店舗・区分のコード）
                lvi.Tag = New Integer() {CInt(row("TENPO")), CInt(row("KUBN"))}
                mlvw.Items.Add(lvi)
            Next
        Catch ex As Exception
            ' After an error the list keeps whatever rows were added before the failure.
            MessageBox.Show("伝票の読込エラー" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' EndUpdate is outside the Try, so the list redraws even after an error.
        mlvw.EndUpdate()
        subSelectTop(mlvw)
    End Sub

    Private Sub FrmDENP_GET_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                gblnOutFlag = False
                Me.Close()
            Case Keys.Enter
                e.Handled = True
                e.SuppressKeyPress = True
                ' Enter chooses the selected row; SuppressKeyPress keeps the key from being passed
                ' on to the list.
                sub選択()
        End Select
    End Sub

    Private Sub mlvw_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mlvw.DoubleClick
        sub選択()
    End Sub

    ''' <summary>選択伝票のキーを戻して閉じる</summary>
    Private Sub sub選択()
        Dim intCode() As Integer
        ' With nothing selected, the dialog stays open.
        If mlvw.SelectedItems.Count = 0 Then Exit Sub
        With mlvw.SelectedItems(0)
            ' Shop and class come from the Tag codes, because the shop column shows code and name
            ' together.
            intCode = CType(.Tag, Integer())
            gintOut処理日付 = fncCheck_CInt(.SubItems(0).Text)
            gintOut伝票日付 = fncCheck_CInt(.SubItems(1).Text)
            gintOut伝票番号 = fncCheck_CInt(.SubItems(2).Text)
            gintOut店舗 = intCode(0)
            gintOut区分 = intCode(1)
            ' Column 6 is SEQ.
            gintOut連番 = fncCheck_CInt(.SubItems(6).Text)
        End With
        gblnOutFlag = True
        Me.Close()
    End Sub

End Class
