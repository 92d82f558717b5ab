' GrapeCity.Win.ElTabelle（グリッド部品）の代わりに置く簡易版（スタンドイン）です。
'
' テストからの操作（キーボード・マウスと同じ経路）
'  ・キー1つ : シートの子の編集用 TextBox（Controls の中の TextBox）の Protected OnKeyDown をリフレクションで呼ぶ。
'      Dim ed As Control = sheet.Controls.OfType(Of TextBox).First
'      ed.GetType.GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ed, {New KeyEventArgs(Keys.Enter)})
'    シートの KeyDown（フォームのハンドラ）→ 未処理ならシートの動作（Shortcuts・矢印・チェックセルの Space）の順で、
'    キーボードと同じ。フォームの KeyPreview（frmMT0404_KeyDown）はこの経路では通らない。
'    文字の入力は ActiveCell.Text に書く（入力中の文字になる）。
'    本物のキー入力は xdotool（xdotool windowfocus でフォームの窓にフォーカスを与えてから type / key）で通ることを確認済み。
'    SendKeys.SendWait は Mono + Xvfb（ウィンドウマネージャなし）では、フォームの窓がアクティブな時だけ届き、それでも
'    {ENTER}・矢印・F キーなどの KeyDown だけで文字（KeyPress）は入らない。また Mono + Xvfb ではモーダル画面を閉じた後
'    どのコントロールにもフォーカスが無くなる（シートに限らない）ため、キーで続ける時は Focus() を呼び直す。
'  ・マウス : シートの Protected OnMouseDown(New MouseEventArgs(MouseButtons.Left, 回数, x, y, 0)) をリフレクションで呼ぶ。
'    x, y はシートの座標：x = RowHeaders.GetColumnWidth(0) + 左にあるセルの ColumnHeaders(列, 行).Size.Width の合計、
'    y = 2 × H（列ヘッダ2段、H = ColumnHeaders(0, 0).Size.Height）+（MRow × 2 + 段）× 行の高さ（22 × H / 20）。
'    幅・高さはフォームの自動スケールで拡大される（上の値はその後の値）。回数 2 でダブルクリック（DoubleClick）。
Imports System.ComponentModel

