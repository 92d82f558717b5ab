Option Explicit On

Namespace Global.FrmPassWard

    ''' <summary>
    ''' パスワード入力（数字、伏字）
    ''' DialogResult：スーパーパスワードと一致 Yes、以外 No
    ''' </summary>
    Public Class frmPassW
        Inherits System.Windows.Forms.Form

        ''' <summary>入力されたパスワード（空欄は 0、中止は -1）</summary>
        Public mintPassWord As Integer

        Private WithEvents mtxtPass As TextBox
        Private WithEvents mbtnOK As Button
        Private WithEvents mbtnCancel As Button

        Public Sub New()
            Dim lbl As New Label

            subInitDialog(Me, 330, 110)
            Me.Text = "パスワード入力"

            lbl.Text = "パスワード"
            lbl.Location = New Point(16, 22)
            lbl.Size = New Size(100, 20)
            mtxtPass = New TextBox
            With mtxtPass
                .Location = New Point(120, 18)
                .Size = New Size(190, 24)
                .PasswordChar = "*"c
                ' Nine digits, at most 999999999, fit in the Integer that holds the entry.
                .MaxLength = 9
                .TextAlign = HorizontalAlignment.Right
                ' The IME is turned off so typed digits arrive as plain characters for the
                ' KeyPress filter.
                .ImeMode = ImeMode.Disable
            End With
            mbtnOK = New Button
            mbtnOK.Text = "ＯＫ"
            mbtnOK.Location = New Point(104, 64)
            mbtnOK.Size = New Size(100, 30)
            mbtnCancel = New Button
            mbtnCancel.Text = "キャンセル"
            mbtnCancel.Location = New Point(214, 64)
            mbtnCancel.Size = New Size(100, 30)
            Me.Controls.AddRange(New Control() {lbl, mtxtPass, mbtnOK, mbtnCancel})
        End Sub

        ''' <summary>表示のたびに入力を消す</summary>
        Private Sub frmPassW_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            ' VisibleChanged also fires when the dialog hides after OK or Cancel; leaving here
            ' keeps that hide from resetting mintPassWord before the caller reads it.
            If Not Me.Visible Then Exit Sub
            mtxtPass.Text = ""
            ' Reset on each showing so a value from an earlier entry cannot carry into this one.
            mintPassWord = 0
            Me.ActiveControl = mtxtPass
        End Sub

        ''' <summary>数字以外は入力させない</summary>
        Private Sub mtxtPass_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles mtxtPass.KeyPress
            ' Control characters such as Backspace pass; any other character outside 0 to 9 is
            ' dropped by setting Handled.
            If Not Char.IsControl(e.KeyChar) AndAlso Not ("0"c <= e.KeyChar AndAlso e.KeyChar <= "9"c) Then e.Handled = True
        End Sub

        Private Sub frmPassW_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True
                    e.SuppressKeyPress = True
                    ' Enter cancels only while the Cancel button has focus; from the text box or
                    ' the OK button it submits the entry.
                    If Me.ActiveControl Is mbtnCancel Then subCancel() Else subOK()
                Case Keys.Escape
                    e.Handled = True
                    subCancel()
            End Select
        End Sub

        Private Sub mbtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnOK.Click
            subOK()
        End Sub

        Private Sub mbtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnCancel.Click
            subCancel()
        End Sub

        ''' <summary>ＯＫ：入力値を保存し、スーパーパスワードと比べる</summary>
        Private Sub subOK()
            mintPassWord = fncCheck_CInt(mtxtPass.Text)
            ' Yes comes only from the super password; for any other entry the caller gets No and
            ' must compare mintPassWord itself.
            If mintPassWord = gintIniSuperPassWord Then
                Me.DialogResult = DialogResult.Yes
            Else
                Me.DialogResult = DialogResult.No
            End If
        End Sub

        ''' <summary>中止：どのパスワードとも一致させない</summary>
        Private Sub subCancel()
            ' -1 cannot come from typed digits, so a cancel can be told apart from any entry,
            ' including a blank one read as 0.
            mintPassWord = -1
            Me.DialogResult = DialogResult.No
        End Sub

        ''' <summary>×ボタンで閉じた時も中止と同じ</summary>
        Private Sub frmPassW_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' A close that does not go through subOK or subCancel, such as the title-bar button,
            ' arrives with Cancel or None; Yes and No are left as set, so a real entry is not
            ' overwritten with -1.
            If Me.DialogResult = DialogResult.Cancel OrElse Me.DialogResult = DialogResult.None Then subCancel()
        End Sub

    End Class

End Namespace
