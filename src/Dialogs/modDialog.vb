Option Explicit On

''' <summary>
''' ダイアログ共通（画面の設定・一覧）
''' </summary>
Module modDialog

    Public Const C_一覧案内 As String = " Enter・ダブルクリック:選択  Esc:中止"

    ''' <summary>ダイアログの共通設定（フォント・固定枠・画面の中央・キー先取り）と大きさ</summary>
    Public Sub subInitDialog(ByVal frm As Form, ByVal intW As Integer, ByVal intH As Integer)
        With frm
            .Font = New Font("ＭＳ ゴシック", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .StartPosition = FormStartPosition.CenterScreen
            .MaximizeBox = False
            .MinimizeBox = False
            .ShowInTaskbar = False
            ' Every dialog here relies on this, handling Enter and Esc in the form's KeyDown
            ' before the focused control sees them.
            .KeyPreview = True
            ' ClientSize sets the inner area, so the given width and height exclude the fixed
            ' border and title bar.
            .ClientSize = New Size(intW, intH)
        End With
    End Sub

    ''' <summary>一覧（全体・1行選択）と下の案内をフォームに置く　列は呼出し元で追加</summary>
    Public Function fncNewList(ByVal frm As Form, Optional ByVal strGuide As String = C_一覧案内) As ListView
        Dim lvw As New ListView
        Dim lblGuide As New Label
        With lvw
            .Dock = DockStyle.Fill
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            ' Single select by default; mFrmSYOHN_SELECT switches it at Load from its
            ' mblnMultiSelect input.
            .MultiSelect = False
            ' Keeps the selected row highlighted while focus is elsewhere, such as in a search
            ' box.
            .HideSelection = False
        End With
        With lblGuide
            .Dock = DockStyle.Bottom
            .Height = 22
            .TextAlign = ContentAlignment.MiddleLeft
            .Text = strGuide
        End With
        ' The list is added before the guide so the Bottom-docked guide is laid out first and the
        ' Fill list takes what remains; a caller's own docked controls must be added after this
        ' call.
        frm.Controls.Add(lvw)
        frm.Controls.Add(lblGuide)
        Return lvw
    End Function

    ''' <summary>一覧の先頭行を選択する（行がある時）</summary>
    Public Sub subSelectTop(ByVal lvw As ListView)
        ' An empty list is left alone, so Items(0) is never touched without a row.
        If lvw.Items.Count = 0 Then Exit Sub
        lvw.Items(0).Selected = True
        ' Focused as well as Selected, so arrow keys start from the top row.
        lvw.Items(0).Focused = True
    End Sub

End Module