Namespace GrapeCity.Win.ElTabelle

    ''' <summary>
    ''' 2段の行（MRow）を持つグリッド。アクティブセルには編集用 TextBox が重なり、入力中の文字は ActiveCell.Text。
    ''' セル移動の前に LeaveCell（e.Cancel で移動取消）、移動後に EnterEdit。両ハンドラの中で ActiveCellKey などを
    ''' 設定すると、イベントなしでそのセルへ直接移り、予定の移動に代わる。
    ''' </summary>
    Public Class MultiRowSheet
        Inherits UserControl
        Implements ISupportInitialize

        Private Shared ReadOnly C_EDIT_BACK As Color = Color.FromArgb(255, 255, 208)    ' 入力中のセルの色

        Public Event LeaveCell(ByVal sender As Object, ByVal e As MLeaveCellEventArgs)
        Public Event EnterEdit(ByVal sender As Object, ByVal e As MEnterEditEventArgs)
        Public Event CellNotify(ByVal sender As Object, ByVal e As MCellNotifyEventArgs)
        Public Event MRowInserted(ByVal sender As Object, ByVal e As MRowInsertedEventArgs)

        Public AlternateMRowColor As Boolean
        Public MRowColorPattern() As Color = {Color.White}
        Public KeepHighlighted As Boolean
        Public HighlightEditText As Boolean = True
        Public ExitOnArrows As Boolean = True
        Public AllowUserToAddMRows As Boolean
        Public ReadOnly Shortcuts As New ShortcutCollection
        Public ReadOnly RowFooters As New RowFooterCollection
        Public ReadOnly RowHeaders As RowHeaderCollection
        Public ReadOnly ColumnHeaders As ColumnHeaderCollection

        Friend ReadOnly Rows As New List(Of MRow)
        Private mData As TemplateData
        Private mTemplate As New Template("")
        Private mActive As Cell                 ' アクティブセル
        Private mstrEnterText As String = ""    ' セルに入った時の文字（SheetCellCancel 用）
        Private mblnInEvent As Boolean          ' LeaveCell / EnterEdit の処理中
        Private mblnMoved As Boolean            ' 処理中に移動した
        Private mblnMouse As Boolean            ' マウスでフォーカスを受ける途中
        Private mintTop As Integer              ' 表示先頭の行
        Private mClickCell As Cell
        Private mintClickTick As Integer
        Private menmEditType As EditType = EditType.OverwriteCell
        Private menmScrollBars As System.Windows.Forms.ScrollBars
        Private ReadOnly mEditor As New SheetEditor(Me)
        Private ReadOnly mVScroll As New VScrollBar With {.Dock = DockStyle.Right, .Visible = False, .TabStop = False}

        Public Sub New()
            RowHeaders = New RowHeaderCollection(Me)
            ColumnHeaders = New ColumnHeaderCollection(Me)
            DoubleBuffered = True
            BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            BackColor = Color.White
            SetStyle(ControlStyles.StandardDoubleClick, False)
            Controls.Add(mEditor)
            Controls.Add(mVScroll)
            AddHandler mVScroll.Scroll, Sub()
                                            mintTop = mVScroll.Value
                                            PlaceEditor()
                                            Invalidate()
                                        End Sub
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#Region "プロパティ"
        Public Property Data As TemplateData
            Get
                Return mData
            End Get
            Set(ByVal value As TemplateData)
                mData = value
                mTemplate = New Template(value.Text)
                For Each t As TemplateCell In mTemplate.List
                    t.Sheet = Me
                Next
                mActive = Nothing
                Rows.Clear()
                UpdateScroll()
            End Set
        End Property

        ''' <summary>レイアウト。別のシートのテンプレートを設定すると、同じキーのセルの設定（入力可否・文字・書式）だけを受け取る</summary>
        Public Property Template As Template
            Get
                Return mTemplate
            End Get
            Set(ByVal value As Template)
                If value IsNot mTemplate Then
                    For Each t As TemplateCell In value.List
                        Dim m As TemplateCell = mTemplate.List.Find(Function(x) x.Key <> "" AndAlso x.Key = t.Key)
                        If m IsNot Nothing Then
                            m.CanActivate = t.CanActivate
                            m.Text = t.Text
                            m.Editor = t.Editor
                        End If
                    Next
                End If
                If mActive IsNot Nothing Then LoadEditor()
                Invalidate()
            End Set
        End Property

        ''' <summary>行数。増やすと空行を足し、減らすと末尾の行を消す</summary>
        Public Property MaxMRows As Integer
            Get
                Return Rows.Count
            End Get
            Set(ByVal value As Integer)
                Do While Rows.Count < value
                    Rows.Add(New MRow(Me, mTemplate))
                Loop
                If Rows.Count > value Then
                    If ActiveMRowIndex >= value Then mActive = Nothing
                    Rows.RemoveRange(value, Rows.Count - value)
                End If
                UpdateScroll()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal strKey As String) As Cell
            Get
                Return Rows(intMRow).Cells.Find(Function(c) c.T.Key = strKey)
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Cell
            Get
                Return mActive
            End Get
        End Property

        Public ReadOnly Property ActiveMRowIndex As Integer
            Get
                Return If(mActive Is Nothing, -1, Rows.IndexOf(mActive.Owner))
            End Get
        End Property

        ''' <summary>アクティブセルのキー。設定するとそのセル（入力可のもの）へ移る</summary>
        Public Property ActiveCellKey As String
            Get
                Return If(mActive Is Nothing, "", mActive.T.Key)
            End Get
            Set(ByVal value As String)
                If Rows.Count = 0 Then Exit Property
                Dim r As Integer = Math.Max(ActiveMRowIndex, 0)
                TryMove(Function() Rows(r).Cells.Find(Function(c) c.T.Key = value AndAlso c.CanActivate), MoveStatus.Move)
            End Set
        End Property

        Public Property ActivePosition As MPosition
            Get
                Return If(mActive Is Nothing, Nothing, New MPosition(ActiveMRowIndex, mActive.T.Col, mActive.T.Row))
            End Get
            Set(ByVal value As MPosition)
                TryMove(Function() If(value.MRow >= Rows.Count, Nothing,
                        Rows(value.MRow).Cells.Find(Function(c) c.T.Col = value.Column AndAlso c.T.Row = value.Row AndAlso c.CanActivate)),
                        MoveStatus.Move)
            End Set
        End Property

        ''' <summary>OverwriteCell で入力可、それ以外は入力不可</summary>
        Public Property EditType As EditType
            Get
                Return menmEditType
            End Get
            Set(ByVal value As EditType)
                menmEditType = value
                If mActive IsNot Nothing Then LoadEditor()
            End Set
        End Property

        Public Property ScrollBars As System.Windows.Forms.ScrollBars
            Get
                Return menmScrollBars
            End Get
            Set(ByVal value As System.Windows.Forms.ScrollBars)
                menmScrollBars = value
                ' Only the Vertical flag has an effect in this stub, so Horizontal or Both adds no
                ' horizontal bar, whereas the library grid can also scroll a wide layout sideways.
                mVScroll.Visible = (value And System.Windows.Forms.ScrollBars.Vertical) <> 0
            End Set
        End Property

        Friend Property EditorText As String
            Get
                Return mEditor.Text
            End Get
            Set(ByVal value As String)
                mEditor.Text = value
                mEditor.SelectionStart = value.Length
            End Set
        End Property
#End Region

#Region "操作"
        ''' <summary>全行のセルを空（テンプレートの初期値）に、行ヘッダを行番号に戻す。行数はそのまま</summary>
        Public Sub Clear()
            For Each r As MRow In Rows
                For Each c As Cell In r.Cells
                    c.Reset()
                Next
                r.Caption = Nothing
            Next
            If mActive IsNot Nothing Then LoadEditor()
            Invalidate()
        End Sub

        Public Sub KeyAction(ByVal enmAction As MKeyAction)
            Select Case enmAction
                Case MKeyAction.Enter
                    TryMove(Function() NextCell(1), MoveStatus.Cancel)
                Case MKeyAction.MoveToLeftCell
                    TryMove(Function() NextCell(-1), MoveStatus.Move)
                Case MKeyAction.CellTopLeft
                    ' 行の左上（先頭）のセル
                    TryMove(Function() If(mActive Is Nothing OrElse Not mActive.Owner.Cells(0).CanActivate, Nothing, mActive.Owner.Cells(0)), MoveStatus.Move)
                Case MKeyAction.CellRight
                    TryMove(AddressOf RightCell, MoveStatus.Move)
                Case MKeyAction.SheetCellCancel
                    If mActive IsNot Nothing Then mEditor.Text = mstrEnterText
                Case MKeyAction.InsertMRows
                    ' アクティブ行（なければ先頭）に空行を入れ、行数を保つため最終行を消す
                    If Rows.Count = 0 Then Exit Sub
                    Dim r As Integer = Math.Max(ActiveMRowIndex, 0)
                    If mActive IsNot Nothing Then mActive.Commit(mEditor.Text)
                    mActive = Nothing
                    Rows.Insert(r, New MRow(Me, mTemplate))
                    Rows.RemoveAt(Rows.Count - 1)
                    RaiseEvent MRowInserted(Me, New MRowInsertedEventArgs(r))
                    TryMove(Function() FirstCell(r), MoveStatus.Move)
                    UpdateScroll()
            End Select
        End Sub

        ' キー移動で入るセル：入力可でチェック以外（チェックはマウスで入る）
        Private Shared Function Enterable(ByVal c As Cell) As Boolean
            Return c.CanActivate AndAlso c.T.Kind <> "C"
        End Function

        Private Function FirstCell(ByVal r As Integer) As Cell
            Return If(r < Rows.Count, Rows(r).Cells.Find(AddressOf Enterable), Nothing)
        End Function

        ' アクティブセルから intStep（1:次 -1:前）方向の入力可能セル。1段目の左から右、2段目、次の行の順
        Private Function NextCell(ByVal intStep As Integer) As Cell
            If mActive Is Nothing Then Return Nothing
            Dim n As Integer = mTemplate.List.Count
            Dim p As Integer = ActiveMRowIndex * n + mActive.Owner.Cells.IndexOf(mActive) + intStep
            Do While p >= 0 AndAlso p < Rows.Count * n
                If Enterable(Rows(p \ n).Cells(p Mod n)) Then Return Rows(p \ n).Cells(p Mod n)
                p += intStep
            Loop
            Return Nothing
        End Function

        ' すぐ右のセル（入力可の時だけ）
        Private Function RightCell() As Cell
            If mActive Is Nothing Then Return Nothing
            Dim t As TemplateCell = mActive.T
            Dim c As Cell = mActive.Owner.Cells.Find(Function(x) x.T.Row = t.Row AndAlso x.T.X = t.X + t.Width)
            Return If(c IsNot Nothing AndAlso c.CanActivate, c, Nothing)
        End Function

        ' 上下の行の同じセル（入れなければその行の最初の入力可能セル）
        Private Function RowCell(ByVal intStep As Integer) As Cell
            If mActive Is Nothing Then Return Nothing
            Dim r As Integer = ActiveMRowIndex + intStep
            If r < 0 OrElse r >= Rows.Count Then Return Nothing
            Dim c As Cell = Rows(r).Cells(mActive.Owner.Cells.IndexOf(mActive))
            Return If(Enterable(c), c, FirstCell(r))
        End Function

        ''' <summary>
        ''' 移動：LeaveCell → 取消でなければ移動先へ → EnterEdit。移動先は LeaveCell の後で決める（ハンドラが行数や入力可否を
        ''' 変えるため）。Enter（Cancel）は移動先がなくても LeaveCell を出す。LeaveCell / EnterEdit の処理中は直接移る。
        ''' </summary>
        Private Sub TryMove(ByVal fncTarget As Func(Of Cell), ByVal enmStatus As MoveStatus)
            Dim target As Cell = fncTarget()
            If mblnInEvent Then
                If target IsNot Nothing Then SetActive(target) : mblnMoved = True
                Exit Sub
            End If
            If enmStatus <> MoveStatus.Cancel AndAlso (target Is Nothing OrElse target Is mActive) Then Exit Sub
            mblnMoved = False
            If mActive IsNot Nothing Then
                Dim e As New MLeaveCellEventArgs(enmStatus)
                mblnInEvent = True
                Try
                    RaiseEvent LeaveCell(Me, e)
                Finally
                    mblnInEvent = False
                End Try
                If e.Cancel Then Exit Sub
                If Not mblnMoved Then target = fncTarget()
            End If
            If Not mblnMoved Then
                If target Is Nothing Then Exit Sub
                SetActive(target)
            End If
            mblnInEvent = True
            Try
                RaiseEvent EnterEdit(Me, New MEnterEditEventArgs)
            Finally
                mblnInEvent = False
            End Try
        End Sub

        ' アクティブセルを替える（前のセルへ入力中の文字を確定する）。同じセルなら何もしない
        Private Sub SetActive(ByVal c As Cell)
            If c Is mActive Then Exit Sub
            If mActive IsNot Nothing Then mActive.Commit(mEditor.Text)
            mActive = c
            Dim r As Integer = ActiveMRowIndex
            If r < mintTop Then mintTop = r
            If r >= mintTop + VisibleMRows() Then mintTop = r - VisibleMRows() + 1
            LoadEditor()
            UpdateScroll()
        End Sub

        Private Sub LoadEditor()
            mstrEnterText = mActive.T.FormatValue(mActive.Value, True)
            mEditor.Text = mstrEnterText
            mEditor.ReadOnly = menmEditType <> EditType.OverwriteCell OrElse mActive.T.Kind = "C"
            mEditor.TextAlign = If(mActive.T.Kind = "N", HorizontalAlignment.Right, HorizontalAlignment.Left)
            If HighlightEditText Then mEditor.SelectAll() Else mEditor.SelectionStart = mEditor.TextLength
            PlaceEditor()
        End Sub

        Friend Sub CellChanged(ByVal c As Cell)
            If c Is mActive Then LoadEditor()
            Invalidate()
        End Sub
