Option Explicit On

Namespace Global.clsMasterGet

    ''' <summary>
    ''' マスタ検索（店舗・部門・担当者の一覧から選択）
    ''' </summary>
    Public Class FrmMs_Get
        Inherits System.Windows.Forms.Form

        '----- 入力 -----
        Public mintInMaster As Integer              ' マスタ番号 3:店舗 5:部門 14:担当者
        Public mintInKaisya As Integer              ' 会社
        ''' <summary>
        ''' When True, the first range row is shown and its From/To values limit CD in the query.
        ''' </summary>
        Public mblnInCond1_Flag As Boolean          ' 条件1（コード範囲）表示
        Public mstrInCond1_Name As String = ""
        ''' <summary>
        ''' Shown in the From box, where the user may change it before the list is reloaded.
        ''' </summary>
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean          ' 条件2（コード範囲）表示
        Public mstrInCond2_Name As String = ""
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long

        '----- 出力 -----
        Public mblnOutFlag As Boolean               ' True:選択  False:中止
        ''' <summary>
        ''' Left as 0 and blank when the dialog closes without a choice.
        ''' </summary>
        Public mlngOutCD As Long
        Public mstrOutNM As String = ""

        ''' <summary>
        ''' Applied at creation and again on close, so every showing starts from this height.
        ''' </summary>
        Private Const C_Height As Integer = 475     ' 条件なしの高さ

        Private mlblCond(1) As Label
        Private mtxtFrom(1) As TextBox
        Private mtxtTo(1) As TextBox
        Private mpnlCond(1) As Panel
        Private WithEvents mlvw As ListView

        Public Sub New()
            Dim i As Integer
            subInitDialog(Me, 420, 440)
            Me.Height = C_Height

            mlvw = fncNewList(Me)
            mlvw.Columns.Add("コード", 110, HorizontalAlignment.Right)
            mlvw.Columns.Add("名称", 280)

            '-- 条件行（条件2を下に置くため逆順に追加）
            For i = 1 To 0 Step -1
                mpnlCond(i) = New Panel
                mlblCond(i) = New Label
                mtxtFrom(i) = New TextBox
                mtxtTo(i) = New TextBox
                With mpnlCond(i)
                    .Dock = DockStyle.Top
                    .Height = 25
                    ' Hidden until subSetCond shows it according to its flag.
                    .Visible = False
                End With
                With mlblCond(i)
                    .Location = New Point(6, 4)
                    .Size = New Size(110, 18)
                    .TextAlign = ContentAlignment.MiddleRight
                End With
                With mtxtFrom(i)
                    .Location = New Point(120, 1)
                    .Size = New Size(120, 22)
                    .TextAlign = HorizontalAlignment.Right
                    ' Ten characters allow codes of up to ten digits.
                    .MaxLength = 10
                End With
                With mtxtTo(i)
                    .Location = New Point(270, 1)
                    .Size = New Size(120, 22)
                    .TextAlign = HorizontalAlignment.Right
                    .MaxLength = 10
                End With
                Dim lblKara As New Label
                lblKara.Text = "～"
                lblKara.Location = New Point(244, 4)
                lblKara.Size = New Size(24, 18)
                mpnlCond(i).Controls.AddRange(New Control() {mlblCond(i), mtxtFrom(i), lblKara, mtxtTo(i)})
                ' Enter in either box reloads the list.
                AddHandler mtxtFrom(i).KeyDown, AddressOf txtCond_KeyDown
                AddHandler mtxtTo(i).KeyDown, AddressOf txtCond_KeyDown
                Me.Controls.Add(mpnlCond(i))
            Next
            ' BringToFront puts the list first in the Controls order, so docking lays it out after
            ' the condition rows.
            mlvw.BringToFront()
        End Sub

        ''' <summary>表示のたびに条件・一覧を作り直す</summary>
        Private Sub FrmMs_Get_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Not Me.Visible Then Exit Sub
            ' Reset on each showing, so closing without a choice returns False, 0 and blank.
            mblnOutFlag = False
            mlngOutCD = 0
            mstrOutNM = ""
            ' The title follows mintInMaster, and fncTableName must map the same numbers to
            ' tables.
            Select Case mintInMaster
                Case 3 : Me.Text = "店舗検索"
                Case 5 : Me.Text = "部門検索"
                Case 14 : Me.Text = "担当者検索"
                Case Else : Me.Text = "マスタ検索"
            End Select
            ' Index 0 holds condition 1 and index 1 holds condition 2.
            subSetCond(0, mblnInCond1_Flag, mstrInCond1_Name, mlngInCond1_From, mlngInCond1_To)
            subSetCond(1, mblnInCond2_Flag, mstrInCond2_Name, mlngInCond2_From, mlngInCond2_To)
            subList_Disp()
            Me.ActiveControl = mlvw
        End Sub

        ''' <summary>
        ''' Runs on every close, whether or not a row was chosen.
        ''' </summary>
        Private Sub FrmMs_Get_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            ' 次回、条件なしで呼ばれた時の高さ
            Me.Height = C_Height
        End Sub

        Private Sub subSetCond(ByVal i As Integer, ByVal blnFlag As Boolean, ByVal strName As String, ByVal lngFrom As Long, ByVal lngTo As Long)
            mpnlCond(i).Visible = blnFlag
            mlblCond(i).Text = strName
            ' Long.ToString, so a bound of 0 shows as "0", not as a blank.
            mtxtFrom(i).Text = lngFrom.ToString
            mtxtTo(i).Text = lngTo.ToString
        End Sub

        ''' <summary>マスタ表の名前（マスタ番号から）</summary>
        Private Function fncTableName() As String
            ' Only the three listed masters have a table. Any other number returns blank, and
            ' subList_Disp then shows an empty list.
            Select Case mintInMaster
                Case 3 : Return "TENPO"
                Case 5 : Return "BUMON"
                Case 14 : Return "TANTO"
            End Select
            Return ""
        End Function

        ''' <summary>条件のコード範囲でマスタを読み、一覧に表示する</summary>
        Private Sub subList_Disp()
            Dim strTable As String = fncTableName()
            Dim strSQL As String
            Dim dtb As DataTable
            Dim i As Integer

            mlvw.Items.Clear()
            If strTable = "" Then Exit Sub
            strSQL = "SELECT CD, NM FROM " & strTable & " WHERE KAISYA = @KAISYA"
            For i = 0 To 1
                ' A range is added only for a visible row, so the boxes of a hidden row are
                ' ignored. BETWEEN includes both ends; with only condition 1 shown, this adds "
                ' AND CD BETWEEN @FROM0 AND @TO0".
                If mpnlCond(i).Visible Then strSQL &= String.Format(" AND CD BETWEEN @FROM{0} AND @TO{0}", i)
            Next
            strSQL &= " ORDER BY CD"
            Try
                ' The bounds come from the text boxes, not from the input fields, so values typed
                ' there take effect when the list is reloaded.
                dtb = fncSelect(strSQL, "KAISYA", mintInKaisya,
                                "FROM0", fncCheck_CLng(mtxtFrom(0).Text), "TO0", fncCheck_CLng(mtxtTo(0).Text),
                                "FROM1", fncCheck_CLng(mtxtFrom(1).Text), "TO1", fncCheck_CLng(mtxtTo(1).Text))
                mlvw.BeginUpdate()
                For Each row As DataRow In dtb.Rows
                    mlvw.Items.Add(New ListViewItem(New String() {row("CD").ToString, row("NM").ToString}))
                Next
                mlvw.EndUpdate()
            Catch ex As Exception
                MessageBox.Show("マスタの読込エラー" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            ' Runs after the Catch as well, so the selection is set even after a failed read.
            subSelectTop(mlvw)
        End Sub

        ''' <summary>条件の Enter：読み直して一覧へ</summary>
        Private Sub txtCond_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                subList_Disp()
                ' Focus moves to the list, so the next Enter selects a row.
                mlvw.Focus()
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub FrmMs_Get_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True
                    mblnOutFlag = False
                    Me.Close()
                Case Keys.Enter
                    ' Enter is acted on only while the list has focus; in a condition box,
                    ' txtCond_KeyDown reloads the list instead.
                    If mlvw.Focused Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        sub選択()
                    End If
            End Select
        End Sub

        Private Sub mlvw_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mlvw.DoubleClick
            sub選択()
        End Sub

        ''' <summary>選択行を戻して閉じる</summary>
        Private Sub sub選択()
            If mlvw.SelectedItems.Count = 0 Then Exit Sub
            With mlvw.SelectedItems(0)
                ' The code is read back from the displayed text of the first column.
                mlngOutCD = fncCheck_CLng(.SubItems(0).Text)
                mstrOutNM = .SubItems(1).Text
            End With
            mblnOutFlag = True
            Me.Close()
        End Sub

    End Class

End Namespace
