' Drives the header inputs and the detail grid of this entry form. Store and employee combos copy
' the chosen row's code and name from gdtbTENPO or gdtbTANTO into a text box and label. The date
' fields open a calendar, and the radio pair handles its own arrow and Enter keys. In the grid
' mrsMEISAI, key and double-click handlers fill the JAN or BUMON cell from search dialogs, EOS
' conversion or check-digit completion. LeaveCell and Validated then run fncCheckSet_MrsValue,
' which writes into gudtMeisai and gudtIniValue at row + C_OFSET before display and totals
' refresh. The flags mblnBUMON and mblnEOS carry state between these handlers.
Imports clsTANTO.clsTANTO

Partial Public Class frmMT0404
    Inherits System.Windows.Forms.Form

    ' ***************************************************************************************
    '   サブルーチン名    :  cboTenpo_DropDownClosed
    '   機能              ：店番を閉じた時の処理
    '   返り値            ： 
    '   機能説明          :コンボBOX店番を閉じた時、フォーカスを従業員へ
    ' ***************************************************************************************
    Private Sub cboTenpo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDownClosed
        ' Shrinks the combo by the current width of the store-name label. The box only returns to
        ' its designed width if exactly that amount was added when the list opened. If the label
        ' width changes while the list is open, the two amounts differ.
        cboTenpo.Width -= lblTenpoNM.Width

        'カーソルを入力欄の項目項目数Minus1行へ移動する
        With txtTanto
            ' After the store list closes, input continues in the employee code box.
            .Focus()
        End With
    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  cboTenpo_SelectionChangeCommitted
    '   機能              ：店番を押下した時の処理
    '   返り値            ： 
    '   機能説明          :コンボBOX店番を押下すると入力したテキストに値を入れる
    ' ***************************************************************************************
    Private Sub cboTenpo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.SelectionChangeCommitted
        ' SelectedIndex is used directly as a row index into gdtbTENPO, so the combo items must be
        ' in the same order as the table rows. For example, picking the third item copies CD and
        ' NM from row 2.
        txtTenpo.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("CD").ToString
        lblTenpoNM.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("NM").ToString
        ' 一覧から選んだ時は、一覧を閉じた時（DropDownClosed）に幅を戻してフォーカスを移す
        If cboTenpo.DroppedDown Then Exit Sub

        'カーソルを入力欄の項目項目数Minus1行へ移動する
        With txtTanto
            ' Reached only when the selection was committed with the list already closed, for
            ' example by keyboard. Otherwise DropDownClosed moves the focus.
            .Focus()
        End With
    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  cboTanto_DropDown
    '   機能              ：従業員を押下した時の処理
    '   返り値            ： 
    '   機能説明          :コンボBOX従業員をを押下すると表示するために広げる
    ' ***************************************************************************************
    Private Sub cboTanto_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDown
        ' Widens the box by the name label's width while the list is open so longer entries fit.
        ' cboTanto_DropDownClosed subtracts the same label width.
        cboTanto.Width += lblTantoNM.Width

    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  cboTanto_DropDownClosed
    '   機能              ：従業員を閉じた時の処理
    '   返り値            ： 
    '   機能説明          :コンボBOX従業員を閉じた時、フォーカスを備考へ
    ' ***************************************************************************************
    Private Sub cboTanto_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDownClosed
        ' Undoes the widening from cboTanto_DropDown, using the label's width at close time.
        cboTanto.Width -= lblTantoNM.Width

        'カーソルを入力欄の項目項目数Minus1行へ移動する
        With txtBiko
            ' After the employee list closes, input continues in the remarks box.
            .Focus()
        End With
    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  cboTanto_SelectionChangeCommitted
    '   機能              ：従業員を押下した時の処理
    '   返り値            ： 
    '   機能説明          :コンボBOX従業員を押下すると入力したテキストに値を入れる
    ' ***************************************************************************************
    Private Sub cboTanto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.SelectionChangeCommitted
        ' As with the store combo, the combo's item order must match the row order of gdtbTANTO,
        ' because SelectedIndex selects the row.
        txtTanto.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("CD").ToString
        lblTantoNM.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("NM").ToString
        ' 一覧から選んだ時は、一覧を閉じた時（DropDownClosed）に幅を戻してフォーカスを移す
        If cboTanto.DroppedDown Then Exit Sub

        'カーソルを入力欄の項目項目数Minus1行へ移動する
        With txtBiko
            ' Only for commits made with the list closed; a pick from the open list moves focus in
            ' DropDownClosed instead.
            .Focus()
        End With
    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  txtSDate_DoubleClick()
    '   機能              ：［摘要日付］ダブルクリック時処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  日付選択がＯＫで戻った時、［伝票日付］へ
    ' ***************************************************************************************
    Private Sub txtSDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSDate.DoubleClick

        ' After subShowCalendar returns, the calendar form's mblnOutFlag decides whether to
        ' advance. When it is False, focus stays on the summary date.
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag = True Then
            txtDDate.Focus()
        End If
    End Sub


    ' ***************************************************************************************
    '   サブルーチン名    :  lblSDate_Click()
    '   機能              ：［摘要日付］ラベルクリック時処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  日付選択がＯＫで戻った時、［伝票日付］へ
    ' ***************************************************************************************
    Private Sub lblSDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSDate.Click

        ' Passes the text box explicitly because sender here is the label, not the field that
        ' receives the date.
        subShowCalendar(txtSDate)
        If mFrmMCalender.mblnOutFlag = True Then
            txtDDate.Focus()
        End If
    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  txtSDate_KeyDown()
    '   機能              ：［摘要日付］キー押下時処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  日付選択がＯＫで戻った時、［伝票日付］へ
    ' ***************************************************************************************
    Private Sub txtSDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSDate.KeyDown

        ' Only the Home key opens the calendar; every other key is left to the text box's default
        ' handling.
        If e.KeyCode = Keys.Home Then
            subShowCalendar(sender)
            If mFrmMCalender.mblnOutFlag = True Then
                txtDDate.Focus()
            End If
        End If

    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  txtDDate_DoubleClick()
    '   機能              ：［伝票日付］ダブルクリック時処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  日付選択がＯＫで戻った時、［伝票］へ
    ' ***************************************************************************************
    Private Sub txtDDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDDate.DoubleClick

        ' Same calendar flow as the summary date, but a confirmed pick advances to the slip number
        ' box.
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag = True Then
            txtDenp.Focus()
        End If
    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  lblDDate_Click()
    '   機能              ：［伝票日付］ラベルクリック時処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  日付選択がＯＫで戻った時、［伝票］へ
    ' ***************************************************************************************
    Private Sub lblDDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDDate.Click

        ' The label click targets txtDDate directly, since sender is the label.
        subShowCalendar(txtDDate)
        If mFrmMCalender.mblnOutFlag = True Then
            txtDenp.Focus()
        End If

    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  txtDDate_KeyDown()
    '   機能              ：［伝票日付］キー押下時処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  日付選択がＯＫで戻った時、［伝票］へ
    ' ***************************************************************************************
    Private Sub txtDDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDDate.KeyDown

        If e.KeyCode = Keys.Home Then
            ' Passes txtDDate rather than sender. This is the same control here, because this
            ' handler is attached only to txtDDate.
            subShowCalendar(txtDDate)
            If mFrmMCalender.mblnOutFlag = True Then
                txtDenp.Focus()
            End If
        End If

    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  rdo_KeyDown()
    '   機能              ：［統合］［分解］キー押下時処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  [Enter]キー押下時、［店番］（入力不可なら［担当］）へ移動
    '                     :  [↑]キー押下時、［統合］から［分解］を選択
    '                     :  [↓]キー押下時、［分解］から［統合］を選択
    ' ***************************************************************************************
    Private Sub rdo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        rdo統合.KeyDown, rdo分解.KeyDown

        ' Enter skips the store box when it is disabled and goes straight to the employee code.
        If e.KeyCode = Keys.Enter Then
            If txtTenpo.Enabled = True Then
                Me.ActiveControl = txtTenpo
            Else
                Me.ActiveControl = txtTanto
            End If

        ElseIf e.KeyCode = Keys.Up Then
            ' Up selects the other option only from 統合, and Down only from 分解. e.Handled is never
            ' set, so the radio buttons' default arrow behaviour still runs afterwards.
            If sender.Equals(rdo統合) Then
                rdo分解.Checked = True
            End If

        ElseIf e.KeyCode = Keys.Down Then
            If sender.Equals(rdo分解) Then
                rdo統合.Checked = True
            End If
        End If

    End Sub


    ' ***************************************************************************************
    '   サブルーチン名    :  mrsMEISAI_CellNotify()
    '   機能              ：セルノーティフィケーションイベント
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  チェックボックス[クリック]時、[削除]所定列へ[値]セットする
    ' ***************************************************************************************
    Private Sub mrsMEISAI_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) Handles mrsMEISAI.CellNotify
        ' The grid row index maps to gudtMeisai element i + C_OFSET; every array access in this
        ' class uses the same offset.
        Dim i As Integer = mrsMEISAI.ActiveMRowIndex
        Select Case e.Name

                ' [CheckOff/On時]イベント処理
            Case GrapeCity.Win.ElTabelle.CellNotifyEvents.Check
                ' Toggles the flag by hand in both the grid cell and the row's array entry so the
                ' two stay in step. For example, a value of 0 becomes 1 in both places.
                If CInt(mrsMEISAI.Item(i, "chkDelete").Value) = 0 Then
                    mrsMEISAI.Item(i, "chkDelete").Value = 1
                    gudtMeisai(i + C_OFSET).intchkDelete = 1
                Else
                    mrsMEISAI.Item(i, "chkDelete").Value = 0
                    gudtMeisai(i + C_OFSET).intchkDelete = 0
                End If

                ' Totals are refreshed after every toggle so rows flagged for deletion are
                ' reflected immediately.
                subTotal_Mrs()
        End Select

    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  mrsMEISAI_EnterEdit()
    '   機能              ：セルフォーカス移動時、メッセージ表示
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  <フォーカスセット時のメッセージ>
    ' ***************************************************************************************
    Private Sub mrsMEISAI_EnterEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) Handles mrsMEISAI.EnterEdit
        ' mblnBUMON is raised by fncCheckSet_MrsValue when a JAN of "0" is accepted. Here it
        ' redirects the next edit to the department cell once, then clears itself.
        If mblnBUMON = True Then
            mrsMEISAI.ActiveCellKey = "BUMON"
            mblnBUMON = False
        End If
        ' Only the listed columns set a new prompt; any other column leaves the previous text in
        ' mcntFPstrMsg, which is then shown again.
        Select Case mrsMEISAI.ActiveCellKey

            Case "JAN"
                ' セル「商品コード」フォーカス時表示
                CntFP.mcntFPstrMsg = mXml画面定義.XmlSYOHN & "コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で" & mXml画面定義.XmlSYOHN & "検索"

            Case "BUMON"
                ' セル「部門コード」フォーカス時表示
                CntFP.mcntFPstrMsg = mXml画面定義.XmlBUMON & "コードを入力して下さい"

            Case "KOSU"
                ' セル「数量」フォーカス時表示
                CntFP.mcntFPstrMsg = "数量を入力して下さい"

            Case "DKIN"
                ' セル「原単価」フォーカス時表示
                CntFP.mcntFPstrMsg = "原単価を確認、入力して下さい"

            Case "UKIN"
                ' セル「売単価」フォーカス時表示
                CntFP.mcntFPstrMsg = "売単価を確認、入力して下さい"

            Case "chkDelete"
                ' The same check column is worded as cancelling the line in new-entry mode and as
                ' deleting it otherwise.
                If genmMode = 処理Mode.新規 Then
                    CntFP.mcntFPstrMsg = "この行を取り消す（登録しない）場合、チェックして下さい"
                Else
                    CntFP.mcntFPstrMsg = "この行を削除する場合、チェックして下さい"
                End If
        End Select
        CntFP.cntsubFP_Disp(5)

    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  mrsMEISAI_MRowInserted
    '   機能              ：行挿入イベント
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  処理なし
    ' ***************************************************************************************
    Private Sub mrsMEISAI_MRowInserted(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MRowInsertedEventArgs) Handles mrsMEISAI.MRowInserted

    End Sub
    ' ***************************************************************************************
    '   サブルーチン名    :  mrsMEISAI_KeyDown()
    '   機能              ：キー押下処理
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  カーソル移動、[+]EOSコード変換、[Home]検索、[End]チェックディジット付加
    ' ***************************************************************************************
    Private Sub mrsMEISAI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                            Handles mrsMEISAI.KeyDown
        ' A negative index means there is no active row, so no key handling is attempted.
        Dim intMRow As Integer = mrsMEISAI.ActiveMRowIndex

        If intMRow < 0 Then Exit Sub

        Select Case e.KeyCode
            '== カーソル処理 ==
            Case Keys.Left
                ' Left from quantity jumps straight back to the JAN cell, and Handled stops the
                ' grid's own movement.
                If mrsMEISAI.ActiveCellKey = "KOSU" Then
                    mrsMEISAI.ActiveCellKey = "JAN"
                    e.Handled = True
                End If

            Case Keys.Right
                If mrsMEISAI.ActiveCellKey = "JAN" Then
                    ' Right from JAN jumps to quantity unless the cell holds "0". "0" is the
                    ' department-entry case, so the grid's normal movement applies there.
                    If mrsMEISAI.ActiveCell.Text <> "0" Then
                        mrsMEISAI.ActiveCellKey = "KOSU"
                        e.Handled = True
                    End If
                End If

            ' Listed so that Up and Down fall to no other case and keep the grid's default
            ' movement.
            Case Keys.Up, Keys.Down
                ' nop 「Up」「Down」カーソル時、なにもしない

            Case Keys.Add, Keys.Oemplus
                '== "+"キー処理 ==
                If mrsMEISAI.ActiveCellKey = "JAN" Then
                    ' Conversion runs only for a positive number in the JAN cell.
                    If CLng(mrsMEISAI.ActiveCell.Text) > 0 Then
                        Dim ﾌｫｰﾑ As New frmEosCode
                        Dim msg As String
                        Dim intReturn As Integer = 0
                        ' Looks up the typed EOS code for the current store. A result of 1 means
                        ' one JAN was found, 0 means none, and any other value opens the same form
                        ' as a dialog to choose.
                        intReturn = ﾌｫｰﾑ.GetJanFromEosCode(CLng(mrsMEISAI.ActiveCell.Text), fncCheck_CInt(txtTenpo.Text), 0)
                        If intReturn = 1 Then
                            ' The original EOS code is copied to the EOS column before the JAN
                            ' overwrites the cell, so the code stays visible on the row.
                            mrsMEISAI.Item(intMRow, "EOS").Text = "EOSｺｰﾄﾞ: " & mrsMEISAI.ActiveCell.Text
                            mrsMEISAI.ActiveCell.Text = ﾌｫｰﾑ.gstrJan
                            ' mblnEOS is True only while the active cell moves to quantity. During
                            ' that move, fncCheckSet_MrsValue sees the flag and does not clear the
                            ' EOS column it just filled.
                            mblnEOS = True
                            mrsMEISAI.ActiveCellKey = "KOSU"
                            mblnEOS = False
                            e.Handled = True
                        ElseIf intReturn = 0 Then
                            msg = "このＥＯＳコードはありません"
                            MessageBox.Show(msg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.Handled = True
                        Else
                            ' The chosen JAN is applied only when the dialog returns Yes; any
                            ' other result leaves the cell unchanged and does not mark the key
                            ' handled.
                            If DialogResult.Yes = ﾌｫｰﾑ.ShowDialog Then
                                mrsMEISAI.Item(intMRow, "EOS").Text = "EOSｺｰﾄﾞ: " & mrsMEISAI.ActiveCell.Text
                                mrsMEISAI.ActiveCell.Text = ﾌｫｰﾑ.gstrJan
                                mblnEOS = True
                                mrsMEISAI.ActiveCellKey = "KOSU"
                                mblnEOS = False
                                e.Handled = True
                            End If
                        End If
                    End If
                End If

            ' Home opens the product search on JAN, and department search on BUMON.
            Case Keys.Home
                '== "HOME"キー処理 ==
                If mrsMEISAI.ActiveCellKey = "JAN" Then
                    '-- 商品検索 --

                    Dim frmSYOHN_SELECT As New frmSYOHN_SELECT.mFrmSYOHN_SELECT
                    With frmSYOHN_SELECT
                        ' The search is scoped to the current company and the store in txtTenpo,
                        ' with single selection, so only mudtOutSYOHN(0) is read.
                        .CommDB = gobjCommDB
                        .mintInKaisya = gintIni会社
                        .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                        .mblnMultiSelect = False
                        .mbln初期表示 = False
                        .mblnTaxMode = True
                        .mintSyohnTenpoLock = gintSyohnTenpoLock
                    End With

                    frmSYOHN_SELECT.ShowDialog()
                    ' Repaints the form after the modal dialog closes.
                    Me.Refresh()

                    If frmSYOHN_SELECT.mblnOutFlag = True Then
                        mrsMEISAI.ActiveCell.Text = frmSYOHN_SELECT.mudtOutSYOHN(0).lngCD.ToString
                        mrsMEISAI.ActiveCellKey = "KOSU"
                        e.Handled = True    ' イベントをキャンセル
                    End If
                    ' Disposed whether or not a product was chosen.
                    frmSYOHN_SELECT.Dispose()
                End If
                If mrsMEISAI.ActiveCellKey = "BUMON" Then
                    Dim intOut As Integer
                    ' Any result below 0 is treated as nothing chosen, and the cell is left alone.
                    intOut = CInt(fnc検索ByMasterGet(5, Nothing))
                    If intOut > -1 Then
                        mrsMEISAI.ActiveCell.Text = intOut.ToString
                        ' Focus is returned to the grid before moving on to quantity.
                        Call mrsMEISAI.Focus()
                        mrsMEISAI.ActiveCellKey = "KOSU"
                    End If
                End If

            ' Escape and Return are listed only so they match no other case; nothing is done for
            ' them here.
            Case Keys.Escape
                ' ＥＳＣＡＰＥキーが押されたとき

            Case Keys.Return
                ' リターン

            Case Keys.End
                '== "END"キー処理 ==
                If mrsMEISAI.ActiveCellKey = "JAN" Then
                    ' End completes the JAN in the cell by adding a check digit, and only for
                    ' positive values.
                    If CLng(mrsMEISAI.ActiveCell.Text) > 0 Then

                        gobj共通JAN.mlngInJAN = CLng(mrsMEISAI.ActiveCell.Text)
                        ' On success the cell gets mlngOutJAN; on failure the typed value is kept
                        ' and a message is shown.
                        If gobj共通JAN.fncＪＡＮ_Chk_Add() = True Then
                            mrsMEISAI.ActiveCell.Text = gobj共通JAN.mlngOutJAN.ToString
                        Else
                            Dim msg As String
                            msg = "チェックディジットの付加エラー"
                            MessageBox.Show(msg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If
                End If
        End Select

    End Sub


    ' ***************************************************************************************
    '   サブルーチン名    :  mrsMEISAI_DoubleClick()
    '   機能              ：セルダブルクリックイベント
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  [商品コード]列ダブルクリック時、[商品検索]呼出し
    '                     :  [部門コード]列ダブルクリック時、[部門検索]呼出し
    ' ***************************************************************************************
    Private Sub mrsMEISAI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.DoubleClick

        ' JANセル ダブルクリック時、JAN検索を行う
        ' The search opens only when the click X lies strictly between the stored JAN column
        ' bounds.
        If mrsMEISAI.MaxMRows > 0 AndAlso mrsMEISAI.ActiveCellKey = "JAN" AndAlso mintPosX1_mrsJAN < mintMouseX AndAlso mintMouseX < mintPosX2_mrsJAN Then

            '---- 商品検索呼出し ----------------------------
            '起動フォームの生成
            Dim frmSYOHN_SELECT As New frmSYOHN_SELECT.mFrmSYOHN_SELECT

            'パラメタセット
            With frmSYOHN_SELECT
                ' Same search settings as the Home-key path, so both routes return codes in the
                ' same scope.
                .CommDB = gobjCommDB
                .mintInKaisya = gintIni会社
                .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                .mblnMultiSelect = False
                .mbln初期表示 = False
                .mblnTaxMode = True
                .mintSyohnTenpoLock = gintSyohnTenpoLock
            End With

            ' Unlike the Home path, there is no key event to cancel here, so success only sets the
            ' cell and moves to quantity.
            frmSYOHN_SELECT.ShowDialog()
            Me.Refresh()

            If frmSYOHN_SELECT.mblnOutFlag = True Then
                mrsMEISAI.ActiveCell.Text = frmSYOHN_SELECT.mudtOutSYOHN(0).lngCD.ToString
                mrsMEISAI.ActiveCellKey = "KOSU"
            End If
            frmSYOHN_SELECT.Dispose()
        End If

        ' Opens department search only when the double-click X falls strictly inside the stored
        ' BUMON column bounds and the grid has at least one row.
        If mrsMEISAI.MaxMRows > 0 AndAlso mrsMEISAI.ActiveCellKey = "BUMON" AndAlso mintPosX1_mrsBUMON < mintMouseX AndAlso mintMouseX < mintPosX2_mrsBUMON Then
            Dim intOut As Integer
            intOut = CInt(fnc検索ByMasterGet(5, Nothing))
            If intOut > -1 Then
                mrsMEISAI.ActiveCell.Text = intOut.ToString
                Call mrsMEISAI.Focus()
                mrsMEISAI.ActiveCellKey = "KOSU"
            End If
        End If
    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  mrsMEISAI_LeaveCell()
    '   機能              ：メサイマルチに於いて、セルが他のセルに移る際に発生する
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  入力チェック［OK]の時、[計算]表示へセットする
    '                     :  [行]変更を行う
    ' ***************************************************************************************
    Private Sub mrsMEISAI_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles mrsMEISAI.LeaveCell
        Dim i As Integer = mrsMEISAI.ActiveMRowIndex
        Dim bln矢印Key As Boolean = False
        ' Any move other than a cancelled one is treated as arrow-style. With that flag,
        ' fncCheckSet_MrsValue leaves the active cell where it is and skips rewriting unchanged
        ' prices.
        If e.MoveStatus <> GrapeCity.Win.ElTabelle.MoveStatus.Cancel Then
            bln矢印Key = True
        End If

        ' Only after a successful check are the row contents shown and totals refreshed. A failed
        ' check cancels the leave, which keeps the cursor in the bad cell.
        If fncCheckSet_MrsValue(sender, bln矢印Key) = True Then
            subDisp_MeisaiArray(i)
            subTotal_Mrs()
        Else
            e.Cancel = True     ' イベントをキャンセル
        End If

    End Sub

    ' ***************************************************************************************
    '   サブルーチン名    :  mrsMEISAI_Validated()
    '   機能              ：コントロールが有効性の検証を正常に終了した後に発生するイベント
    '   引数              ： sender  : イベント発生オブジェクト
    '                      ：  e      : イベント
    '   返り値            ： なし
    '   機能説明          :  [計算]表示へセットする
    ' ***************************************************************************************
    Private Sub mrsMEISAI_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.Validated
        ' Validated always checks in arrow-style mode, so no forced jump to quantity happens when
        ' the grid loses focus.
        Dim bln矢印Key As Boolean = True
        Dim i As Integer = mrsMEISAI.ActiveMRowIndex
        ' Nothing is checked when there is no active row.
        If i < 0 Then Exit Sub

        If fncCheckSet_MrsValue(sender, bln矢印Key) = True Then
            subDisp_MeisaiArray(i)

            subTotal_Mrs()

        Else
            ' On failure, focus is pulled back to the grid only when the active row is not the
            ' last row.
            If i + 1 < mrsMEISAI.MaxMRows Then mrsMEISAI.Focus()
        End If

    End Sub

    ' ***************************************************************************************
    '   関数名      :  fncCheckSet_MrsValue
    '   機能        :  チェック＆"gudtMeisai"構造体に取得した値をセットする
    '   返り値      :  True   : Ok
    '               :  False  : Ng
    ' ***************************************************************************************
    Private Function fncCheckSet_MrsValue(ByVal sender As Object, _
                                          ByVal bln矢印key As Boolean) As Boolean
        ' All checks use the grid's active row and active cell, not the sender.
        Dim i As Integer = mrsMEISAI.ActiveMRowIndex
        Dim msg As String = ""
        Dim decWork As Decimal
        Dim decWork2 As Decimal

        ' Row indexes 0 to 99 give the 100-row limit. The trailing blank row that appears at index
        ' 100 is refused here, and its edit is cancelled.
        If i >= 100 Then
            msg = "登録は最大 " & 100 & "行までです。  追加出来ません。"
            MessageBox.Show(msg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.SheetCellCancel)
            Return False
        End If


        ' Grows both arrays together so the same index is valid in each. For example, with Length
        ' 11 and MaxMRows 10, the test 10 <= 10 passes and both arrays are redimensioned to upper
        ' bound 15.
        If gudtMeisai.Length - 1 <= mrsMEISAI.MaxMRows Then
            ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + 5)
            ReDim Preserve gudtIniValue(mrsMEISAI.MaxMRows + 5)

        End If

        Select Case mrsMEISAI.ActiveCellKey

            Case "JAN"
                ' A JAN of "0" marks a department-entry row. The department cell becomes
                ' enterable, and mblnBUMON makes mrsMEISAI_EnterEdit jump there.
                If mrsMEISAI.ActiveCell.Text = "0" Then
                    ' JAN = 0 なら部門へ移行。（部門あつかい）

                    ' 部門の権利を与えてフォーカスを移す。
                    mrsMEISAI.Item(i, "BUMON").CanActivate = True
                    mblnBUMON = True
                    ' The department-entry caption is written only for non-arrow moves.
                    If bln矢印key = False Then
                        mrsMEISAI.Item(i, "JAN_NM").Text = gstrMsg部門扱い
                    End If

                    ' If the row previously held a product, its department and tax text are
                    ' cleared. The row is reset from an empty product record, and its initial
                    ' prices are zeroed.
                    If gudtMeisai(i + C_OFSET).lngJAN > 0 Then
                        mrsMEISAI.Item(i, "BUMON_NM").Text = ""
                        mrsMEISAI.Item(i, "TAX").Text = ""

                        ' JANの変更だった場合、商品マスタ情報をクリア
                        gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
                        Call subSet_MeisaiArray(i, gobjSYOHN.mudtSYOHN(0))

                        ' JANの変更だった場合、対応するINIを再取得
                        gudtIniValue(i + C_OFSET).decDKIN = 0         ' 原単価
                        gudtIniValue(i + C_OFSET).decUKIN = 0         ' 売単価
                        gudtIniValue(i + C_OFSET).decDKINS = 0         ' 原単価（税込）
                        gudtIniValue(i + C_OFSET).decUKINS = 0         ' 売単価（税込）
                    End If
                    ' A department-entry JAN skips product lookup entirely.
                    Return True
                Else


                    ' 部門の扱いを取り消してフォーカスを移す。
                    mrsMEISAI.Item(i, "BUMON").CanActivate = False

                    '----- JAN ﾁｪｯｸ（8桁以上数値 && OK >> 変更なら商品マスター検索、登録なし >> nothing）
                    If fncCheckJAN_Tool(mrsMEISAI.ActiveCell.Text, mblnChk_Cancel) = False Then
                        ' A failed format check rejects the cell without any product lookup.
                        Return False

                        '----- JAN以外の変更なし
                    ElseIf gudtMeisai(i + C_OFSET).lngJAN = CLng(mrsMEISAI.ActiveCell.Text) Then
                        ' For an unchanged JAN, lookup is skipped on arrow-style moves or when the
                        ' row has no error flag. For example, Enter on a row with intERR not 0
                        ' runs the lookup again.
                        If bln矢印key = True Or gudtMeisai(i + C_OFSET).intERR = 0 Then
                            Return True
                        End If
                    End If

                    '----- EOS表示クリア(JANの変更を含む)
                    If mblnEOS = False And gudtMeisai(i + C_OFSET).lngJAN <> CLng(mrsMEISAI.ActiveCell.Text) Then
                        ' The EOS text is cleared when the JAN really changed by typing, but not
                        ' during an EOS conversion.
                        mrsMEISAI.Item(i, "EOS").Text = ""
                    End If

                    Dim strWork As String = ""
                    ' fncCell_JAN returns an empty string on success and a message otherwise. The
                    ' message is suppressed when mblnChk_Cancel is set, but the cell is still
                    ' rejected.
                    strWork = fncCell_JAN(i)
                    If strWork <> "" Then
                        If mblnChk_Cancel = False Then
                            MessageBox.Show(strWork, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        Return False
                    Else
                        ' A successful entry on the last row numbers that row and appends a new
                        ' "*" row. For example, MaxMRows 100 with i 99 becomes 101 rows, and the
                        ' new row 100 is then refused by the limit check above.
                        If (i + 1 = mrsMEISAI.MaxMRows) AndAlso (mrsMEISAI.MaxMRows <= 100) Then
                            mrsMEISAI.RowHeaders(i, 0, 0).Caption = (i + 1).ToString
                            mrsMEISAI.MaxMRows += 1
                            mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"
                        End If
                    End If

                    ' On Enter-style moves the cursor goes on to quantity.
                    If bln矢印key = False Then mrsMEISAI.ActiveCellKey = "KOSU"
                End If

            Case "BUMON"
                ' A "0" in the trailing blank row is accepted without lookup so the user can leave
                ' it.
                If i = mrsMEISAI.MaxMRows - 1 AndAlso mrsMEISAI.ActiveCell.Text = "0" Then
                    Return True
                Else
                    '----- BUMON以外の変更なし
                    If gudtMeisai(i + C_OFSET).intBUMON = CInt(mrsMEISAI.ActiveCell.Text) AndAlso
                        mrsMEISAI.ActiveCell.Text <> "0" Then
                        Return True
                    End If

                    '----- 部門名称、税区分、行区分
                    If fncCell_BUMON(i) = False Then Return False
                    ' Same trailing-row extension as for JAN, applied after a successful
                    ' department lookup.
                    If (i + 1 = mrsMEISAI.MaxMRows) AndAlso (mrsMEISAI.MaxMRows <= 100) Then
                        mrsMEISAI.RowHeaders(i, 0, 0).Caption = (i + 1).ToString
                        mrsMEISAI.MaxMRows += 1
                        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"
                    End If
                End If

            Case "KOSU"
                ' Quantity is always passed on, with no unchanged-value shortcut, unlike the price
                ' columns.
                subCell_KOSU(i, CDec(mrsMEISAI.ActiveCell.Text()))


            Case "DKIN"
                ' The cost price is rewritten unless it is unchanged and the move is arrow-style.
                ' Enter-style moves therefore always rewrite it.
                decWork = CDec(mrsMEISAI.ActiveCell.Text)
                '----- 変更なし（矢印keyなし）
                If gudtMeisai(i + C_OFSET).decDKIN = decWork And bln矢印key = True Then
                Else
                    '----- セルデータ書込み
                    subCell_DKIN(i, decWork)
                End If

            ' The selling price uses the same rule as the cost price.
            Case "UKIN"
                decWork2 = CDec(mrsMEISAI.ActiveCell.Text)
                '----- 変更なし（矢印keyなし）
                If gudtMeisai(i + C_OFSET).decUKIN = decWork2 And bln矢印key = True Then
                Else
                    '----- セルデータ書込み
                    subCell_UKIN(i, decWork2)
                End If

        End Select

        ' Columns not listed, and the paths above that do not return early, count as valid.
        Return True

    End Function

    ' ***************************************************************************************
    '   関数名        : fncCell_JAN
    '   機能          : JAN検索
    '   返り値        : 正常         ：　""
    '                 : 異常         ：　エラーメッセージ
    '   機能説明      :
    '   備考          :
    ' ***************************************************************************************
    Private Function fncCell_JAN(ByVal intMRow As Integer) As String
        ' Looks up the product for the company, store and JAN in the active cell, then its
        ' department. It resolves the tax type and stores the product's initial prices. Each
        ' failure returns its message, and an empty string means success.
        Dim intTENPO As Integer
        Dim lngJAN As Long

        Dim strReturn As String = ""

        ' The store comes from the header text box, so product lookups depend on what txtTenpo
        ' holds at leave time.
        intTENPO = fncCheck_CInt(txtTenpo.Text)
        lngJAN = CLng(mrsMEISAI.ActiveCell.Text)
        With gobjSYOHN
            .mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
            '----- キー項目セット
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTENPO
            .mudtSYOHN(0).mlngCD = lngJAN

            ' A failed read and a nonzero mintDELDATE both give the same not-registered message.
            If gobjSYOHN.fnc商品_get() = False Then
                Return gstrMsg商品未登録
            End If

            ' 未登録商品
            If .mudtSYOHN(0).mintDELDATE <> 0 Then Return gstrMsg商品未登録

            '----- 商品名称
            mrsMEISAI.Item(intMRow, "JAN_NM").Value = .mudtSYOHN(0).mstrNM

            ' 2016/4 追加、セット商品のチェック
            If .mudtSYOHN(0).mintSETKUB = 1 Then
                ' The product name is already written to the row before this check, so a rejected
                ' set product still shows its name.
                Return "セット商品は登録出来ません。"
            End If
        End With

        ' The department is looked up from the product's own department code, and a missing
        ' department rejects the row.
        With gobjBumon
            .mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON

            If gobjBumon.fnc部門_get() = False Then Return gstrMsg部門未登録
            mrsMEISAI.Item(intMRow, "BUMON_NM").Value = .mudtBUMON(0).mstrNM
        End With

        '---- 税区分
        If gobjSYOHN.mudtSYOHN(0).mintSIRTAX = 9 Then
            ' A product tax type of 9 inherits the department's. For example, a product with 9
            ' under a department with 1 is treated as 1.
            gobjSYOHN.mudtSYOHN(0).mintSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX
        End If
        ' Only tax types 0, 1 and 2 are accepted; anything else returns the invalid-tax message.
        Select Case gobjSYOHN.mudtSYOHN(0).mintSIRTAX
            Case 0
            Case 1
            Case 2
            Case Else
                strReturn = gstrMsg税区分不正
        End Select
        If strReturn <> "" Then Return strReturn

        '--- INI単価セット
        gudtIniValue(intMRow + C_OFSET).decDKIN = gobjSYOHN.mudtSYOHN(0).mdecDKIN          ' 原単価
        ' The initial prices come from the product record just read and are kept per row in
        ' gudtIniValue at the same offset index.
        gudtIniValue(intMRow + C_OFSET).decUKIN = gobjSYOHN.mudtSYOHN(0).mdecUKIN          ' 売単価
        '----- INI税込単価セット
        gudtIniValue(intMRow + C_OFSET).decDKINS = gobjSYOHN.mudtSYOHN(0).mdecDKINS          ' 原単価（税込）
        gudtIniValue(intMRow + C_OFSET).decUKINS = gobjSYOHN.mudtSYOHN(0).mdecUKINS          ' 売単価（税込）

        ' The row is filled from the shared gobjSYOHN record, which the next lookup replaces.
        Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))

        Return ""                       '正常

    End Function

    ''' <summary>
    ''' Used when a department code is typed in place of a product. The function's result is the
    ''' department read, forced to False on an invalid tax type. On success it builds a product
    ''' record holding only tax, department and mintIKUBN, and fills the row from it.
    ''' </summary>
    Private Function fncCell_BUMON(ByVal intMRow As Integer) As Boolean
        Dim strMSG As String = ""
        Dim intZEI As Integer

        ' 部門マスター検索
        gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintCD = CInt(mrsMEISAI.ActiveCell.Text)  ' 部門コード
        ' Assigning to the function name sets the default return value; the later Return
        ' statements override it.
        fncCell_BUMON = gobjBumon.fnc部門_get()

        ' 取得出来た
        If fncCell_BUMON = True Then
            ' 部門名称
            mrsMEISAI.Item(intMRow, "BUMON_NM").Value = gobjBumon.mudtBUMON(0).mstrNM
            '(0:課税,1:非課税,2:免税)
            intZEI = gobjBumon.mudtBUMON(0).mintSIRTAX

            ' The department's tax type must be 0, 1 or 2, matching the check for products.
            Select Case intZEI
                ' 正常チェック
                Case 0
                Case 1
                Case 2
                Case Else
                    strMSG = gstrMsg税区分不正
            End Select
        Else
            strMSG = gstrMsg部門未登録
        End If

        If strMSG <> "" Then
            ' Messages are suppressed when mblnChk_Cancel is set, but the cell is still rejected.
            If mblnChk_Cancel = False Then
                ' エラー表示
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        End If

        ' 部門情報をセット
        ReDim gobjSYOHN.mudtSYOHN(0)
        ' All other product fields are left at their defaults in this fresh one-element array.
        With gobjSYOHN.mudtSYOHN(0)
            .mintSIRTAX = intZEI
            .mintBUMON = gobjBumon.mudtBUMON(0).mintCD
            .mintITAK = gobjBumon.mudtBUMON(0).mintIKUBN

        End With

        '画面に表示する
        Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))
        '----- INI単価クリア
        gudtIniValue(intMRow + C_OFSET).decDKIN = 0         ' 原単価
        ' Department rows carry no product prices, so the initial values are zeroed.
        gudtIniValue(intMRow + C_OFSET).decUKIN = 0         ' 売単価
        gudtIniValue(intMRow + C_OFSET).decDKINS = 0        ' 原単価（税込）
        gudtIniValue(intMRow + C_OFSET).decUKINS = 0        ' 売単価（税込）

        Return True

    End Function

End Class
