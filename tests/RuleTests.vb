Imports System.ComponentModel

''' <summary>
''' 業務の前提となる規則・分岐・エラーの経路
''' </summary>
Public Class RuleTests
    Inherits FormTest

    <Fact> Public Sub Fキーは有効な時だけ_F12は伝票開始前は何もしない()
        mfrm = fncStart()
        ' F12 and F11 before a slip is started open no dialog, so glstMsg stays empty and the
        ' guidance text for choosing split or merge remains.
        subKey(mfrm, Keys.F12, Keys.F11)
        Assert.Empty(glstMsg)
        Assert.Equal("処理内容（商品の分解／商品の統合）を選択して下さい。マウス 又は ↑↓キー", mfrm.CntFP.mcntFPstrMsg)
        subKey(mfrm.txtDenp, Keys.Enter)
        ' Once the slip number is entered F1 is disabled, so pressing it leaves the form open.
        Assert.False(mfrm.CntFP.mcntFPintF_FUNC(1))
        subKey(mfrm, Keys.F1)
        Assert.False(mfrm.IsDisposed)
        subLine(mfrm.mrs1Line, "4900000000011", "1")
        ' With only the upper line entered, F12 reports incomplete data, and the OK answer closes
        ' that message.
        subAnswer(fncResult(DialogResult.OK))
        subKey(mfrm, Keys.F12)
        Assert.Equal("データが完全に入力されていません。 処理を中止します。", glstMsg.Last)
    End Sub

    <Fact> Public Sub 範囲外の店舗と無い日付は項目に留まり_マウスのF3ではメッセージなしで中止()
        mfrm = fncStart()
        ' Each entry is a control, invalid text and expected message: store code 123456 is out of
        ' range and 2026/02/30 is not a real date.
        For Each obj As Object() In {New Object() {mfrm.txtTenpo, "123456", "入力の値が正しくありません"}, New Object() {mfrm.txtSDate, "2026/02/30", "入力の日付が正しくありません"}}
            Dim txt As NnsTextBox.NnsTextBox = CType(obj(0), NnsTextBox.NnsTextBox)
            Dim e As New CancelEventArgs
            txt.Text = CStr(obj(1))
            subAnswer(fncResult(DialogResult.OK))
            ' Validating must cancel, flag the box as in error and show the message.
            subRaise(txt, "OnValidating", e)
            Assert.True(e.Cancel)
            Assert.True(txt.NnsErrValue)
            Assert.Equal(CStr(obj(2)), glstMsg.Last)
        Next
        mfrm.txtBiko.Text = "備考"
        ' F3 をマウスで押す：押下 → 項目を離れる → クリック → 離す
        Dim btn As Button = fncFind(Of Button)(mfrm.CntFP, "F3" & vbCrLf & "中止")
        Dim mi As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' WndProc is invoked with the left-button-down message, which clears the shared
        ' NnsExitCheckSh flag before focus leaves the field.
        mi.Invoke(btn, New Object() {Message.Create(btn.Handle, &H201, IntPtr.Zero, IntPtr.Zero)})
        Assert.False(NnsTextBox.NnsTextBox.NnsExitCheckSh)
        Dim e2 As New CancelEventArgs
        ' With the flag cleared, validating the date field, which still holds 2026/02/30, is not
        ' cancelled and shows no message, so glstMsg keeps only the two messages from the loop.
        subRaise(mfrm.txtSDate, "OnValidating", e2)
        btn.PerformClick()
        ' The button-up message after the click sets the flag back, and the F3 click has cleared
        ' the remarks field.
        mi.Invoke(btn, New Object() {Message.Create(btn.Handle, &H202, IntPtr.Zero, IntPtr.Zero)})
        Assert.False(e2.Cancel)
        Assert.Equal(2, glstMsg.Count)
        Assert.Equal("", mfrm.txtBiko.Text)
        Assert.True(NnsTextBox.NnsTextBox.NnsExitCheckSh)
    End Sub

    <Fact> Public Sub 誤った商品コードは未登録でカーソルが留まり_正しい行で星印の行が下がる()
        mfrm = fncStart()
        With mfrm
            subKey(.txtDenp, Keys.Enter)
            ' 部門の税区分も不正な商品は上段・下段とも入らない
            subAnswer(fncResult(DialogResult.OK))
            subInput(.mrs1Line, "4900000000066")
            Assert.Equal("税区分が正しくありません", glstMsg.Last)
            Assert.Equal("JAN", .mrs1Line.ActiveCellKey)
            subLine(.mrs1Line, "4900000000011", "1")
            ' Each pair is a bad code and its message: an unknown code, an unregistered code, a
            ' non-numeric code and the tax-class case; the cursor stays on JAN each time.
            For Each str As String() In {New String() {"4999999999999", "商品 未登録"}, New String() {"4900000000059", "商品 未登録"}, New String() {"12a", "商品コードは数字で入力して下さい"}, New String() {"4900000000066", "税区分が正しくありません"}}
                subAnswer(fncResult(DialogResult.OK))
                subInput(.mrsMEISAI, str(0))
                Assert.Equal(str(1), glstMsg.Last)
                Assert.Equal("JAN", .mrsMEISAI.ActiveCellKey)
            Next
            ' The empty input row's header shows '*'; after a valid line that row is numbered 1,
            ' and the star and the cursor move to the next row.
            Assert.Equal("*", .mrsMEISAI.RowHeaders(0, 0, 0).Caption)
            subInput(.mrsMEISAI, "4900000000028")
            Assert.Equal("KOSU", .mrsMEISAI.ActiveCellKey)
            Assert.Equal("タオル", .mrsMEISAI(0, "JAN_NM").Text)
            subInput(.mrsMEISAI, "2", Nothing, Nothing)
            Assert.Equal("1", .mrsMEISAI.RowHeaders(0, 0, 0).Caption)
            Assert.Equal("*", .mrsMEISAI.RowHeaders(1, 0, 0).Caption)
            Assert.Equal(1, .mrsMEISAI.ActiveMRowIndex)
            ' 2 × 300 gives 600 for the line, and the upper 1000 minus 600 gives 400.
            Assert.Equal("600", .mrsMEISAI(0, "DKEI").Text)
            Assert.Equal("400", .lblTDkei.Text)
            Assert.Equal("500", .lblTUkei.Text)
        End With
    End Sub

    <Fact> Public Sub 同じ番号の伝票が二つあれば_変更のEnterはF11検索を促し_F11で一つを選ぶ()
        mfrm = fncStart()
        With mfrm
            subNewSlip(mfrm)
            ' The second slip reuses number 1001 with another date; new mode accepts it, so two
            ' dates share one number.
            .txtDDate.Text = "2026/12/01"
            .txtDenp.Text = "1001"
            subNewSlip(mfrm)
            Assert.Equal("2", fncDB("SELECT COUNT(DISTINCT DDATE) FROM IDOTZ WHERE DENP = 1001"))
            subAnswer(fncPassWord("9999"), fncResult(DialogResult.OK))
            subKey(mfrm, Keys.F7)
            .txtDenp.Text = "1001"
            subKey(.txtDenp, Keys.Enter)
            ' In change mode an ambiguous number loads nothing and points the user to F11.
            Assert.Equal("この組替伝票は複数あります。  F11 検索 で選択して下さい。" & vbCrLf & "処理を中止します", glstMsg.Last)
            Assert.Equal(0, .mrs1Line.MaxMRows)
            subAnswer(fncPick(Nothing))
            subKey(mfrm, Keys.F11)
            Assert.Equal("1001", .txtDenp.Text)
            Assert.Equal("4900000000011", .mrs1Line(0, "JAN").Text)
            ' Either of the two slips may come first in the list, so both dates are accepted.
            Assert.Contains(.txtDDate.Text, {"2026/12/01", Format(Today, "yyyy/MM/dd")})
        End With
    End Sub

    <Fact> Public Sub 数値セルは数値の書き始めとセルの桁数だけ入り_符号だけは値なし()
        mfrm = fncStart()
        With mfrm
            subKey(.txtDenp, Keys.Enter)
            ' Typing only a sign and moving on leaves 0 in the numeric cell.
            subType(.mrs1Line, "-")
            subKey(.mrs1Line, Keys.Add, Keys.End)
            Assert.Equal("0", .mrs1Line.ActiveCell.Text)
            ' 部門は9桁まで（上段・下段とも）
            For Each mrs As GrapeCity.Win.ElTabelle.MultiRowSheet In {.mrs1Line, .mrsMEISAI}
                subInput(mrs, "0")
                ' Typing 13 digits into a department cell keeps the first 9, and 123456789 is
                ' reported unregistered; department 10 then completes the line.
                subType(mrs, "1234567890123")
                subAnswer(fncResult(DialogResult.OK))
                subKey(mrs, Keys.Enter)
                Assert.Equal("123456789", mrs.ActiveCell.Text)
                Assert.Equal("部門 未登録", glstMsg.Last)
                subInput(mrs, "10", "1", "500", "800")
            Next
            ' A 14-character code keeps 13 characters, 4900000000011, which is the product shown
            ' as ギフトセット.
            subType(.mrsMEISAI, "49000000000119")
            subKey(.mrsMEISAI, Keys.Enter)
            Assert.Equal("ギフトセット", .mrsMEISAI(1, "JAN_NM").Text)
            subType(.mrsMEISAI, "-")
            subKey(.mrsMEISAI, Keys.Enter)
            Assert.Equal("0", .mrsMEISAI(1, "KOSU").Text)
        End With
        ' Only the two department messages appear; every other step must open no dialog.
        Assert.Equal(2, glstMsg.Count)
    End Sub

    <Fact> Public Sub 新規で既にある伝票番号と_変更で無い伝票とパスワード違い()
        mfrm = fncStart()
        subNewSlip(mfrm)
        mfrm.txtDenp.Text = "1001"
        subAnswer(fncResult(DialogResult.OK))
        ' In new mode an existing number stops entry and leaves the sheet empty.
        subKey(mfrm.txtDenp, Keys.Enter)
        Assert.Equal("既にこの伝票はあります。 処理を中止します。", glstMsg.Last)
        Assert.Equal(0, mfrm.mrs1Line.MaxMRows)

        ' Wrong password 1111 keeps new mode; 9999 switches to change mode, where the absent
        ' number 1002 is reported.
        subAnswer(fncPassWord("1111"))
        subKey(mfrm, Keys.F7)
        Assert.Equal("新規登録", mfrm.lbl処理区分.Text)
        subAnswer(fncPassWord("9999"))
        subKey(mfrm, Keys.F7)
        mfrm.txtDenp.Text = "1002"
        subAnswer(fncResult(DialogResult.OK))
        subKey(mfrm.txtDenp, Keys.Enter)
        Assert.Equal("この組替伝票はありません。" & vbCrLf & "処理を中止します", glstMsg.Last)
    End Sub
End Class
