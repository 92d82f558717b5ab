' Runs the startup, function-key handling and save step of a form that records product
' decomposition or integration slips, where stock moves between one upper product and a group of
' lower products. Load reuses or creates the shared gobjCommDB object, reads the XML screen
' definition, fills in default master names and builds the panels. Shown then resets the screen
' and calls subInitDB, which loads the masters, checks the operator and applies grid formats.
' F-key presses from the keyboard or mouse reach CntFP_cntFkey_Down, which switches genmMode
' between new, change and delete, or runs the slip through gobjIDOTZ. The mblnFkeyUse flags decide
' which keys are lit and are pushed to the footer by subFkey_Function; mblnChk_Cancel blocks event
' checks while the screen is being reset.
Imports System.Xml
Imports clsSYOHN
Imports FrmPassWard
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win


Partial Public Class frmMT0404
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------''
    '   INIファイル関係のStatic定数
    '------------------------------------------------------------------------------------------------''
    '------------------------------------------------------------------------------------------------''
    '   F-Key消灯用　SubよりShare宣言
    '------------------------------------------------------------------------------------------------''
    '------------------------------------------------------------------------------------------------''
    '   Status変数
    '------------------------------------------------------------------------------------------------''
    '------------------------------------------------------------------------------------------------''
    '   画面 項目定義体
    '------------------------------------------------------------------------------------------------''

    Private Sub subCheckMasterName()
        ' For each master label the XML may supply, a missing value (Nothing) gets a built-in
        ' default name, while a supplied value, even an empty string, is used to rebuild the
        ' matching "未登録" message global; when the default is used, those message globals keep
        ' whatever value they already had.
        If mXml画面定義.XmlTENPO Is Nothing Then
            '---------------------------------------------------------------------------'
            mXml画面定義.XmlTENPO = "店舗"
        Else
            ' With XmlTENPO set to "支店", for example, the message becomes "支店 未登録".
            gstrMsg店舗未登録 = mXml画面定義.XmlTENPO & " 未登録"
        End If
        If mXml画面定義.XmlBUMON Is Nothing Then
            '---------------------------------------------------------------------------'
            mXml画面定義.XmlBUMON = "部門"
        Else
            ' The department label feeds two messages, the not-registered text and the "扱い" text,
            ' and both are rebuilt only when the XML gave a name.
            gstrMsg部門未登録 = mXml画面定義.XmlBUMON & " 未登録"
            gstrMsg部門扱い = mXml画面定義.XmlBUMON & "扱い"
        End If
        ' The supplier label only gets a default here; no message global is derived from it.
        If mXml画面定義.XmlSIIRE Is Nothing Then
            '---------------------------------------------------------------------------'
            mXml画面定義.XmlSIIRE = "仕入先"
        Else

        End If
        ' The product label supplies the "未登録" message here and is also used later as the product
        ' column captions in both grids.
        If mXml画面定義.XmlSYOHN Is Nothing Then
            '---------------------------------------------------------------------------'
            mXml画面定義.XmlSYOHN = "商品"
        Else
            gstrMsg商品未登録 = mXml画面定義.XmlSYOHN & " 未登録"
        End If
        ' The operator label is also used in subTANTO_Get for the password and not-registered
        ' messages.
        If mXml画面定義.XmlTANTO Is Nothing Then
            '---------------------------------------------------------------------------'
            mXml画面定義.XmlTANTO = "担当者"
        Else
            gstrMsg担当者未登録 = mXml画面定義.XmlTANTO & " 未登録"
        End If
    End Sub

    ''' <summary>
    ''' Startup order matters: the database object must exist before fncStartMain, and the XML must
    ''' be read before subCheckMasterName and the panel setup that use its names.
    ''' </summary>
    Private Sub frmMT0404_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '------------------------------------------------------------------------------------------------''
        '   起動 パス取得
        '------------------------------------------------------------------------------------------------''
        If gobjCommDB Is Nothing Then
            ' A shared DB object that already exists is reused, so only a missing one is created
            ' here.
            gobjCommDB = New clsCommDB.mclsCommDB
        End If

        ' The connection state at startup is kept so that FormClosed closes the connection only if
        ' it was closed at this point.
        mIniCnnState = gobjCommDB.mcnnMate.State

        ' The form always starts in new-slip mode, and sub画面初期化 later colours the screen from this
        ' value.
        genmMode = 処理Mode.新規

        '------------------------------------------------------------------------------------------------''
        '   MasterTable初期化
        '------------------------------------------------------------------------------------------------''
        If Not fncStartMain() Then
            End
        End If
        '------------------------------------------------------------------------------------------------''
        '   INIファイル読込、XMLファイル読込
        '------------------------------------------------------------------------------------------------''
        subXml_画面定義_Read()
        ' Runs after the XML read so that defaults fill only the labels the file left out.
        subCheckMasterName()
        '------------------------------------------------------------------------------------------------''
        '   画面部品 初期設定  39ci=0.5?cm
        '------------------------------------------------------------------------------------------------''
        subInit_HeadPanel()
        '------------------------------------------------------------------------------------------------''
        '   画面部品 初期設定  39ci=0.5?cm
        '------------------------------------------------------------------------------------------------''
        subInit_FuncPanel(mblnFkeyUse)
        '------------------------------------------------------------------------------------------------''
        '   画面定義書より列の移動 非表示 を設定
        '------------------------------------------------------------------------------------------------''
        subSet_MrsPropaty()
        '------------------------------------------------------------------------------------------------''
        '   更新前
        '   コメント：ASP環境 確認
        '------------------------------------------------------------------------------------------------''
        mblnModeASP = False
        'clsCommDBのバージョンを見る
        Dim gver As System.Diagnostics.FileVersionInfo
        ' The version is read from the clsCommDB.dll file in the application folder, and a missing
        ' file there would throw during Load.
        gver = System.Diagnostics.FileVersionInfo.GetVersionInfo(gstrAPL_PATH & "\clsCommDB.dll")
        '商品分解・統合のアップデートを掛けるのはバージョン2.50以降
        If Val(gver.ProductVersion.Replace(".", "")) >= 2050 Then
            If gobjCommDB.gintSYS_TYPE = 1 Then
                ' mblnModeASP stays False unless both the version test and the system-type test
                ' pass.
                mblnModeASP = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' The full key reset (True) runs before any master data is loaded; subInitDB later runs the
    ''' partial reset (False) once the masters exist.
    ''' </summary>
    Private Sub frmMT0404_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        sub画面初期化(True)
        '------------------------------------------------------------------------------------------------''
        '   Fkey設定
        '------------------------------------------------------------------------------------------------''
        subFkey_Function()
        '------------------------------------------------------------------------------------------------''
        '   Head店舗・担当者表示
        '------------------------------------------------------------------------------------------------''
        CntHP.mcntHP_Disp()
        ' Repainting before subInitDB lets the header and keys appear before the blocking database
        ' load starts.
        Me.Refresh()

        '------------------------------------------------------------------------------------------------''
        '   DB情報 Table情報 取得 cboTENPO
        '------------------------------------------------------------------------------------------------''
        subInitDB()

    End Sub

    ''' <summary>
    ''' The operator code, level and last CSV path are written back into the shared settings object
    ''' before psb共通終了 is called.
    ''' </summary>
    Private Sub frmMT0404_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString
        ' The level is formatted with "0", so 3 is stored as "3".
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        ' The connection is closed only when it was closed at Load, so a connection that was
        ' already open when the form started is left open.
        gobjCommDB.psb共通終了()
        If mIniCnnState = ConnectionState.Closed Then gobjCommDB.mcnnMate.Close()
    End Sub

    ''' <summary>
    ''' Loads the masters and settles the operator, store, grid formats and captions, then leaves
    ''' focus on the decomposition choice.
    ''' </summary>
    Private Sub subInitDB()
        CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
        ' The footer message is drawn and refreshed before fncInitDB blocks, so the wait text is
        ' visible during the load.
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        Dim stra As String = fncInitDB()
        ' A non-empty string from fncInitDB is an error text: it is shown and the application
        ' ends.
        If stra <> "" Then
            MessageBox.Show(stra, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        End If
        Dim dec As GrapeCity.Win.ElTabelle.Editors.NumberEditor
        Dim tmpl As GrapeCity.Win.ElTabelle.Template
        ' Nothing is passed where no combo box is to be filled; the store and operator lists go
        ' into their combos.
        subMF_Index_Get_SName(Nothing)
        subMF_Index_Get_Tenpo(cboTenpo)

        subMF_Index_Get_Tanto(cboTanto)

        subMF_Index_Get_Bumon(Nothing)

        ' After this first check, the header code is overwritten with the stored operator.
        subTANTO_Get(False)
        CntHP.mcntHP_NAME(8) = glngIni担当者.ToString
        ' The loop repeats the check until the header code parses to a positive number;
        ' subTANTO_OK writes that code as a five-digit string when an operator is accepted.
        While CLng(CntHP.mcntHP_NAME(8)) <= 0
            subTANTO_Get(False)
        End While
        '------------------------------------------------------------------------------------------------''
        '   Head店舗・担当者表示
        '------------------------------------------------------------------------------------------------''
        CntHP.mcntHP_Disp()

        ' With quantity decimals on, template cell (3,1) gets a two-decimal number editor, so
        ' 1234.5 shows as "1,234.50" and a negative value keeps its "-" sign.
        If gbln数量小数桁 Then
            tmpl = mrsMEISAI.Template
            dec = New GrapeCity.Win.ElTabelle.Editors.NumberEditor
            dec.SpinOnKeys = False
            dec.Format = New GrapeCity.Win.ElTabelle.Editors.NumberFormat("###,###,##0.00", "", "", "-", "", "", "")
            dec.DisplayFormat = New GrapeCity.Win.ElTabelle.Editors.NumberFormat("###,###,##0.00", "", "", "-", "", "", "")
            ' The edited template is assigned to both grids so the single-line grid and the detail
            ' grid share one cell layout.
            tmpl.Cells(3, 1).Editor = dec
            mrsMEISAI.Template = tmpl
            mrs1Line.Template = tmpl
        End If

        With mrsMEISAI
            ' Columns 0 and 1 take the product label and columns 4 and 5 take the department
            ' label, so a renamed master in the XML renames the headers.
            .ColumnHeaders(0, 0).Caption = mXml画面定義.XmlSYOHN & "コード*"
            .ColumnHeaders(1, 0).Caption = mXml画面定義.XmlSYOHN & "名称"
            .ColumnHeaders(4, 0).Caption = mXml画面定義.XmlBUMON & "*"
            .ColumnHeaders(5, 0).Caption = mXml画面定義.XmlBUMON & "名称"
        End With

        ' The same captions are repeated on mrs1Line so that both grids keep matching headers.
        With mrs1Line
            .ColumnHeaders(0, 0).Caption = mXml画面定義.XmlSYOHN & "コード*"
            .ColumnHeaders(1, 0).Caption = mXml画面定義.XmlSYOHN & "名称"
            .ColumnHeaders(4, 0).Caption = mXml画面定義.XmlBUMON & "*"
            .ColumnHeaders(5, 0).Caption = mXml画面定義.XmlBUMON & "名称"
        End With

        ' This partial reset needs the masters loaded above, because it re-enables fields and
        ' clears the grids.
        sub画面初期化(False)

        ' The operator code and name shown in the key panel come from glngIni担当者, which the loop
        ' above has settled.
        txtTanto.Text = glngIni担当者.ToString
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)

        ' 99999 marks that no fixed processing store is set; any other value locks both the store
        ' text box and the combo to that store.
        If gintIni処理店舗 <> 99999 Then
            txtTenpo.Text = gintIni処理店舗.ToString
            txtTenpo.Enabled = False
            cboTenpo.Enabled = False
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
        Else
            ' With no fixed store, the default store is shown and stays editable.
            txtTenpo.Text = gintIni店舗.ToString
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
        End If
        ' Focus and the footer prompt start on the decomposition/integration choice.
        Me.ActiveControl = rdo分解
        CntFP.mcntFPstrMsg = "処理内容（商品の分解／商品の統合）を選択して下さい。マウス 又は ↑↓キー"
        CntFP.cntsubFP_Disp(5)
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Copies flags 1 to 24 into the footer panel, so mblnFkeyUse needs indexes up to 24; Disp(1)
    ''' then redraws the normal key row.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim inti As Integer
        For inti = 1 To 24
            CntFP.mcntFPintF_FUNC(inti) = mblnFkeyUse(inti)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    Private Sub subTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' mblnChk_Cancel stays True for the whole reset so handlers that test it, such as
    ''' subTANTO_Get, skip their checks, and it is set back to False at the end.
    ''' </summary>
    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)
        mblnChk_Cancel = True
        '------------------------------------------------------------------------------------------------''
        '   Guide Init 各項目の情報を初期値に戻す
        '------------------------------------------------------------------------------------------------''
        subInit_KeyControl(blnKeyInit)
        '------------------------------------------------------------------------------------------------''
        '   合計欄の初期化
        '------------------------------------------------------------------------------------------------''
        With Me
            ' The count and the cost and selling totals go back to zero and to black text before
            ' the mode is redrawn.
            .lblTkosu.Text = "0"
            .lblTDkei.Text = "0"
            .lblTUkei.Text = "0"
            .lblTDkei.ForeColor = Color.Black
            .lblTUkei.ForeColor = Color.Black
        End With
        '------------------------------------------------------------------------------------------------''
        '   処理区分　初期化
        '------------------------------------------------------------------------------------------------''
        sub処理区分画面設定(genmMode)
        '------------------------------------------------------------------------------------------------''
        '   FkeyForm初期化　New：　Otherwise：一部残し
        '------------------------------------------------------------------------------------------------''
        If blnKeyInit = False Then
            ' The partial reset (False) re-enables the key inputs; the store fields are re-enabled
            ' only when no fixed store is set, which keeps the lock from subInitDB.
            With Me
                If .pnlKey.Enabled = False Then .pnlKey.Enabled = True
                If gintIni処理店舗 = 99999 Then
                    If .txtTenpo.Enabled = False Then .txtTenpo.Enabled = True
                    If .cboTenpo.Enabled = False Then .cboTenpo.Enabled = True
                End If
                If .txtSDate.Enabled = False Then .txtSDate.Enabled = True
                If .txtDDate.Enabled = False Then .txtDDate.Enabled = True
                If .txtDenp.Enabled = False Then .txtDenp.Enabled = True
                If .rdo分解.Visible = False Then .rdo分解.Visible = True
                If .rdo統合.Visible = False Then .rdo統合.Visible = True
            End With
            '--------------------------------------------------'
            '    Fkey設定･消灯
            '--------------------------------------------------'
            mblnFkeyUse(F終了) = True
            ' The stop, new, change, delete, operator and settings keys are lit after every
            ' partial reset, while print stays dark.
            mblnFkeyUse(F中止) = True
            mblnFkeyUse(F新規) = True
            mblnFkeyUse(F変更) = True
            mblnFkeyUse(F削除) = True
            mblnFkeyUse(F印刷) = False
            If genmMode = 処理Mode.新規 Then
                ' Search stays dark in new mode because F検索 only acts in change or delete mode.
                mblnFkeyUse(F検索) = False
            Else
                mblnFkeyUse(F検索) = True
            End If
            ' Execute goes dark on reset; in the code shown it is lit again by sub処理区分Fkey設定.
            mblnFkeyUse(F実行) = False
            mblnFkeyUse(F担当) = True
            mblnFkeyUse(F設定) = True
            subFkey_Function()

            ' Rows are cleared and the row count set to 0 only when a grid has rows.
            If mrsMEISAI.MaxMRows > 0 Then
                mrsMEISAI.Clear()
                mrsMEISAI.MaxMRows = 0
            End If
            If mrs1Line.MaxMRows > 0 Then
                mrs1Line.Clear()
                mrs1Line.MaxMRows = 0
            End If
            '------------------------------------------------------------------------------------------------''
            '   Data情報Clear
            '------------------------------------------------------------------------------------------------''
            ReDim gudtMeisai(6 - 1)
            ' Both data arrays are reallocated with six elements (indexes 0 to 5), which drops all
            ' earlier contents.
            ReDim gudtIniValue(6 - 1)
        End If
        '------------------------------------------------------------------------------------------------''
        '   Event受付可能
        '------------------------------------------------------------------------------------------------''
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Shift switches the footer to its alternate display (2), and KeyUp switches it back to
    ''' display 1.
    ''' </summary>
    Private Sub frmMT0404_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.ShiftKey
                CntFP.cntsubFP_Disp(2)
            Case Keys.F1 To Keys.F24
                ' Subtracting (Keys.F1 - 1) numbers the keys from 1, so F3 becomes 3 and F24
                ' becomes 24, matching the mblnFkeyUse indexes.
                CntFP.cntFkey_Down_Chk(e.KeyCode - (Keys.F1 - 1))

            Case Keys.Up
                ' Up inside either grid is left to the grid; elsewhere focus moves back one tab
                ' stop, with wrap-around.
                If Me.ActiveControl Is mrsMEISAI Or Me.ActiveControl Is mrs1Line Then
                    Exit Sub
                Else
                    ' blnFlgUpKey is True only while the backward move runs, so focus handlers
                    ' triggered by the move can tell it from a forward move.
                    blnFlgUpKey = True
                    Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    blnFlgUpKey = False
                End If

            Case Keys.Down
                ' Down is also left alone in the slip-number box, as well as in the grids.
                If Me.ActiveControl Is mrsMEISAI OrElse Me.ActiveControl Is mrs1Line OrElse Me.ActiveControl Is txtDenp Then
                    Exit Sub
                Else
                    ' Moves forward through tab stops, including nested controls, and wraps at the
                    ' end.
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If

            Case Keys.PageUp

            Case Keys.PageDown

            Case Else
        End Select
    End Sub
    Private Sub frmMT0404_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' The display resets only on Shift, but every key-up is marked handled.
        If e.KeyCode = Keys.ShiftKey Then CntFP.cntsubFP_Disp(1)
        e.Handled = True
    End Sub


    ''' <summary>
    ''' e tells whether the key came from the mouse; for a mouse press of the exit, stop or operator
    ''' key the text-box exit check is switched off and mblnChk_Cancel is set, so leaving the
    ''' current field does not run its validation first.
    ''' </summary>
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
        If e = False Then
            '------------------------------------------------------------------------------------------------------'
            '   WindowsXPなどでは、Down時にButtonイベントが発生しない。　Mouseカーソルが時計表示に変わり、時間がかかる
            '     ＝＞　このＫｅｙの場合、Mouse（イベント）利用と分かるものはEventを外す
            '--------------------------------------------------------------------------'
            mblnChk_Cancel = False
            ' For any other call both switches are put back, so checks run again.
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        Else
            If intI = F終了 Or intI = F中止 Or intI = F担当 Then
                NnsTextBox.NnsTextBox.NnsExitCheckSh = False
                mblnChk_Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Receives the 1-based key number from the footer panel and runs the matching action.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case F終了  ' 終了
                ' Closing raises FormClosed, which saves the operator settings.
                Me.Close()
            Case F中止  ' クリア
                ' Stop clears the slip entry but keeps the current mode, and it also clears the
                ' footer message.
                sub画面初期化(False)
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                subSetFocus_KeyControl()
            Case F新規  ' データ抽出
                ' New does a full key reset, unlike stop, and clears the slip number.
                subInit_KeyControl(True)
                genmMode = 処理Mode.新規
                sub処理区分画面設定(genmMode)
                Me.txtDenp.Text = ""
                mblnFkeyUse(F検索) = False
                subFkey_Function()
                subSetFocus_KeyControl()
            Case F変更  ' 変更
                Dim obj As frmPassW = Nothing

                ' The password dialog is shown only when a change password is set (greater than
                ' 0).
                If 0 < gintIni伝票変更Pass Then
                    obj = New frmPassW
                    obj.ShowDialog()
                End If
                ' OrElse short-circuits, so when the setting is 0 the obj (still Nothing) is never
                ' read; change mode is entered only on Yes from the dialog.
                If gintIni伝票変更Pass = 0 OrElse _
                    obj.DialogResult = Windows.Forms.DialogResult.Yes Then
                    ' Search is lit because a slip must be picked before it can be changed.
                    genmMode = 処理Mode.変更
                    sub処理区分画面設定(genmMode)
                    mblnFkeyUse(F検索) = True
                    subFkey_Function()
                    subSetFocus_KeyControl()
                End If
            Case F削除  ' 削除
                Dim obj As frmPassW = Nothing

                ' Delete follows the same password rule, using its own setting.
                If 0 < gintIni伝票削除Pass Then
                    obj = New frmPassW
                    obj.ShowDialog()
                End If
                If gintIni伝票削除Pass = 0 OrElse _
                    obj.DialogResult = Windows.Forms.DialogResult.Yes Then
                    ' Delete mode also makes both grids read-only through sub処理区分画面設定.
                    genmMode = 処理Mode.削除
                    sub処理区分画面設定(genmMode)
                    mblnFkeyUse(F検索) = True
                    subFkey_Function()
                    subSetFocus_KeyControl()
                End If

            Case F印刷  ' 一覧

            Case F検索      ' 検索
                '------------------------------------------------------------------------------------------------------'
                '   新規はメニューから（伝票番号がないため）・・？
                '--------------------------------------------------------------------------'
                If genmMode = 処理Mode.変更 Or genmMode = 処理Mode.削除 Then
                    ' A slip is loaded only when one is picked and its data read succeeds; focus
                    ' returns to the keys after any pick, even if the read fails.
                    If fnc検索_FrmDENP_GET() Then
                        If gobjIDOTZ.FncIdotz_DATA_Get() Then
                            sub表示_1伝票()
                        End If
                        subSetFocus_KeyControl()
                    End If
                End If

            Case F実行           ' 実行
                ' mblnDoubleAction is set at the start of fnc実行処理 and cleared below, so a second
                ' execute press during a run is ignored.
                If mblnDoubleAction = True Then Exit Sub
                If fnc実行処理(genmMode) Then
                    '------------------------------------------------------------------------------------------------------'
                    '   GuideForm初期化　New：　Otherwise：一部残し
                    '--------------------------------------------------------------------------'
                    If genmMode = 処理Mode.新規 Then
                        ' After a new slip is saved, the number box is cleared and repainted
                        ' before the reset.
                        Me.txtDenp.Text = ""
                        Me.txtDenp.Refresh()
                    End If
                    sub画面初期化(False)
                    ' The guide-message flag is set after the reset, so the success text written
                    ' by fnc実行処理 can stay.
                    gblnFlgGuidMsg残す = True
                    subSetFocus_KeyControl()
                End If
                mblnDoubleAction = False
            Case F担当      ' 担当者
                mblnChk_Cancel = False
                ' Uses the same code -14 that subTANTO_Get passes when the operator check fails.
                fnc検索ByMasterGet(-14, Nothing)
                CntFP.cntsubFP_Disp(1)
            Case 14
            Case 15
            Case 16
            Case F設定      ' 運用設定
                ' Using disposes the settings dialog, and only a Yes result writes the screen
                ' definition XML.
                Using frm As New frmMT0404_設定
                    If frm.ShowDialog() = Windows.Forms.DialogResult.Yes Then subSaveMyXML()
                End Using
                CntFP.cntsubFP_Disp(1)
        End Select
    End Sub
    ''' <summary>
    ''' The writer is opened with append False, so each save replaces the whole file at the
    ''' application path, using the system default encoding.
    ''' </summary>
    Private Sub subSaveMyXML()
        Dim strPath As String = gstrAPL_PATH & C_FILE_MyXML
        Dim myXmlWri As New System.IO.StreamWriter(strPath, False, System.Text.Encoding.Default)
        Dim mySerializer As New Xml.Serialization.XmlSerializer(GetType(frmMT0404.XmlData))

        ' Items 2 to 7 are turned into comma lines just before serialization, so any layout
        ' changes made in the session are saved with the labels.
        mXml画面定義.Xml店舗 = fncMake1Line(gudt項目Data(2))
        mXml画面定義.Xml担当者 = fncMake1Line(gudt項目Data(3))
        mXml画面定義.Xml備考 = fncMake1Line(gudt項目Data(4))
        mXml画面定義.Xml処理日付 = fncMake1Line(gudt項目Data(5))
        mXml画面定義.Xml伝票日付 = fncMake1Line(gudt項目Data(6))
        mXml画面定義.Xml伝票番号 = fncMake1Line(gudt項目Data(7))

        mySerializer.Serialize(myXmlWri, mXml画面定義)

        myXmlWri.Close()
    End Sub
    ''' <summary>
    ''' Each mode gives the form, key panel and tail panel one colour and sets the mode label; only
    ''' delete mode blocks cell input.
    ''' </summary>
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)
        Select Case enmMode
            Case 処理Mode.新規
                Me.BackColor = gcolB新規
                pnlKey.BackColor = gcolB新規
                pnlTAIL.BackColor = gcolB新規
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF新規
                lbl処理区分.Text = gstr新規処理
                ' In new and change modes typing replaces the whole cell (OverwriteCell).
                mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.OverwriteCell
                mrs1Line.EditType = GrapeCity.Win.ElTabelle.EditType.OverwriteCell

            Case 処理Mode.変更
                Me.BackColor = gcolB変更
                pnlKey.BackColor = gcolB変更
                pnlTAIL.BackColor = gcolB変更
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF変更
                lbl処理区分.Text = gstr変更処理
                mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.OverwriteCell
                mrs1Line.EditType = GrapeCity.Win.ElTabelle.EditType.OverwriteCell

            Case 処理Mode.削除
                Me.BackColor = gcolB削除
                pnlKey.BackColor = gcolB削除
                pnlTAIL.BackColor = gcolB削除
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF削除
                lbl処理区分.Text = gstr削除処理
                ' NoInput keeps a slip picked for deletion from being edited.
                mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.NoInput
                mrs1Line.EditType = GrapeCity.Win.ElTabelle.EditType.NoInput
        End Select
    End Sub
    ''' <summary>
    ''' Both branches light only the stop and execute keys, which limits the user to cancelling or
    ''' running once a slip is being entered.
    ''' </summary>
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)
        Select Case enmMode
            Case 処理Mode.新規
                mblnFkeyUse(F終了) = False
                mblnFkeyUse(F中止) = True
                mblnFkeyUse(F新規) = False
                mblnFkeyUse(F変更) = False
                mblnFkeyUse(F削除) = False
                mblnFkeyUse(F印刷) = False
                mblnFkeyUse(F検索) = False
                mblnFkeyUse(F実行) = True
                mblnFkeyUse(F担当) = False
                mblnFkeyUse(F設定) = False
            Case 処理Mode.変更, 処理Mode.削除
                mblnFkeyUse(F終了) = False
                mblnFkeyUse(F中止) = True
                mblnFkeyUse(F新規) = False
                mblnFkeyUse(F変更) = False
                mblnFkeyUse(F削除) = False
                mblnFkeyUse(F印刷) = False
                mblnFkeyUse(F検索) = False
                mblnFkeyUse(F実行) = True
                mblnFkeyUse(F担当) = False
                mblnFkeyUse(F設定) = False
        End Select
        ' The new flags are pushed to the footer right away.
        subFkey_Function()

    End Sub

    ''' <summary>
    ''' Checks the operator code shown in the header; with blnCheck False the password is skipped,
    ''' and the whole check is skipped while mblnChk_Cancel is set.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        Dim blnRtn As Boolean
        Dim lngERR_CD As Integer = -14
        ' The error flag starts True and is cleared only by subTANTO_OK, so any path that does not
        ' accept an operator leaves it set.
        mblnERR_On = True
        If mblnChk_Cancel = False Then
            Dim lngCD As Long
            ' The header text is converted to Long here, and the result is the code passed to the
            ' operator lookup.
            lngCD = CntHP.mcntHP_NAME(8)

            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngCD
            blnRtn = gobjTanto.fncTANTO_Check()
            If blnRtn Then
                '-------------------------------------------------------------------------------------------''
                '   簡易チェック（パスワードをチェックしない）
                '-------------------------------------------------------------------------------------------''
                If blnCheck = False Then
                    subTANTO_OK(lngCD)
                Else
                    '-------------------------------------------------------------------------------------------''
                    '   パスワード未設定ならPassチェックしない
                    '-------------------------------------------------------------------------------------------''
                    If gobjTanto.mintPassWord = 0 Then
                        ' A stored password of 0 means no password, so the operator is accepted
                        ' without the dialog.
                        subTANTO_OK(lngCD)
                    Else
                        ' The shared password dialog is shown, and its numeric entry is compared
                        ' with the stored value.
                        gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            subTANTO_OK(lngCD)
                        Else
                            Dim strMSG As String = "パスワードが違います。"
                            strMSG &= mXml画面定義.XmlTANTO & "入力できません"
                            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            mblnERR_On = True
                            fnc検索ByMasterGet(lngERR_CD, Nothing)
                        End If
                    End If
                End If
            Else
                ' An unknown code puts the not-registered text into the header name and then calls
                ' the master search with -14.
                CntHP.mcntHP_NAME(9) = mXml画面定義.XmlTANTO & "未登録"
                mblnERR_On = True
                fnc検索ByMasterGet(lngERR_CD, Nothing)
            End If
        End If

        ' The header is redrawn and the cancel flag cleared on every path, including the skipped
        ' one.
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub
    ''' <summary>
    ''' Accepts an operator: the header shows the code padded to five digits (42 becomes "00042")
    ''' with its name, and the globals that FormClosed saves are updated.
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        '-------------------------------------------------------------------------------------------''
        '　　背面処理（次のＣｕｒｒｅｎｔ-Take）
        '-------------------------------------------------------------------------------------------''
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub

    ''' <summary>
    ''' Checks come first (row count, header keys, duplicate slip, differences or confirmation);
    ''' only then are the transfer data built and handed to gobjIDOTZ, and the result decides the
    ''' footer message or warning.
    ''' </summary>
    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean

        Dim msgs As String = ""
        Dim doubleChek As String = ""
        mblnDoubleAction = True
        ' With exactly one detail row the run stops as incomplete; the cursor has not been changed
        ' yet, so early returns need no reset.
        If mrsMEISAI.MaxMRows = 1 Then '　--　件数チェック
            msgs = "データが完全に入力されていません。 処理を中止します。"
            MessageBox.Show(msgs, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            fnc実行処理 = False
            Exit Function
        End If
        If Not fncCheck_HeddaKeyValue() Then
            Return False
        End If
        If enmMode = 処理Mode.新規 Then
            ' In new mode any existing slip with the same key stops the insert.
            If fncGetDenpCount(True) > 0 Then
                msgs = "既にこの伝票はあります。 新規登録処理を中止します。"
                MessageBox.Show(msgs, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If
        Dim res As DialogResult
        ' A non-zero cost or selling difference always asks, with No as the default; in that case
        ' doubleChek stays empty, so the progress text is just " 実行中・・・".
        If Val(lblTDkei.Text) <> 0 Or Val(lblTUkei.Text) <> 0 Then
            msgs = "原価 又は 売価 で差額があります。" & vbCrLf & _
                   "          よろしいですか？"
            res = MessageBox.Show(msgs, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

            If res = Windows.Forms.DialogResult.No Then
                Return False
            End If
        Else
            ' With no difference, a confirmation is asked only when gblnIni実行chk is on.
            If gblnIni実行chk Then
                Select Case enmMode
                    Case 処理Mode.新規
                        doubleChek = "　新規登録処理　"
                    Case 処理Mode.変更
                        doubleChek = "　変更登録処理　"
                    Case 処理Mode.削除
                        doubleChek = "　削除処理　"
                End Select

                msgs = doubleChek & "を実行してもいよろしいですか？　"
                res = MessageBox.Show(msgs, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If res = Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End If
        End If
        Me.Cursor = Cursors.WaitCursor

        CntFP.mcntFPstrMsg = doubleChek & " 実行中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        ' A negative result from building the transfer data aborts the run and puts the cursor
        ' back.
        If fncMake振替Data(genmMode) < 0 Then
            Me.Cursor = Cursors.Default
            Return False
        End If

        With gobjIDOTZ
            ' The terminal, operator, company and program ID go onto gobjIDOTZ before the insert,
            ' update or delete call.
            .mintTNMTNO = gintIni端末
            .mlngTANTO = fncCheck_CLng(Me.txtTanto.Text)
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID

            .mintM_udt_Max = mrsMEISAI.MaxMRows
            ' The MB count is the last index of mudtMB, one less than its length.
            .mintMB_udt_Max = .mudtMB.Length - 1
            .mintM_Raed_Max = gintReadMax
        End With

        Select Case enmMode
            Case 処理Mode.新規
                ' The return value of the data call becomes the function result through the
                ' function-name variable.
                fnc実行処理 = gobjIDOTZ.FncIdotz_Insert_Syori()
                msgs = "伝票番号 :   " & Me.txtDenp.Text & " を新規登録しました。"
            Case 処理Mode.変更
                fnc実行処理 = gobjIDOTZ.FncIdotz_Update_Syori()
                msgs = "伝票番号 :   " & Me.txtDenp.Text & " を変更登録しました。"
            Case 処理Mode.削除
                fnc実行処理 = gobjIDOTZ.FncIdotz_Delete_Syori()
                msgs = "伝票番号 :   " & Me.txtDenp.Text & " を削除しました。"
        End Select
        ' Success writes the slip message to the footer; failure shows a warning and clears the
        ' footer.
        If fnc実行処理 Then
            CntFP.mcntFPstrMsg = msgs
            CntFP.cntsubFP_Disp(5)
        Else
            msgs = "伝票番号 :   " & Me.txtDenp.Text & " の登録(削除)に失敗しました。"
            MessageBox.Show(msgs, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
        End If
        Me.Cursor = Cursors.Default

    End Function

    ''' <summary>
    ''' Joins an item's fields with commas; numbers are zero-padded to four digits (focus to five)
    ''' and strNewSet is right-aligned to eight characters, so level 1, focus 20 and "1" give
    ''' "0001", "00020" and "       1".
    ''' </summary>
    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String
        Dim stra As String
        stra = udt項目Data.strName
        stra = stra & "," & Format(udt項目Data.intLevel, "0000")
        stra = stra & "," & Format(udt項目Data.intInit, "0000")
        stra = stra & "," & Format(udt項目Data.intIndex, "0000")
        stra = stra & "," & Format(udt項目Data.intTabStop, "0000")
        stra = stra & "," & Format(udt項目Data.intFocus, "00000")
        stra = stra & "," & udt項目Data.strNewSet.PadLeft(8)
        stra = stra & "," & udt項目Data.strMemo1
        stra = stra & "," & udt項目Data.strMemo2
        fncMake1Line = stra
    End Function

    ''' <summary>
    ''' Decomposition shows the downward panel and orange-red text; integration shows the upward
    ''' panel and blue text, and the two message labels describe which side's stock goes down.
    ''' </summary>
    Private Sub rdo分解_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo分解.CheckedChanged
        Me.pnl下へ.Visible = Me.rdo分解.Checked
        Me.pnl上へ.Visible = Not Me.rdo分解.Checked
        If Me.rdo分解.Checked Then
            Me.rdo分解.ForeColor = Color.OrangeRed
            Me.rdo統合.ForeColor = Color.Black
            Me.lblMsg1.Text = "上の商品を 下群の商品に分解します"
            Me.lblMsg2.Text = "上の在庫は 減り、下の在庫が 増えます"
            Me.lblMsg1.ForeColor = Color.OrangeRed
            Me.lblMsg2.ForeColor = Color.OrangeRed
        Else
            Me.rdo分解.ForeColor = Color.Black
            Me.rdo統合.ForeColor = Color.Blue
            Me.lblMsg1.Text = "下の商品群を 上の商品に統合します"
            Me.lblMsg2.Text = "下の在庫は 減り、上の在庫が 増えます"
            Me.lblMsg1.ForeColor = Color.Blue
            Me.lblMsg2.ForeColor = Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Entering the group shows the same prompt that subInitDB leaves at startup.
    ''' </summary>
    Private Sub grpKUBN_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpKUBN.Enter
        CntFP.mcntFPstrMsg = "処理内容（商品の分解／商品の統合）を選択して下さい。マウス 又は ↑↓キー"
        CntFP.cntsubFP_Disp(5)
    End Sub
End Class
