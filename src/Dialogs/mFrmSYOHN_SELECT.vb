Option Explicit On

Namespace Global.frmSYOHN_SELECT

    ''' <summary>
    ''' 商品検索（コード・名称で絞り込み、一覧から選択）
    ''' </summary>
    Public Class mFrmSYOHN_SELECT
        Inherits System.Windows.Forms.Form

        ''' <summary>選択された商品</summary>
        Public Structure SYOHN_Out
            Dim lngCD As Long
        End Structure

        '----- 入力 -----
        Public CommDB As clsCommDB.mclsCommDB       ' 接続(mcnnMate)
        Public mintInKaisya As Integer              ' 会社
        Public mintInTENPO As Integer               ' 店舗
        Public mblnMultiSelect As Boolean           ' True:複数選択可
        Public mbln初期表示 As Boolean              ' True:開いた時に全件表示  False:条件入力後に表示
        Public mblnTaxMode As Boolean               ' True:売価を税込で表示  False:税抜
        ''' <summary>
        ''' With 1 only rows of the given store are listed; any other value also includes the shared
        ''' TENPO 0 rows.
        ''' </summary>
        Public mintSyohnTenpoLock As Integer        ' 1:店舗別商品（その店舗の商品のみ）

        '----- 出力 -----
        Public mblnOutFlag As Boolean
        ''' <summary>
        ''' Starts empty at Load and is filled only by sub選択, so callers check mblnOutFlag before
        ''' reading it.
        ''' </summary>
        Public mudtOutSYOHN() As SYOHN_Out

        ''' <summary>
        ''' Tells whether the list has been filled since Load, so Enter or Down in the search box
        ''' queries only when no search has run yet.
        ''' </summary>
        Private mbln検索済 As Boolean
        Private WithEvents mtxt検索 As TextBox
        Private WithEvents mlvw As ListView

        Public Sub New()
            Dim lbl As New Label
            Dim pnl As New Panel

            subInitDialog(Me, 620, 440)
            Me.Text = "商品検索"

            mlvw = fncNewList(Me, " 入力で絞込み（空欄で Enter:全件）  Enter・ダブルクリック:選択  Esc:中止")
            mlvw.Columns.Add("商品コード", 150, HorizontalAlignment.Right)
            mlvw.Columns.Add("商品名", 300)
            mlvw.Columns.Add("売価", 120, HorizontalAlignment.Right)

            pnl.Dock = DockStyle.Top
            pnl.Height = 30
            lbl.Text = "コード・商品名"
            lbl.Location = New Point(6, 7)
            lbl.Size = New Size(120, 18)
            mtxt検索 = New TextBox
            mtxt検索.Location = New Point(130, 4)
            mtxt検索.Size = New Size(300, 22)
            mtxt検索.MaxLength = 60
            pnl.Controls.AddRange(New Control() {lbl, mtxt検索})
            ' The panel is added after the list, so the Fill-docked list is laid out last and
            ' takes only the space left between the top panel and the bottom guide.
            Me.Controls.Add(pnl)
        End Sub

        Private Sub mFrmSYOHN_SELECT_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            mblnOutFlag = False
            ' Outputs start as not selected and empty, so closing with Esc or the title-bar button
            ' returns mblnOutFlag False and no codes.
            mudtOutSYOHN = New SYOHN_Out() {}
            mlvw.MultiSelect = mblnMultiSelect
            mlvw.Columns(2).Text = IIf(mblnTaxMode, "売価(税込)", "売価(税抜)")
            mbln検索済 = False
            ' When False the list stays empty until text is typed or Enter or Down is pressed in
            ' the search box.
            If mbln初期表示 Then subList_Disp()
            Me.ActiveControl = mtxt検索
        End Sub

        ''' <summary>条件（コード前方一致・名称部分一致）で商品を読み、一覧に表示する</summary>
        Private Sub subList_Disp()
            Dim strSQL As String
            Dim strKey As String = mtxt検索.Text.Trim

            ' The tax-in or tax-out price is aliased to BAIKA so the row loop reads one column
            ' name either way, matching the column header set at Load.
            strSQL = "SELECT DISTINCT ON (CD) CD, NM, " & IIf(mblnTaxMode, "UKINS", "UKIN") & " AS BAIKA FROM SYOHN" &
                     " WHERE KAISYA = @KAISYA AND DELDATE = 0"
            If mintSyohnTenpoLock = 1 Then
                strSQL &= " AND TENPO = @TENPO"
            Else
                strSQL &= " AND TENPO IN (0, @TENPO)"
            End If
            ' Example: key 49 becomes CODE 49% and NAME %49%, matching codes that start with 49 or
            ' names that contain 49; a blank key drops the condition and lists every product.
            If strKey <> "" Then strSQL &= " AND (CAST(CD AS VARCHAR) LIKE @CODE OR NM LIKE @NAME)"
            ' 同じコードは店舗の商品を優先
            strSQL &= " ORDER BY CD, TENPO DESC"

            ' Redraw is held while rows are added; EndUpdate sits after the Try so it still runs
            ' after a read error.
            mlvw.BeginUpdate()
            mlvw.Items.Clear()
            Try
                For Each row As DataRow In fncSelectCnn(CommDB.mcnnMate, strSQL, "KAISYA", mintInKaisya, "TENPO", mintInTENPO,
                                                        "CODE", strKey & "%", "NAME", "%" & strKey & "%").Rows
                    mlvw.Items.Add(New ListViewItem(New String() {row("CD").ToString, row("NM").ToString, Format(row("BAIKA"), "#,##0")}))
                Next
            Catch ex As Exception
                ' After the message the method goes on, so the list keeps any rows added before
                ' the failure and still counts as searched.
                MessageBox.Show("商品の読込エラー" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            mlvw.EndUpdate()
            subSelectTop(mlvw)
            mbln検索済 = True
        End Sub

        ''' <summary>
        ''' Each keystroke reruns the query, so after any typing the list is already current when
        ''' Enter or Down is pressed.
        ''' </summary>
        Private Sub mtxt検索_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mtxt検索.TextChanged
            subList_Disp()
        End Sub

        Private Sub mFrmSYOHN_SELECT_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True
                    mblnOutFlag = False
                    Me.Close()
                Case Keys.Enter, Keys.Down
                    ' Enter or Down in the search box only moves focus to the list; a pick needs
                    ' Enter or a double click while the list has focus.
                    If mtxt検索.Focused Then
                        ' 条件から一覧へ（未検索なら検索）
                        If Not mbln検索済 Then subList_Disp()
                        mlvw.Focus()
                        e.Handled = True
                        e.SuppressKeyPress = True
                    ElseIf e.KeyCode = Keys.Enter AndAlso mlvw.Focused Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        sub選択()
                    End If
            End Select
        End Sub

        Private Sub mlvw_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mlvw.DoubleClick
            sub選択()
        End Sub

        ''' <summary>選択行の商品コードを戻して閉じる</summary>
        Private Sub sub選択()
            Dim i As Integer
            If mlvw.SelectedItems.Count = 0 Then Exit Sub
            ' Sized to the number of selected rows, zero-based; with MultiSelect off that is one
            ' element.
            ReDim mudtOutSYOHN(mlvw.SelectedItems.Count - 1)
            For i = 0 To mlvw.SelectedItems.Count - 1
                ' The code text came from CD.ToString, so it converts back to the same number.
                mudtOutSYOHN(i).lngCD = fncCheck_CLng(mlvw.SelectedItems(i).SubItems(0).Text)
            Next
            mblnOutFlag = True
            ' The pick is reported only through mblnOutFlag and mudtOutSYOHN, since DialogResult
            ' is not set here.
            Me.Close()
        End Sub

    End Class

End Namespace
