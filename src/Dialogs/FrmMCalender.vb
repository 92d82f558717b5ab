Option Explicit On

''' <summary>
''' カレンダー（日付選択）
''' </summary>
Public Class FrmMCalender
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before showing; it is applied each time the form becomes visible.
    ''' </summary>
    Public mdtmInDate As Date                   ' 開いた時の日付
    Public mdtmOutDate As Date                  ' 選択した日付
    Public mblnOutFlag As Boolean               ' True:ＯＫ  False:中止

    ''' <summary>
    ''' Set when a day cell is double-clicked and cleared on the following release.
    ''' </summary>
    Private mblnDblClick As Boolean
    Private WithEvents mcal As MonthCalendar
    Private WithEvents mbtnOK As Button
    Private WithEvents mbtnCancel As Button

    Public Sub New()
        ' 大きさはカレンダーに合わせて下で決める
        subInitDialog(Me, 0, 0)
        Me.Text = "カレンダー"

        mcal = New MonthCalendar
        mcal.Location = New Point(10, 10)
        mcal.MaxSelectionCount = 1
        mbtnOK = New Button
        mbtnOK.Text = "ＯＫ"
        mbtnOK.Size = New Size(100, 30)
        mbtnCancel = New Button
        mbtnCancel.Text = "キャンセル"
        mbtnCancel.Size = New Size(100, 30)
        Me.Controls.AddRange(New Control() {mcal, mbtnOK, mbtnCancel})
        ' The form is sized from the calendar plus 10px margins and a 60px strip for the buttons.
        Me.ClientSize = New Size(mcal.Width + 20, mcal.Height + 60)
        ' Cancel sits 10px from the right edge, and OK sits 8px to its left.
        mbtnCancel.Location = New Point(Me.ClientSize.Width - 110, mcal.Bottom + 12)
        mbtnOK.Location = New Point(mbtnCancel.Left - 108, mcal.Bottom + 12)
    End Sub

    ''' <summary>表示のたびに開く日付を合わせる</summary>
    Private Sub FrmMCalender_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        mblnOutFlag = False
        ' SetDate selects the given day and brings its month into view.
        mcal.SetDate(mdtmInDate)
        Me.ActiveControl = mcal
    End Sub

    Private Sub FrmMCalender_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                e.SuppressKeyPress = True
                ' Enter confirms unless the Cancel button has focus.
                If Me.ActiveControl Is mbtnCancel Then subCancel() Else subOK()
            Case Keys.Escape
                e.Handled = True
                subCancel()
        End Select
    End Sub

    ''' <summary>日付のダブルクリックでＯＫ（ボタンを離した時に閉じる）</summary>
    Private Sub mcal_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mcal.MouseDown
        ' Only a double-click on a day cell counts; a double-click on the title or the arrows does
        ' not.
        mblnDblClick = (e.Clicks = 2 AndAlso mcal.HitTest(e.Location).HitArea = MonthCalendar.HitArea.Date)
    End Sub

    Private Sub mcal_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mcal.MouseUp
        If mblnDblClick Then
            ' The flag is cleared first, so a later release cannot repeat the OK.
            mblnDblClick = False
            subOK()
        End If
    End Sub

    Private Sub mbtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnOK.Click
        subOK()
    End Sub

    Private Sub mbtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnCancel.Click
        subCancel()
    End Sub

    Private Sub subOK()
        ' MaxSelectionCount 1 makes SelectionStart the chosen day; .Date drops any time part.
        mdtmOutDate = mcal.SelectionStart.Date
        mblnOutFlag = True
        Me.Close()
    End Sub

    Private Sub subCancel()
        mblnOutFlag = False
        Me.Close()
    End Sub

End Class
