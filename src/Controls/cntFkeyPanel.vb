Namespace Global.cntFkeyPanel

    ''' <summary>
    ''' ファンクションキー表示部（メッセージ行＋ボタン12個、キー番号 1～24）
    ''' ボタン12個に キー 1～12 又は（Shift中）キー 13～24 を表示する
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        ''' <summary>
        ''' Raised with the key number 1–24, and only for keys enabled in mcntFPintF_FUNC.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)
        ''' <summary>
        ''' True on mouse press and False after release. intI already includes the +12 shift while
        ''' keys 13–24 are shown.
        ''' </summary>
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        ''' <summary>
        ''' Index 0 is never shown; keys use indexes 1–24, so each index equals its key number.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean       'キー有効
        Public mcntFPstrL_NAME(24) As String        'キー名（F1 など）
        Public mcntFPstrB_NAME(24) As String        'ボタン名（終了 など）
        Public mcntFPcolBColor(24) As Color         '背景色
        Public mcntFPcolFColor(24) As Color         '文字色
        ''' <summary>
        ''' Shown only after cntsubFP_Disp(5) is called.
        ''' </summary>
        Public mcntFPstrMsg As String = ""          'メッセージ行

        Private mlblMsg As New Label
        ''' <summary>
        ''' Button i always carries Tag i+1 (1–12); keys 13–24 are reached through mintDispNo.
        ''' </summary>
        Private mbtnKey(11) As cntFkeyButton
        Private mintDispNo As Integer = 1           '表示中（1: キー 1～12、2: キー 13～24）

        Public Sub New()
            Dim i As Integer

            Me.TabStop = False
            With mlblMsg
                .BorderStyle = BorderStyle.Fixed3D
                .TextAlign = ContentAlignment.MiddleLeft
                .Font = New Font(Me.Font.FontFamily, 11)
            End With

            For i = 0 To 11
                mbtnKey(i) = New cntFkeyButton
                With mbtnKey(i)
                    .Tag = i + 1
                    .TabStop = False
                    .Font = New Font(Me.Font.FontFamily, 10)
                    ' Buttons start disabled until cntsubFP_Disp enables the keys that are
                    ' switched on.
                    .Enabled = False
                    AddHandler .Click, AddressOf btnKey_Click
                    AddHandler .FkeyMouse, AddressOf btnKey_FkeyMouse
                End With
            Next i
            Me.Controls.Add(mlblMsg)
            Me.Controls.AddRange(mbtnKey)
            ' Called after the controls are added, so the blank initial display is applied to
            ' them.
            mcntFP_Init()
        End Sub

        ''' <summary>全キー無効、名前・メッセージを消す</summary>
        Public Sub mcntFP_Init()
            Dim i As Integer

            For i = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next i
            mcntFPstrMsg = ""
            ' Resets the view to keys 1–12 and clears the message line.
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
        End Sub

        ''' <summary>表示（1: キー 1～12、2: キー 13～24、5: メッセージ行）</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim i As Integer
            Dim intKey As Integer

            Select Case intMode
                Case 1, 2
                    ' Remembered so that key presses and mouse clicks can map buttons 1–12 to keys
                    ' 13–24.
                    mintDispNo = intMode
                    For i = 0 To 11
                        ' Example: in mode 2, button index 0 is key 13 and button index 11 is key
                        ' 24.
                        intKey = (intMode - 1) * 12 + i + 1
                        With mbtnKey(i)
                            ' The key label and the button name go on two lines.
                            .Text = mcntFPstrL_NAME(intKey) & vbCrLf & mcntFPstrB_NAME(intKey)
                            If mcntFPintF_FUNC(intKey) Then
                                .BackColor = mcntFPcolBColor(intKey)
                                .ForeColor = mcntFPcolFColor(intKey)
                                .Enabled = True
                            Else
                                '無効キーは灰色
                                .BackColor = SystemColors.Control
                                .ForeColor = SystemColors.GrayText
                                .Enabled = False
                            End If
                        End With
                    Next i
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
            End Select
        End Sub

        ''' <summary>キー押下（キー 13～24 表示中は 1～12 を +12）、有効キーだけ cntFkey_Down</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' Callers pass a key number from 1 to 24. While keys 13–24 are shown, 1–12 are shifted
            ' (e.g. 3 becomes 15); numbers above 12 are not shifted.
            If mintDispNo = 2 AndAlso intKey <= 12 Then intKey += 12
            ' Out-of-range numbers are ignored, which also keeps the array index valid.
            If intKey < 1 OrElse 24 < intKey Then Exit Sub
            If mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub

        ''' <summary>キーのボタンにフォーカス（Enterで押せる）</summary>
        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
            ' Mod 12 maps a key in either set to its button, e.g. 5 and 17 both go to button index
            ' 4.
            mbtnKey((intKey - 1) Mod 12).Focus()
        End Sub

        Private Sub btnKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Mouse messages never reach the base button, so this handler runs only when the
            ' button is activated another way, such as from the keyboard while it has focus. Tag
            ' is 1–12, and cntFkey_Down_Chk applies the shift.
            cntFkey_Down_Chk(CInt(CType(sender, Control).Tag))
        End Sub

        ''' <summary>
        ''' マウス押下で cntFkey_Mouse(True)（入力中の項目を離れる前）。離した時にボタンへフォーカスを移し
        ''' （入力中の項目のチェック）、移れたら cntFkey_Down、最後に cntFkey_Mouse(False)
        ''' </summary>
        Private Sub btnKey_FkeyMouse(ByVal sender As Object, ByVal blnDown As Boolean)
            Dim btnKey As Control = CType(sender, Control)
            Dim intKey As Integer = CInt(btnKey.Tag)
            Dim ctlPrev As Control

            ' This shift is only for the cntFkey_Mouse argument; cntFkey_Down_Chk below receives
            ' the raw Tag and shifts it itself.
            If mintDispNo = 2 Then intKey += 12
            If blnDown Then
                ' Focus has not moved yet, because cntFkeyButton does not pass the press on to the
                ' button.
                RaiseEvent cntFkey_Mouse(True, intKey)
                Exit Sub
            End If

            ' The key acts only if the pointer is still over the button on release, so dragging
            ' off the button cancels the press.
            If btnKey.ClientRectangle.Contains(btnKey.PointToClient(Control.MousePosition)) Then
                ctlPrev = Me.FindForm.ActiveControl
                ' Select moves focus and so runs Validating on the field being left. If that
                ' validation cancels, focus stays where it was and Focused is False.
                btnKey.Select()
                If btnKey.Focused Then
                    cntFkey_Down_Chk(CInt(btnKey.Tag))
                ElseIf ctlPrev IsNot Nothing Then
                    '入力誤りで移れない時は元の項目へ戻す（Mono ではフォーカスが外れたままになる為）
                    ctlPrev.Focus()
                End If
            End If
            ' Raised on every release, whether or not the key fired.
            RaiseEvent cntFkey_Mouse(False, intKey)
        End Sub

        ''' <summary>メッセージ行を上に、ボタンを4個ずつ3組で下に並べる</summary>
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            Dim i As Integer
            Dim intMsgH As Integer = 26
            Dim intGap As Integer = 12
            ' Button width is the space left after the outer margins, two group gaps and the gaps
            ' between buttons, shared by 12 buttons. Example: a 1000px panel gives (1000 − 46) \
            ' 12 = 79px.
            Dim intW As Integer = (Me.ClientSize.Width - 4 - intGap * 2 - 2 * 9) \ 12
            ' Buttons fill the height under the 26px message line, less 6px of margins.
            Dim intH As Integer = Me.ClientSize.Height - intMsgH - 6

            mlblMsg.SetBounds(2, 2, Me.ClientSize.Width - 4, intMsgH)
            For i = 0 To 11
                ' (i \ 4) adds one 12px gap per completed group of four, so the buttons for keys 5
                ' and 9 each start a new group.
                mbtnKey(i).SetBounds(2 + i * (intW + 2) + (i \ 4) * intGap, intMsgH + 4, intW, intH)
            Next i
            MyBase.OnLayout(e)
        End Sub

        ''' <summary>
        ''' ファンクションキーのボタン。マウスは押下・離したを知らせるだけ（押下でフォーカスを取らない）
        ''' </summary>
        Private Class cntFkeyButton
            Inherits Button

            Private Const WM_LBUTTONDOWN As Integer = &H201
            Private Const WM_LBUTTONUP As Integer = &H202
            Private Const WM_LBUTTONDBLCLK As Integer = &H203

            Public Event FkeyMouse(ByVal sender As Object, ByVal blnDown As Boolean)

            ''' <summary>
            ''' Left-button messages are not passed to the base class, so the button neither takes
            ''' focus nor raises Click on a mouse press. A double-click counts as another press, and
            ''' the panel decides what happens on release.
            ''' </summary>
            Protected Overrides Sub WndProc(ByRef m As Message)
                Select Case m.Msg
                    Case WM_LBUTTONDOWN, WM_LBUTTONDBLCLK
                        RaiseEvent FkeyMouse(Me, True)
                    Case WM_LBUTTONUP
                        RaiseEvent FkeyMouse(Me, False)
                    Case Else
                        MyBase.WndProc(m)
                End Select
            End Sub
        End Class

    End Class

End Namespace

Namespace Global.cntFkeyPanel86

    ''' <summary>ファンクションキー表示部（設定画面用）</summary>
    Public Class cntFkeyPanel86
        Inherits Global.cntFkeyPanel.cntFkeyPanel
    End Class

End Namespace
