Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト共通：データベース・設定ファイルの初期化、画面の起動、モーダル画面への応答
''' </summary>
Module modTest
    ''' <summary>
    ''' Base folder of the test run; the INI folder and data.sql are read from here.
    ''' </summary>
    Public ReadOnly gstrDir As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' A WinForms timer ticks on the UI thread, so it runs while a modal dialog's loop is active or
    ''' while subWait pumps messages, answering the top dialog every 50 ms.
    ''' </summary>
    Private WithEvents mtimAnswer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Answers are used first-in first-out, one per modal dialog, so callers must queue them in the
    ''' order the dialogs will open.
    ''' </summary>
    Private ReadOnly mqueAnswer As New Queue(Of Action(Of Form))
    ''' <summary>応答したモーダル画面の文言（MessageBox は本文）</summary>
    Public ReadOnly glstMsg As New List(Of String)
    ''' <summary>
    ''' Holds dialogs already answered, so a dialog that is still closing is not answered twice;
    ''' hidden ones are removed each tick.
    ''' </summary>
    Private ReadOnly mlstAnswered As New List(Of Form)
    ''' <summary>
    ''' Last time no unanswered dialog was open; a dialog with no queued answer is cancelled once 3
    ''' seconds have passed since then.
    ''' </summary>
    Private mdtm待ち As Date = Now

    ''' <summary>テストデータと設定ファイルを元に戻し、DBに接続する</summary>
    Public Sub subReset()
        Dim strIni As String = IO.Path.Combine(gstrDir, "INI")
        ' The first run keeps a copy of INI as INI.org, and every reset copies it back over INI,
        ' so settings saved by one test do not reach the next.
        If Not IO.Directory.Exists(strIni & ".org") Then My.Computer.FileSystem.CopyDirectory(strIni, strIni & ".org")
        My.Computer.FileSystem.CopyDirectory(strIni & ".org", strIni, True)
        ' Opens a new connection on each reset; data.sql runs as one command to reload the test
        ' rows.
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjCommDB.mcnnMate.Open()
        Using cmd As New Npgsql.NpgsqlCommand(IO.File.ReadAllText(IO.Path.Combine(gstrDir, "data.sql")), gobjCommDB.mcnnMate)
            cmd.ExecuteNonQuery()
        End Using
        gintIni会社 = 1
        ' Queues and lists are cleared before the timer runs, so answers left by a previous test
        ' cannot be used.
        mqueAnswer.Clear()
        mlstAnswered.Clear()
        glstMsg.Clear()
        mtimAnswer.Start()
    End Sub

    ''' <summary>Sub Main と同じく frmMT0404 を作って表示する</summary>
    Public Function fncStart(Optional ByVal blnReset As Boolean = True) As frmMT0404
        ' With blnReset False the form starts on the data and settings left by the test.
        If blnReset Then subReset()
        Dim frm As New frmMT0404
        frm.Show()
        ' Pumps messages for 300 ms so load-time handlers and focus settle before the test acts.
        subWait()
        Return frm
    End Function

    Public Sub subWait(Optional ByVal intMs As Integer = 300)
        Dim dtm As Date = Now.AddMilliseconds(intMs)
        ' DoEvents keeps timer ticks and posted calls running during the wait, which Sleep alone
        ' would block.
        Do While Now < dtm
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Protected のイベントメソッド（OnKeyDown など）を呼ぶ＝キーボード・マウスと同じ経路</summary>
    Public Sub subRaise(ByVal obj As Object, ByVal strMethod As String, ByVal e As EventArgs)
        ' The method is looked up by the exact runtime type of e, so a MouseEventArgs selects the
        ' MouseEventArgs overload; if no such overload exists GetMethod returns Nothing and the
        ' call throws, and the 30 ms wait lets follow-up messages run.
        obj.GetType.GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType}, Nothing).Invoke(obj, New Object() {e})
        subWait(30)
    End Sub

    ''' <summary>キーを押す（シートは編集用の TextBox へ）</summary>
    Public Sub subKey(ByVal ctl As Control, ByVal ParamArray keys() As Keys)
        ' Keys go to the sheet's first TextBox child, its editor; First throws if the sheet has
        ' none.
        If TypeOf ctl Is GrapeCity.Win.ElTabelle.MultiRowSheet Then ctl = ctl.Controls.OfType(Of TextBox).First
        For Each k As Keys In keys
            subRaise(ctl, "OnKeyDown", New KeyEventArgs(k))
        Next
    End Sub

    ''' <summary>文字を打つ（キーボードと同じく WM_CHAR を入力中のセルへ）</summary>
    Public Sub subType(ByVal mrs As GrapeCity.Win.ElTabelle.MultiRowSheet, ByVal strText As String)
        Dim ed As TextBox = mrs.Controls.OfType(Of TextBox).First
        For Each ch As Char In strText
            ' Sends WM_CHAR (&H102) with the character code through the editor's own WndProc, so
            ' the cell's input limits apply as they do for real typing.
            GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ed, New Object() {Message.Create(ed.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)})
        Next
    End Sub

    ''' <summary>シートの入力中のセルに書いて Enter（Nothing はそのまま Enter）</summary>
    Public Sub subInput(ByVal mrs As GrapeCity.Win.ElTabelle.MultiRowSheet, ByVal ParamArray strText() As String)
        For Each str As String In strText
            ' Nothing skips writing but still presses Enter, leaving the cell's current value.
            If str IsNot Nothing Then mrs.ActiveCell.Text = str
            subKey(mrs, Keys.Enter)
        Next
    End Sub

    ''' <summary>1行入力：商品コード・数量・原単価・売単価</summary>
    Public Sub subLine(ByVal mrs As GrapeCity.Win.ElTabelle.MultiRowSheet, ByVal strJAN As String, ByVal strKOSU As String)
        ' The two Nothings accept the price cells as they were filled in.
        subInput(mrs, strJAN, strKOSU, Nothing, Nothing)
    End Sub

    ''' <summary>新規伝票（伝票番号 Enter で採番、上段1行・下段2行）を F12 で登録する</summary>
    Public Sub subNewSlip(ByVal frm As frmMT0404)
        ' Enter on the empty number assigns one; the upper line has quantity 1 and the lower lines
        ' have quantities 2 and 1, and Yes is queued before F12 for the confirmation.
        subKey(frm.txtDenp, Keys.Enter)
        subLine(frm.mrs1Line, "4900000000011", "1")
        subLine(frm.mrsMEISAI, "4900000000028", "2")
        subLine(frm.mrsMEISAI, "4900000000035", "1")
        subAnswer(fncResult(DialogResult.Yes))
        subKey(frm, Keys.F12)
    End Sub

    ''' <summary>
    ''' Searches depth-first in Controls order and returns the first control of type T whose Text
    ''' matches (any text when strText is Nothing), or Nothing if none matches.
    ''' </summary>
    Public Function fncFind(Of T As Control)(ByVal ctl As Control, Optional ByVal strText As String = Nothing) As T
        For Each c As Control In ctl.Controls
            If TypeOf c Is T AndAlso (strText Is Nothing OrElse c.Text = strText) Then Return CType(c, T)
            Dim f As T = fncFind(Of T)(c, strText)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>一覧でコードの行（Nothing は先頭行）を選んでダブルクリック（strFind は検索欄へ）</summary>
    Public Function fncPick(ByVal strCD As String, Optional ByVal strFind As String = Nothing) As Action(Of Form)
        Return Sub(f)
                   If strFind IsNot Nothing Then fncFind(Of TextBox)(f).Text = strFind
                   Dim lvw As ListView = fncFind(Of ListView)(f)
                   For Each itm As ListViewItem In lvw.Items
                       ' Every item's selection is set, so a code pick selects only matching items
                       ' and none if the code is absent.
                       itm.Selected = If(strCD Is Nothing, itm.Index = 0, itm.Text.Trim = strCD)
                   Next
                   subRaise(lvw, "OnDoubleClick", EventArgs.Empty)
               End Sub
    End Function

    ''' <summary>パスワード画面に入力してＯＫ</summary>
    Public Function fncPassWord(ByVal strPass As String) As Action(Of Form)
        Return Sub(f)
                   fncFind(Of TextBox)(f).Text = strPass
                   fncFind(Of Button)(f, "ＯＫ").PerformClick()
               End Sub
    End Function

    Public Function fncDB(ByVal strSQL As String) As String
        Dim dtb As DataTable = fncSelect(strSQL)
        ' Rows are joined with ';' and columns with ','; an empty result gives an empty string.
        Return String.Join(";", dtb.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(o) o.ToString))))
    End Function

    ''' <summary>次に開くモーダル画面へ、順に応答する</summary>
    Public Sub subAnswer(ByVal ParamArray acts() As Action(Of Form))
        For Each act As Action(Of Form) In acts
            mqueAnswer.Enqueue(act)
        Next
    End Sub

    Public Function fncResult(ByVal res As DialogResult) As Action(Of Form)
        ' Setting DialogResult on a modal form closes it with that result.
        Return Sub(f) f.DialogResult = res
    End Function

    Private Sub mtimAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mtimAnswer.Tick
        mlstAnswered.RemoveAll(Function(f) Not f.Visible)
        ' 後から開いた（一番上の）応答前のモーダル画面へ
        Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not mlstAnswered.Contains(f))
        If frm Is Nothing Then mdtm待ち = Now : Exit Sub
        ' If the dialog type has a private msgbox_text field, its value is recorded as the
        ' message; otherwise the caption is.
        Dim fld As FieldInfo = frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim strMsg As String = If(fld Is Nothing, frm.Text, CStr(fld.GetValue(frm)))
        ' With no answer queued the dialog stays open until 3 s have passed, then it is cancelled
        ' and recorded with the （応答なし） prefix that FormTest.Dispose rejects.
        If mqueAnswer.Count = 0 Then
            ' 応答の用意が無い画面は 3 秒で閉じる（テストを止めない）
            If Now < mdtm待ち.AddSeconds(3) Then Exit Sub
            strMsg = "（応答なし）" & strMsg
            mqueAnswer.Enqueue(fncResult(DialogResult.Cancel))
        End If
        glstMsg.Add(strMsg)
        ' The form is marked answered before its action runs, so a later tick skips it even if it
        ' stays visible for a moment.
        mlstAnswered.Add(frm)
        mqueAnswer.Dequeue()(frm)
    End Sub
End Module

''' <summary>frmMT0404 を使うテストの共通：終わりに画面を閉じ、応答を用意しなかったモーダル画面があれば失敗</summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected mfrm As frmMT0404

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is closed first so that a failing assertion does not leave it open; then any
        ' dialog cancelled for lack of a prepared answer fails the test.
        If mfrm IsNot Nothing AndAlso Not mfrm.IsDisposed Then mfrm.Dispose()
        Assert.DoesNotContain(glstMsg, Function(str) str.StartsWith("（応答なし）"))
    End Sub
End Class
