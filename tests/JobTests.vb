''' <summary>
''' 業務ごとのテスト：Sub Main と同じく frmMT0404 を起動し、画面の操作の経路で動かす
''' </summary>
Public Class JobTests
    Inherits FormTest

    ''' <summary>
    ''' Checks the state right after start-up: header slots 0, 4, 6, 8 and 9, the new-entry mode,
    ''' focus on the split option and the default store name.
    ''' </summary>
    <Fact> Public Sub 起動するとヘッダーとファンクションと新規モード()
        mfrm = fncStart()
        With mfrm
            Assert.Equal("MT0404 組替入力", .Text)
            Assert.Equal("組替入力", .CntHP.mcntHP_NAME(0))
            Assert.Equal("1", .CntHP.mcntHP_NAME(4))
            Assert.Equal("1", .CntHP.mcntHP_NAME(6))
            Assert.Equal("1", .CntHP.mcntHP_NAME(8))
            Assert.Equal("山田太郎", .CntHP.mcntHP_NAME(9))
            ' Select maps each slot number to its enabled flag, so the expected array is
            ' positional: slots 1, 6, 7 and 8 are enabled and 12 is disabled before any slip is
            ' started.
            Assert.Equal({True, True, True, True, False}, {1, 6, 7, 8, 12}.Select(Function(i) .CntFP.mcntFPintF_FUNC(i)).ToArray)
            Assert.Equal("新規登録", .lbl処理区分.Text)
            Assert.Same(.rdo分解, .ActiveControl)
            Assert.Equal("本店", .lblTenpoNM.Text)
        End With
    End Sub

    <Fact> Public Sub 新規の分解と統合を明細と符号つきで登録()
        ' Runs the same slip once as a split and once as a merge; each pass calls fncStart, which
        ' reloads the test data, so both passes get slip number 1001, with KUBN 11 or 12.
        For Each bln統合 As Boolean In {False, True}
            mfrm = fncStart()
            mfrm.rdo統合.Checked = bln統合
            subNewSlip(mfrm)
            Assert.Equal("伝票番号 :   1001 を新規登録しました。", mfrm.CntFP.mcntFPstrMsg)
            Assert.Equal(If(bln統合, "12", "11") & ",1001", fncDB("SELECT KUBN, DENP FROM IDOTZ WHERE GYO = 1"))
            ' The upper row keeps its sign (1 at 1000), while lower rows entered as 2 and 1 are
            ' stored negated as -2.00/-600.00 and -1.00/-200.00; fncDB joins rows with ';' and
            ' columns with ','.
            Assert.Equal("1,4900000000011,1.00,1000.00;2,4900000000028,-2.00,-600.00;3,4900000000035,-1.00,-200.00",
                         fncDB("SELECT GYO, JAN, KOSU, DKEI FROM IDOTZ ORDER BY GYO"))
            ' Disposed before the next pass opens a new form, because FormTest.Dispose only
            ' disposes the form left in mfrm.
            mfrm.Dispose()
        Next
    End Sub

    ''' <summary>登録済みの伝票を F7/F8（パスワード）で呼び出す</summary>
    Private Sub sub伝票呼出(ByVal key As Keys)
        ' Saves slip 1001 first, then queues the password answer before pressing the key, because
        ' the password dialog is modal and is answered by the timer while the key handler is still
        ' waiting.
        subNewSlip(mfrm)
        subAnswer(fncPassWord("9999"))
        subKey(mfrm, key)
        mfrm.txtDenp.Text = "1001"
        subKey(mfrm.txtDenp, Keys.Enter)
    End Sub

    <Fact> Public Sub 変更は呼び出した伝票を書き換える()
        mfrm = fncStart()
        sub伝票呼出(Keys.F7)
        With mfrm
            Assert.Equal("変更登録", .lbl処理区分.Text)
            Assert.Equal("ギフトセット", .mrs1Line(0, "JAN_NM").Text)
            Assert.Equal("せっけん", .mrsMEISAI(1, "JAN_NM").Text)
            ' The screen shows the lower quantity as 2 although that row is stored as -2.00, so
            ' the sign is not shown on screen.
            Assert.Equal("2", .mrsMEISAI(0, "KOSU").Text)
            ' Moves to KOSU on the upper row and enters 2; the saved upper amount becomes 2000.00,
            ' twice the 1000 unit, and the new date is written to every row as 20261220.
            .mrs1Line.ActiveCellKey = "KOSU"
            subInput(.mrs1Line, "2")
            .txtDDate.Text = "2026/12/20"
            ' The Yes answer is queued before F12 because the confirmation dialog opens inside the
            ' F12 handler.
            subAnswer(fncResult(DialogResult.Yes))
            subKey(mfrm, Keys.F12)
        End With
        Assert.Equal("20261220,2.00,2000.00;20261220,-2.00,-600.00;20261220,-1.00,-200.00", fncDB("SELECT DDATE, KOSU, DKEI FROM IDOTZ ORDER BY GYO"))
    End Sub

    <Fact> Public Sub 削除は呼び出した伝票を消す()
        mfrm = fncStart()
        sub伝票呼出(Keys.F8)
        Assert.Equal("削除", mfrm.lbl処理区分.Text)
        Assert.Equal(" F12実行で、この伝票を削除します。", mfrm.CntFP.mcntFPstrMsg)
        subAnswer(fncResult(DialogResult.Yes))
        subKey(mfrm, Keys.F12)
        ' An empty result string means no IDOTZ rows remain, so every line of the slip was
        ' deleted.
        Assert.Equal("", fncDB("SELECT SEQ FROM IDOTZ"))
    End Sub

    <Fact> Public Sub F11の伝票検索で選んだ伝票を表示()
        mfrm = fncStart()
        subNewSlip(mfrm)
        subAnswer(fncPassWord("9999"))
        subKey(mfrm, Keys.F7)
        mfrm.txtSDate.Text = "2026/01/01"
        ' fncPick(Nothing) selects the first row of the search list; after the pick the search
        ' date shows today again although 2026/01/01 was typed.
        subAnswer(fncPick(Nothing))
        subKey(mfrm, Keys.F11)
        With mfrm
            Assert.Equal("1001", .txtDenp.Text)
            Assert.Equal(Format(Today, "yyyy/MM/dd"), .txtSDate.Text)
            Assert.Equal("4900000000011", .mrs1Line(0, "JAN").Text)
            ' Three rows: the two saved lower lines plus the trailing input row.
            Assert.Equal(3, .mrsMEISAI.MaxMRows)
            Assert.Equal("タオル", .mrsMEISAI(0, "JAN_NM").Text)
        End With
    End Sub

    <Fact> Public Sub F3で中止_F6で新規に戻る()
        mfrm = fncStart()
        With mfrm
            subKey(.txtDenp, Keys.Enter)
            subLine(.mrs1Line, "4900000000011", "1")
            ' F3 after one line clears the upper sheet, re-enables the store field and resets the
            ' total to 0.
            subKey(mfrm, Keys.F3)
            Assert.Equal(0, .mrs1Line.MaxMRows)
            Assert.True(.txtTenpo.Enabled)
            Assert.Equal("0", .lblTDkei.Text)
            subAnswer(fncPassWord("9999"))
            subKey(mfrm, Keys.F7)
            Assert.Equal("変更登録", .lbl処理区分.Text)
            ' F6 returns from change mode to new mode, where F11 is disabled.
            subKey(mfrm, Keys.F6)
            Assert.Equal("新規登録", .lbl処理区分.Text)
            Assert.False(.CntFP.mcntFPintF_FUNC(11))
        End With
    End Sub

    <Fact> Public Sub 担当者変更はパスワードを確かめ_F1終了で共通設定へ書き戻す()
        mfrm = fncStart()
        ' Two answers are queued in the order the dialogs open: first the staff list picks code 2,
        ' then the password dialog receives 1234.
        subAnswer(fncPick("2"), fncPassWord("1234"))
        subKey(mfrm, Keys.ShiftKey, Keys.F1)
        ' The staff code is shown zero-padded to five digits.
        Assert.Equal("00002", mfrm.CntHP.mcntHP_NAME(8))
        Assert.Equal("佐藤花子", mfrm.CntHP.mcntHP_NAME(9))
        ' F1 closes the form and writes the new staff and level values to 共通初期設定.xml; subReset
        ' restores the INI folder from INI.org, so the change does not reach the next test.
        subKey(mfrm, Keys.F1)
        Assert.True(mfrm.IsDisposed)
        Dim strXml As String = IO.File.ReadAllText(IO.Path.Combine(gstrDir, "INI", "共通初期設定.xml"))
        Assert.Contains("<Xml担当者>2</Xml担当者>", strXml)
        Assert.Contains("<Xml担当Level>2</Xml担当Level>", strXml)
    End Sub

    <Fact> Public Sub 店舗の検索とコンボ()
        mfrm = fncStart()
        With mfrm
            subAnswer(fncPick("2"))
            ' Home in the store field opens the store search; picking store 2 also reloads the
            ' staff combo, which then holds two entries.
            subKey(.txtTenpo, Keys.Home)
            Assert.Equal("2", .txtTenpo.Text)
            Assert.Equal("駅前店", .lblTenpoNM.Text)
            Assert.Equal(2, .cboTanto.Items.Count)
            ' コンボで2回ずつ選ぶ（開く → 選ぶ → 閉じる）：コンボは元の位置・幅のまま
            Dim rect() As Rectangle = {.cboTenpo.Bounds, .cboTanto.Bounds}
            ' Selects index 1 and then 0 in both combos; each text box holds the index plus one,
            ' and ending at 0 brings both names back to their start-up values.
            For Each i As Integer In {1, 0}
                For Each cbo As ComboBox In {.cboTenpo, .cboTanto}
                    cbo.DroppedDown = True
                    cbo.SelectedIndex = i
                    ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so
                    ' the protected handler is invoked to follow the user's path.
                    subRaise(cbo, "OnSelectionChangeCommitted", EventArgs.Empty)
                    cbo.DroppedDown = False
                Next
                Assert.Equal({CStr(i + 1), CStr(i + 1)}, {.txtTenpo.Text, .txtTanto.Text})
            Next
            Assert.Equal({"本店", "山田太郎"}, {.lblTenpoNM.Text, .lblTantoNM.Text})
            ' Opening and closing the drop-downs must leave both combos at their original position
            ' and size.
            Assert.Equal(rect, {.cboTenpo.Bounds, .cboTanto.Bounds})
        End With
    End Sub

    <Fact> Public Sub カレンダーで日付を選ぶ()
        mfrm = fncStart()
        ' The answer acts on the calendar dialog itself, setting the date and clicking its ＯＫ
        ' button; Home in the date field opens that dialog.
        subAnswer(Sub(f)
                      fncFind(Of MonthCalendar)(f).SetDate(#12/1/2026#)
                      fncFind(Of Button)(f, "ＯＫ").PerformClick()
                  End Sub)
        subKey(mfrm.txtSDate, Keys.Home)
        Assert.Equal("2026/12/01", mfrm.txtSDate.Text)
    End Sub

    <Fact> Public Sub 商品検索で選んだ商品を入れる()
        mfrm = fncStart()
        subKey(mfrm.txtDenp, Keys.Enter)
        ' The pick first types タオル into the search box, then selects code 4900000000028; after the
        ' pick the cursor is on KOSU.
        subAnswer(fncPick("4900000000028", "タオル"))
        subKey(mfrm.mrs1Line, Keys.Home)
        Assert.Equal("4900000000028", mfrm.mrs1Line(0, "JAN").Text)
        Assert.Equal("タオル", mfrm.mrs1Line(0, "JAN_NM").Text)
        Assert.Equal("KOSU", mfrm.mrs1Line.ActiveCellKey)
    End Sub

    <Fact> Public Sub EOSコードは1件ならすぐ_複数は選択_無ければメッセージ()
        mfrm = fncStart()
        With mfrm
            subKey(.txtDenp, Keys.Enter)
            .mrs1Line.ActiveCell.Text = "111"
            ' Keys.Add looks up the EOS code typed in the JAN cell; code 111 has one match and is
            ' filled in with no dialog, so no answer is queued, and an unexpected dialog would be
            ' cancelled after 3 s and fail the test in Dispose.
            subKey(.mrs1Line, Keys.Add)
            Assert.Equal("4900000000028", .mrs1Line(0, "JAN").Text)
            Assert.Equal("EOSｺｰﾄﾞ: 111", .mrs1Line(0, "EOS").Text)
            ' Enters quantity 1 and passes the two price cells with plain Enter, completing the
            ' upper line.
            subInput(.mrs1Line, "1", Nothing, Nothing)
            .mrsMEISAI.ActiveCell.Text = "222"
            ' Code 222 has several matches, so a selection list opens and the pick chooses
            ' 4900000000042.
            subAnswer(fncPick("4900000000042"))
            subKey(.mrsMEISAI, Keys.Add)
            Assert.Equal("4900000000042", .mrsMEISAI(0, "JAN").Text)
            Assert.Equal("ハンカチ", .mrsMEISAI(0, "JAN_NM").Text)
            .mrsMEISAI.ActiveCellKey = "JAN"
            .mrsMEISAI.ActiveCell.Text = "999"
            ' Code 999 has no match; the OK answer closes the message, whose text is recorded in
            ' glstMsg.
            subAnswer(fncResult(DialogResult.OK))
            subKey(.mrsMEISAI, Keys.Add)
            Assert.Equal("このＥＯＳコードはありません", glstMsg.Last)
        End With
    End Sub

    <Fact> Public Sub Endキーでチェックディジットを付ける()
        mfrm = fncStart()
        With mfrm
            subKey(.txtDenp, Keys.Enter)
            ' Each pair is input and expected result: a 12-digit code gains one check digit to 13
            ' digits, and a 7-digit code gains one to 8.
            For Each str As String() In {New String() {"490123456789", "4901234567894"}, New String() {"4901234", "49012347"}}
                .mrs1Line.ActiveCell.Text = str(0)
                subKey(.mrs1Line, Keys.End)
                Assert.Equal(str(1), .mrs1Line.ActiveCell.Text)
            Next
            ' A 5-digit code fits neither length, so an error message is shown and the cell keeps
            ' its text.
            .mrs1Line.ActiveCell.Text = "12345"
            subAnswer(fncResult(DialogResult.OK))
            subKey(.mrs1Line, Keys.End)
            Assert.Equal("チェックディジットの付加エラー", glstMsg.Last)
            Assert.Equal("12345", .mrs1Line.ActiveCell.Text)
        End With
    End Sub

    <Fact> Public Sub 商品コード0は部門扱いの行()
        mfrm = fncStart()
        With mfrm
            subKey(.txtDenp, Keys.Enter)
            subLine(.mrs1Line, "4900000000011", "1")
            ' Product code 0 makes the lower line a department line, and the cursor jumps to
            ' BUMON.
            subInput(.mrsMEISAI, "0")
            Assert.Equal("BUMON", .mrsMEISAI.ActiveCellKey)
            Assert.Equal("部門扱い", .mrsMEISAI(0, "JAN_NM").Text)
            ' 部門セルの右寄りをダブルクリックして部門検索
            Dim intX As Integer = .mrsMEISAI.RowHeaders.GetColumnWidth(0) - 3
            For intCol As Integer = 0 To 4
                intX += .mrsMEISAI.ColumnHeaders(intCol, 0).Size.Width
            Next
            subAnswer(fncPick("10"))
            subRaise(.mrsMEISAI, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 2, intX, 2 * .mrsMEISAI.ColumnHeaders(0, 0).Size.Height + 5, 0))
            Assert.Equal("食品", .mrsMEISAI(0, "BUMON_NM").Text)
            ' Quantity 1, cost 500 and price 800 complete the department line; it is saved with
            ' the lower-row sign, and DKEIS (-540.00) is 1.08 times DKEI (-500.00).
            subInput(.mrsMEISAI, "1", "500", "800")
            subAnswer(fncResult(DialogResult.Yes))
            subKey(mfrm, Keys.F12)
        End With
        Assert.Equal("0,10,1,-1.00,-500.00,-540.00", fncDB("SELECT JAN, BUMON, TAXKUBN, KOSU, DKEI, DKEIS FROM IDOTZ WHERE GYO = 2"))
    End Sub

    <Fact> Public Sub 削除チェックの行は合計と登録から外れる()
        mfrm = fncStart()
        With mfrm
            subKey(.txtDenp, Keys.Enter)
            subLine(.mrs1Line, "4900000000011", "1")
            subLine(.mrsMEISAI, "4900000000028", "2")
            subLine(.mrsMEISAI, "4900000000035", "1")
            Dim intH As Integer = .mrsMEISAI.ColumnHeaders(0, 0).Size.Height
            ' x is 5 px into the first column after the row header; y uses integer division, so a
            ' header height of 20 gives 40 + 22 + 5 = 67 px, and each event toggles chkDelete on
            ' the first lower line.
            Dim evt As New MouseEventArgs(MouseButtons.Left, 1, .mrsMEISAI.RowHeaders.GetColumnWidth(0) + 5, 2 * intH + 22 * intH \ 20 + 5, 0)
            subRaise(.mrsMEISAI, "OnMouseDown", evt)
            Assert.Equal("1", .mrsMEISAI(0, "chkDelete").Value.ToString)
            ' The upper 1000 minus the lower 600 and 200 gives 200; with the 600 line checked only
            ' 200 is subtracted, giving 800.
            Assert.Equal("800", .lblTDkei.Text)
            subRaise(.mrsMEISAI, "OnMouseDown", evt)
            Assert.Equal("200", .lblTDkei.Text)
            ' The third click checks the line again, so only 4900000000011 and 4900000000035 are
            ' saved.
            subRaise(.mrsMEISAI, "OnMouseDown", evt)
            subAnswer(fncResult(DialogResult.Yes))
            subKey(mfrm, Keys.F12)
        End With
        Assert.Equal("4900000000011;4900000000035", fncDB("SELECT JAN FROM IDOTZ ORDER BY GYO"))
    End Sub

    ''' <summary>Shift+F5 の運用設定：パスワード → 設定画面の操作 → F12 → 確認</summary>
    Private Sub sub運用設定(ByVal strPass As String, ByVal ParamArray acts() As Action(Of Form))
        ' The password answer is queued first because the password dialog opens before the
        ' settings dialog; acts then answer the settings dialog and its confirmation.
        subAnswer(fncPassWord(strPass))
        subAnswer(acts)
        subKey(mfrm, Keys.ShiftKey, Keys.F5)
    End Sub

    <Fact> Public Sub 運用設定を変えると次の起動で使われ_パスワード違いは保存しない()
        Dim strFile As String = IO.Path.Combine(gstrDir, "INI", "MT0404_組替入力.xml")
        mfrm = fncStart()
        Dim strOrg As String = IO.File.ReadAllText(strFile)
        ' With wrong password 1111, the OK answer closes the message and the settings file text
        ' must stay unchanged.
        sub運用設定("1111", fncResult(DialogResult.OK))
        Assert.Equal("パスワードが違います。処理を終了します。", glstMsg.Last)
        Assert.Equal(strOrg, IO.File.ReadAllText(strFile))
        sub運用設定("9999", Sub(f)
                                  Dim frm設定 As frmMT0404_設定 = CType(f, frmMT0404_設定)
                                  frm設定.rbn8.Checked = True
                                  frm設定.cboInit8.SelectedIndex = 1
                                  ' F12 is posted with BeginInvoke so it runs after this answer
                                  ' and the timer tick return, while the settings dialog is still
                                  ' open; the Yes answer then confirms saving.
                                  frm設定.BeginInvoke(Sub() subKey(frm設定, Keys.F12))
                              End Sub, fncResult(DialogResult.Yes))
        Assert.Contains("備  考 :,0001,0000,0005,0001,00001,", IO.File.ReadAllText(strFile))
        Assert.NotNull(fncFind(Of Button)(mfrm.CntFP, "F1" & vbCrLf & "終了"))
        subKey(mfrm, Keys.F1)
        Assert.True(mfrm.IsDisposed)
        ' fncStart(False) skips subReset, so the restarted form reads the settings just saved, not
        ' the restored INI copy.
        mfrm = fncStart(False)
        Assert.Equal(1, gudt項目Data(KeyCtrl.備考).intFocus)
        Assert.Equal(0, gudt項目Data(KeyCtrl.伝票番号).intFocus)
        Assert.Equal(0, gudt項目Data(KeyCtrl.備考).intInit)
    End Sub

    <Fact> Public Sub Enterと矢印で項目を移り_Shiftで13から24のキー()
        mfrm = fncStart()
        With mfrm
            .txtTenpo.Focus()
            ' Enter and Down move focus forward between header fields, and Up moves it back.
            subKey(.txtTenpo, Keys.Enter)
            Assert.Same(.txtTanto, .ActiveControl)
            subKey(mfrm, Keys.Down)
            Assert.Same(.txtBiko, .ActiveControl)
            subKey(mfrm, Keys.Up)
            Assert.Same(.txtTanto, .ActiveControl)
            ' Holding Shift swaps the function captions to the second set, which shows F5 設定, and
            ' the key-up event restores the first set.
            subKey(mfrm, Keys.ShiftKey)
            Assert.NotNull(fncFind(Of Button)(.CntFP, "F5 " & vbCrLf & "設定"))
            subRaise(mfrm, "OnKeyUp", New KeyEventArgs(Keys.ShiftKey))
            Assert.Null(fncFind(Of Button)(.CntFP, "F5 " & vbCrLf & "設定"))
        End With
    End Sub
End Class