#End Region

#Region "キー・マウス・フォーカス"
        ' 編集用 TextBox のキー：シートの KeyDown（フォーム）→ 未処理ならシートの動作
        Friend Sub EditorKeyDown(ByVal e As KeyEventArgs)
            OnKeyDown(e)
            If Not e.Handled Then e.Handled = DoKey(e.KeyData)
            If e.Handled Then e.SuppressKeyPress = True
        End Sub

        Private Function DoKey(ByVal k As Keys) As Boolean
            Dim acts() As Integer = Nothing
            If Shortcuts.Map.TryGetValue(k, acts) Then
                For Each a As Integer In acts
                    If a <> -1 Then KeyAction(CType(a, MKeyAction))
                Next
                Return True
            End If
            If mActive Is Nothing Then Return False
            Select Case k
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    If Not ExitOnArrows Then Return False
                    If k = Keys.Left Then TryMove(Function() NextCell(-1), MoveStatus.Move)
                    If k = Keys.Right Then TryMove(Function() NextCell(1), MoveStatus.Move)
                    If k = Keys.Up Then TryMove(Function() RowCell(-1), MoveStatus.Move)
                    If k = Keys.Down Then TryMove(Function() RowCell(1), MoveStatus.Move)
                Case Keys.Space
                    If mActive.T.Kind <> "C" Then Return False
                    RaiseEvent CellNotify(Me, New MCellNotifyEventArgs)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Friend Sub EditorMouseDown(ByVal e As MouseEventArgs)
            OnMouseDown(e)
        End Sub

        ''' <summary>クリックしたセルへ移る。チェックセルは CellNotify を出すだけ（値はフォームが替える）</summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim c As Cell = HitTest(e.X, e.Y)
            Dim blnDouble As Boolean = e.Clicks > 1 OrElse (c IsNot Nothing AndAlso c Is mClickCell AndAlso
                                       Environment.TickCount - mintClickTick <= SystemInformation.DoubleClickTime)
            mClickCell = If(blnDouble, Nothing, c)
            mintClickTick = Environment.TickCount
            MyBase.OnMouseDown(e)
            If Not ContainsFocus Then
                mblnMouse = True
                Focus()
                mblnMouse = False
            End If
            If c IsNot Nothing AndAlso e.Button = MouseButtons.Left AndAlso c.CanActivate Then
                TryMove(Function() c, MoveStatus.Move)
                If mActive Is c AndAlso c.T.Kind = "C" Then RaiseEvent CellNotify(Me, New MCellNotifyEventArgs)
            End If
            If mActive IsNot Nothing Then mEditor.Focus()
            If blnDouble Then OnDoubleClick(EventArgs.Empty)
        End Sub

        ' フォーカスを受けた時、アクティブセルがなければ先頭行の最初の入力可能セルへ（マウスの時はクリックしたセルへ）、
        ' フォーカスは編集用 TextBox へ。Mono では Focus() でシート自身が受けると Enter が出ないため GotFocus でも行う
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            EnterSheet()
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            EnterSheet()
        End Sub

        ''' <summary>
        ''' フォーカスは編集用 TextBox へ直接移す（Mono ではシート自身が Focus を受けるとフォームの ActiveControl が
        ''' 替わらず、次に TextBox へ移る時に前のコントロールの Validated がもう一度出るため）
        ''' </summary>
        Public Shadows Function Focus() As Boolean
            EnterSheet()
            If mActive Is Nothing Then MyBase.Focus()
            Return ContainsFocus
        End Function

        Private Sub EnterSheet()
            If mActive Is Nothing AndAlso Not mblnMouse AndAlso Control.MouseButtons = MouseButtons.None Then
                TryMove(Function() FirstCell(0), MoveStatus.Move)
            End If
            If mActive IsNot Nothing AndAlso Not mEditor.Focused Then mEditor.Focus()
            mEditor.BackColor = C_EDIT_BACK
            Invalidate()
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            MyBase.OnLeave(e)
            If Not KeepHighlighted Then mEditor.BackColor = SystemColors.Window
            Invalidate()
        End Sub
#End Region

#Region "表示"
        Private Function VisibleMRows() As Integer
            Return Math.Max(1, (ClientSize.Height - 2 * mTemplate.HeadH) \ (2 * mTemplate.RowH))
        End Function

        Private Function CellRect(ByVal r As Integer, ByVal t As TemplateCell) As Rectangle
            Return New Rectangle(mTemplate.RowHeaderWidth + t.X, 2 * mTemplate.HeadH + ((r - mintTop) * 2 + t.Row) * mTemplate.RowH, t.Width, mTemplate.RowH)
        End Function

        Private Function HitTest(ByVal x As Integer, ByVal y As Integer) As Cell
            If x < mTemplate.RowHeaderWidth OrElse y < 2 * mTemplate.HeadH Then Return Nothing
            Dim r As Integer = mintTop + (y - 2 * mTemplate.HeadH) \ (2 * mTemplate.RowH)
            Dim intRow As Integer = ((y - 2 * mTemplate.HeadH) \ mTemplate.RowH) Mod 2
            If r >= Rows.Count Then Return Nothing
            x -= mTemplate.RowHeaderWidth
            Return Rows(r).Cells.Find(Function(c) c.T.Row = intRow AndAlso c.T.X <= x AndAlso x < c.T.X + c.T.Width)
        End Function

        Private Sub UpdateScroll()
            Dim intVis As Integer = VisibleMRows()
            mintTop = Math.Max(0, Math.Min(mintTop, Rows.Count - intVis))
            mVScroll.Maximum = Math.Max(0, Rows.Count - 1)
            mVScroll.LargeChange = intVis
            mVScroll.Value = mintTop
            PlaceEditor()
            Invalidate()
        End Sub

        ' 編集用 TextBox をアクティブセルに重ねる（チェックセルでは見えない大きさにしてフォーカスだけ持つ）
        Private Sub PlaceEditor()
            mEditor.Visible = mActive IsNot Nothing
            If mActive Is Nothing Then Exit Sub
            Dim rc As Rectangle = CellRect(ActiveMRowIndex, mActive.T)
            If mActive.T.Kind = "C" Then rc.Size = New Size(1, 1)
            rc.Inflate(-3, -3)
            mEditor.Bounds = New Rectangle(rc.X, rc.Y + 1, Math.Max(rc.Width, 1), Math.Max(rc.Height, 1))
        End Sub

        ' フォームの自動スケールに合わせて列幅・高さも拡大する
        Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As BoundsSpecified)
            MyBase.ScaleControl(factor, specified)
            ' Mono は位置と大きさで2回呼ぶため、大きさの時だけ
            If (specified And BoundsSpecified.Width) <> 0 Then mTemplate.Scale(factor)
            UpdateScroll()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScroll()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim intRH As Integer = mTemplate.RowHeaderWidth
            DrawBox(g, New Rectangle(0, 0, intRH, 2 * mTemplate.HeadH), SystemColors.Control, "", 0)
            For Each t As TemplateCell In mTemplate.List
                DrawBox(g, New Rectangle(intRH + t.X, t.Row * mTemplate.HeadH, t.Width, mTemplate.HeadH), SystemColors.Control, t.Caption, TextFormatFlags.HorizontalCenter)
            Next
            g.SetClip(New Rectangle(0, 2 * mTemplate.HeadH, ClientSize.Width, ClientSize.Height))
            For r As Integer = mintTop To Math.Min(Rows.Count - 1, mintTop + VisibleMRows())
                Dim colBack As Color = MRowColorPattern(If(AlternateMRowColor, r Mod MRowColorPattern.Length, 0))
                DrawBox(g, New Rectangle(0, CellRect(r, mTemplate.List(0)).Y, intRH, 2 * mTemplate.RowH), SystemColors.Control, If(Rows(r).Caption, (r + 1).ToString), TextFormatFlags.HorizontalCenter)
                For Each c As Cell In Rows(r).Cells
                    Dim rc As Rectangle = CellRect(r, c.T)
                    If c.T.Kind = "C" Then
                        DrawBox(g, rc, colBack, "", 0)
                        ControlPaint.DrawCheckBox(g, rc.X + (rc.Width - 14) \ 2, rc.Y + 4, 14, 14, If(CInt(c.Value) = 1, ButtonState.Checked, ButtonState.Normal))
                    Else
                        DrawBox(g, rc, colBack, c.T.FormatValue(c.Value, False), If(c.T.Kind = "N", TextFormatFlags.Right, TextFormatFlags.Left))
                    End If
                Next
            Next
            If mActive IsNot Nothing AndAlso (ContainsFocus OrElse KeepHighlighted) Then
                Using pen As New Pen(Color.RoyalBlue, 2)
                    Dim rc As Rectangle = CellRect(ActiveMRowIndex, mActive.T)
                    g.DrawRectangle(pen, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                End Using
            End If
        End Sub

        Private Sub DrawBox(ByVal g As Graphics, ByVal rc As Rectangle, ByVal colBack As Color, ByVal str As String, ByVal flg As TextFormatFlags)
            Using b As New SolidBrush(colBack)
                g.FillRectangle(b, rc)
            End Using
            g.DrawRectangle(Pens.Silver, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
            TextRenderer.DrawText(g, str, Font, Rectangle.Inflate(rc, -3, 0), ForeColor,
                                  flg Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
        End Sub
#End Region

    End Class

    ''' <summary>アクティブセルに重ねる編集用 TextBox。キーとマウスをシートへ渡す</summary>
    Friend Class SheetEditor
        Inherits TextBox
        Private ReadOnly mSheet As MultiRowSheet

        Friend Sub New(ByVal sheet As MultiRowSheet)
            mSheet = sheet
            BorderStyle = System.Windows.Forms.BorderStyle.None
            AutoSize = False
            Visible = False
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Enter, Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            mSheet.EditorKeyDown(e)
            If Not e.Handled Then MyBase.OnKeyDown(e)
        End Sub

        ' 数値セルは数値の書き始めになる文字だけ（符号は先頭、小数点は1つ、整数部はセルの桁数まで。桁区切りは数えない）
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If mSheet.ActiveCell IsNot Nothing AndAlso mSheet.ActiveCell.T.Kind = "N" AndAlso Not Char.IsControl(e.KeyChar) AndAlso
               Not System.Text.RegularExpressions.Regex.IsMatch(Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar).Replace(",", ""), "^-?\d{0," & mSheet.ActiveCell.T.Digits & "}(\.\d*)?$") Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            mSheet.EditorMouseDown(New MouseEventArgs(e.Button, e.Clicks, e.X + Left, e.Y + Top, e.Delta))
        End Sub
    End Class

End Namespace
