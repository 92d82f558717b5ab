' A settings dialog for entries 2 to 7 of the shared gudt項目Data table: for each entry the user
' sets whether it is used, whether it is initialised, whether it takes focus, and its new value.
' Load wires the control arrays and fills them from the table. Shown then builds the header and
' function-key panel and asks for the password. Function keys reach CntFP_cntFkey_Down through the
' CntFP panel: F1 closes with Cancel, F3 reloads the table's values, and F12 confirms, writes the
' controls back and closes with Yes. The caller can read the DialogResult to tell whether the
' table changed.
Option Strict Off
Option Explicit On

Public Class frmMT0404_設定
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index i mirrors CntFP's enabled flag for function key i (1 to 24) once Shown has run; index
    ''' 0 is not set here.
    ''' </summary>
    Dim Fkey() As Boolean = New Boolean(24) {}

    ''' <summary>
    ''' Slots 2 to 10 hold the controls numbered 3 to 11. Item i of gudt項目Data (2 店舗 to 7 伝票番号)
    ''' uses slot i + 3, the row of controls i + 4.
    ''' </summary>
    Dim mrbn(10) As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' These arrays use the same slot mapping as mrbn; slots 0 and 1 stay Nothing.
    ''' </summary>
    Dim mcboUse(10) As System.Windows.Forms.ComboBox
    Dim mcboInit(10) As System.Windows.Forms.ComboBox
    Dim mtxtValue(10) As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Each value is both the CntFP slot and the key number, so F1 maps to 1, F3 to 3 and F12 to
    ''' 12.
    ''' </summary>
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F実行 As Integer = 12

    Private Sub frmMT0404_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The arrays must be wired before subLoad設定 runs at the end of Load, because it reads them
        ' by index.
        mrbn(2) = rbn3
        mrbn(3) = rbn4
        mrbn(4) = rbn5
        mrbn(5) = rbn6
        mrbn(6) = rbn7
        mrbn(7) = rbn8
        mrbn(8) = rbn9
        mrbn(9) = rbn10
        mrbn(10) = rbn11

        mcboUse(2) = cboUse3
        mcboUse(3) = cboUse4
        mcboUse(4) = cboUse5
        mcboUse(5) = cboUse6
        mcboUse(6) = cboUse7
        mcboUse(7) = cboUse8
        mcboUse(8) = cboUse9
        mcboUse(9) = cboUse10
        mcboUse(10) = cboUse11

        mcboInit(2) = cboInit3
        mcboInit(3) = cboInit4
        mcboInit(4) = cboInit5
        mcboInit(5) = cboInit6
        mcboInit(6) = cboInit7
        mcboInit(7) = cboInit8
        mcboInit(8) = cboInit9
        mcboInit(9) = cboInit10
        mcboInit(10) = cboInit11

        mtxtValue(2) = txtValue3
        mtxtValue(3) = txtValue4
        mtxtValue(4) = txtValue5
        mtxtValue(5) = txtValue6
        mtxtValue(6) = txtValue7
        mtxtValue(7) = txtValue8
        mtxtValue(8) = txtValue9
        mtxtValue(9) = txtValue10
        mtxtValue(10) = txtValue11

        '初期値
        With Me
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            .StartPosition = FormStartPosition.CenterScreen
            .KeyPreview = True
        End With

        subLoad設定()
    End Sub

    Private Sub frmMT0404_設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim i As Integer

        CntHP.mcntHP_Init()
        CntFP.mcntFP_Init()

        '***** Start ***** 2009/06/22
        'メニュー名をつける
        CntHP.mcntHP_NAME(0) = gudt項目Data(0).strName + " メンテナンス"
        '***** End *****
        CntHP.mcntHP_Disp()

        CntFP.mcntFPintF_FUNC(0) = True

        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black

        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        '----ファンクション
        For i = 1 To 24
            ' This copy runs after every slot above is set, so the enabled flags for F1, F3 and
            ' F12 are captured.
            Fkey(i) = CntFP.mcntFPintF_FUNC(i)
        Next i
        '----画面表示を行う
        CntFP.cntsubFP_Disp(1)

        'パスワード
        sub処理開始()

    End Sub

    Private Sub frmMT0404_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode >= System.Windows.Forms.Keys.F1) And (e.KeyCode <= System.Windows.Forms.Keys.F12) Then
            ' The offset turns a key code into a slot number. For example, F3 gives F3 - F1 + 1 =
            ' 3, which is F中止.
            CntFP.cntFkey_Down_Chk(e.KeyCode - System.Windows.Forms.Keys.F1 + 1)
        End If
    End Sub

    Private Sub frmMT0404_設定_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = 0 Then Exit Sub
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        ' F3 calls subLoad設定 again, which discards unsaved edits by re-reading gudt項目Data and the
        ' ini values.
        If e = F終了 Then
            '終了
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e = F中止 Then
            'Clear()初期化
            subLoad設定()
        ElseIf e = F実行 Then
            ' The result is Yes only when the user confirmed and the table was written. Declining
            ' the confirmation also closes the form, with Cancel.
            If fnc設定実行() Then
                DialogResult = Windows.Forms.DialogResult.Yes
            Else
                DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Me.Close()

        End If
    End Sub

    Private Sub sub処理開始()

        'パスワード画面
        gobjPassWord.ShowDialog()
        ' A mismatch closes the form before any edit can be saved.
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            'パスワードが違う場合
            Dim strKousin As String = "パスワードが違います。処理を終了します。"
            MessageBox.Show(strKousin, "確認", _
                      MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
            Exit Sub
        End If
    End Sub
    Private Sub subLoad設定()
        Dim i As Integer
        Dim intValue As Integer

        ' With i from 2 to 7 the loop uses slots 5 to 10, which are controls 6 to 11. Slots 2 to 4
        ' are wired but not read here.
        For i = 2 To 7
            subSetComboBox(mcboUse(i + 3), gudt項目Data(i).intLevel)
            subSetComboBox(mcboInit(i + 3), gudt項目Data(i).intInit)

            intValue = fncCheck_CInt(gudt項目Data(i).strNewSet.Trim)

            Select Case i
                Case 2      '店舗
                    ' 店舗 and 担当者 show the ini globals instead of strNewSet, so saving writes that
                    ' displayed text into strNewSet.
                    mtxtValue(i + 3).Text = gintIni処理店舗.ToString
                Case 3      '担当者
                    mtxtValue(i + 3).Text = glngIni担当者.ToString
                Case Else   '上記以外
                    mtxtValue(i + 3).Text = gudt項目Data(i).strNewSet
            End Select

            ' Any positive intFocus counts as checked, while saving stores only 1 or 0.
            If 0 < gudt項目Data(i).intFocus Then
                mrbn(i + 3).Checked = True
            Else
                mrbn(i + 3).Checked = False
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Any nonzero value selects index 0 and zero selects index 1, which relies on each list
    ''' holding する before しない. For example, intLevel 5 shows する and is saved back as 1.
    ''' </summary>
    Private Sub subSetComboBox(ByVal cmb As ComboBox, ByVal intValue As Integer)
        If intValue <> 0 Then
            '使用/初期　"する"
            cmb.SelectedIndex = 0
        Else
            '使用/初期　"しない"
            cmb.SelectedIndex = 1
        End If

    End Sub


    Private Function fnc設定実行() As Boolean
        Dim i As Integer
        Dim msg_str As String = ""

        msg_str = "この設定に更新してもよろしいですか？　"

        ' Any answer other than Yes returns False without touching gudt項目Data.
        If Windows.Forms.DialogResult.Yes <> MessageBox.Show(msg_str, "確認", _
                     MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
            Return False
        End If

        For i = 2 To 7
            With gudt項目Data(i)
                ' Xor 1 swaps the two indexes back into flags: index 0 (する) becomes 1 and index 1
                ' (しない) becomes 0.
                .intLevel = mcboUse(i + 3).SelectedIndex Xor 1
                .intInit = mcboInit(i + 3).SelectedIndex Xor 1
                .intFocus = IIf(mrbn(i + 3).Checked, 1, 0)
                .strNewSet = mtxtValue(i + 3).Text
            End With

        Next i

        Return True

    End Function

End Class
