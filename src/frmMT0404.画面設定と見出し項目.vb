' Sets up the MT0404 header screen and handles input in its header key fields: store, staff,
' remarks, process date, slip date and slip number. Field definitions go from an XML file into
' gudt項目Data, indexed by KeyCtrl. From there they set each field's visibility, tab order, initial
' value, first focus and the guide message shown in the function panel. mctrlKey maps the same
' KeyCtrl indices to the textboxes, so subInit_HeadPanel must fill it before the init, focus or
' check routines run. The shared flag mblnChk_Cancel is raised while code sets values or moves
' focus, and cleared right after.
Imports GrapeCity.Win.ElTabelle
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class frmMT0404
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads mXml画面定義 throughout, so subXml_画面定義_Read must have filled it first; with it still
    ''' Nothing the first property access throws.
    ''' </summary>
    Private Sub subInit_HeadPanel()

        With CntHP
            .mcntHP_Init()          'ﾍｯﾀﾞ表示部初期化
            .mcntHP_NAME(0) = mXml画面定義.XmlTitle
            .mcntHP_NAME(1) = gstrName
            .mcntHP_NAME(2) = gstrVER
            .mcntHP_NAME(3) = mXml画面定義.XmlTENPO & "番号:"
            .mcntHP_NAME(4) = gintIni店舗.ToString
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = gintIni端末.ToString
            .mcntHP_NAME(7) = mXml画面定義.XmlTANTO & ":"
            .mcntHP_NAME(8) = glngIni担当者.ToString
        End With

        With Me
            .MaximizeBox = False                            '最大ボタン無効
            .MinimizeBox = False                            '最小ボタン無効
            .ControlBox = False                             'コントロールメニューボックス表示無
            .StartPosition = FormStartPosition.CenterScreen 'スクリーン上の中央
            .KeyPreview = True                              'キーボード
            ' The window title strips all spaces from the XML title, so a title of "在庫 移動" becomes
            ' "MT0404 在庫移動".
            .Text = "MT0404 " & Replace(.CntHP.mcntHP_NAME(0), " ", "")     'フォームタイトル
            .FormBorderStyle = FormBorderStyle.Fixed3D
            .lbl処理区分.BorderStyle = BorderStyle.None
        End With

        With Me
            ' Each Tag holds the field's KeyCtrl index, which KeyControl_GotFocus converts back
            ' with CInt to pick that field's guide message.
            .txtTenpo.Tag = KeyCtrl.店舗                          'Nns用コントロール定義
            .txtTanto.Tag = KeyCtrl.担当者
            .txtBiko.Tag = KeyCtrl.備考
            .txtSDate.Tag = KeyCtrl.処理日付
            .txtDDate.Tag = KeyCtrl.伝票日付
            .txtDenp.Tag = KeyCtrl.伝票番号

            ' Filling mctrlKey lets every loop from KeyCtrl.店舗 to KeyCtrl.伝票番号 reach the matching
            ' textbox by index.
            mctrlKey(KeyCtrl.店舗) = .txtTenpo
            mctrlKey(KeyCtrl.担当者) = .txtTanto
            mctrlKey(KeyCtrl.備考) = .txtBiko
            mctrlKey(KeyCtrl.処理日付) = .txtSDate
            mctrlKey(KeyCtrl.伝票日付) = .txtDDate
            mctrlKey(KeyCtrl.伝票番号) = .txtDenp
        End With
    End Sub

    ''' <summary>
    ''' Of the keys set here, only index 0, 終了 and 担当 start enabled. The rest stay off until mode
    ''' handling such as sub処理区分Fkey設定 changes them.
    ''' </summary>
    Private Sub subInit_FuncPanel( _
                                ByRef blnFkeyUse() As Boolean _
                                  )
        Dim Idx As Integer
        With CntFP
            .mcntFP_Init()          'ﾌｧﾝｸｼｮﾝ表示部初期化
            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(F終了) = True     'F1 終了
            .mcntFPstrL_NAME(F終了) = "F1"
            .mcntFPstrB_NAME(F終了) = "終了"
            .mcntFPcolBColor(F終了) = Color.LightCoral
            .mcntFPcolFColor(F終了) = Color.Black

            .mcntFPintF_FUNC(F中止) = False     'F3 中止
            .mcntFPstrL_NAME(F中止) = "F3"
            .mcntFPstrB_NAME(F中止) = "中止"
            .mcntFPcolBColor(F中止) = Color.LightPink
            .mcntFPcolFColor(F中止) = Color.Red

            .mcntFPintF_FUNC(Fフリー) = False     'F5
            .mcntFPstrL_NAME(Fフリー) = "F5"
            .mcntFPstrB_NAME(Fフリー) = ""
            .mcntFPcolBColor(Fフリー) = gcolBフリー
            .mcntFPcolFColor(Fフリー) = gcolFフリー

            .mcntFPintF_FUNC(F新規) = False     'F6 新規
            .mcntFPstrL_NAME(F新規) = "F6"
            .mcntFPstrB_NAME(F新規) = "新規"
            .mcntFPcolBColor(F新規) = gcolB新規
            .mcntFPcolFColor(F新規) = gcolF新規

            .mcntFPintF_FUNC(F変更) = False     'F7 変更
            .mcntFPstrL_NAME(F変更) = "F7"
            .mcntFPstrB_NAME(F変更) = "変更"
            .mcntFPcolBColor(F変更) = gcolB変更
            .mcntFPcolFColor(F変更) = gcolF変更

            .mcntFPintF_FUNC(F削除) = False     'F8 削除
            .mcntFPstrL_NAME(F削除) = "F8"
            .mcntFPstrB_NAME(F削除) = "削除"
            .mcntFPcolBColor(F削除) = gcolB削除
            .mcntFPcolFColor(F削除) = gcolF削除

            .mcntFPintF_FUNC(F印刷) = False     'F9 印刷
            .mcntFPstrL_NAME(F印刷) = "F9"
            .mcntFPstrB_NAME(F印刷) = "印刷"
            .mcntFPcolBColor(F印刷) = gcolB印字
            .mcntFPcolFColor(F印刷) = gcolF印字

            .mcntFPintF_FUNC(F検索) = False      'F11 検索
            .mcntFPstrL_NAME(F検索) = "F11"
            .mcntFPstrB_NAME(F検索) = "検索"
            .mcntFPcolBColor(F検索) = Color.LightGray
            .mcntFPcolFColor(F検索) = Color.Black

            .mcntFPintF_FUNC(F実行) = False      'F12 実行
            .mcntFPstrL_NAME(F実行) = "F12"
            .mcntFPstrB_NAME(F実行) = "実行"
            .mcntFPcolBColor(F実行) = Color.WhiteSmoke
            .mcntFPcolFColor(F実行) = Color.DarkGreen

            ' 担当 and 設定 take labels "F1 " and "F5 " with a trailing space, distinct from the plain
            ' "F1" and "F5" of 終了 and フリー.
            .mcntFPintF_FUNC(F担当) = True      'F担当
            .mcntFPstrL_NAME(F担当) = "F1 "
            .mcntFPstrB_NAME(F担当) = mXml画面定義.XmlTANTO  '担当
            .mcntFPcolBColor(F担当) = Color.LightGray
            .mcntFPcolFColor(F担当) = Color.Black

            .mcntFPintF_FUNC(F設定) = False      '設定
            .mcntFPstrL_NAME(F設定) = "F5 "
            .mcntFPstrB_NAME(F設定) = "設定"    '設定
            .mcntFPcolBColor(F設定) = Color.LightGray
            .mcntFPcolFColor(F設定) = Color.Black

            ' Copies the panel's enable flags into the caller's array for indices 1 to 24 only, so
            ' the array needs an upper bound of at least 24; index 0 is not copied.
            For Idx = 1 To 24
                blnFkeyUse(Idx) = .mcntFPintF_FUNC(Idx)
            Next
        End With

    End Sub
    ''' <summary>
    ''' Applies the same editing behaviour to both grids, mrsMEISAI and mrs1Line, and records the
    ''' x-boundaries of two mrsMEISAI columns for use by the rest of the form.
    ''' </summary>
    Private Sub subSet_MrsPropaty()
        Dim Template As GrapeCity.Win.ElTabelle.Template
        Dim alnKey() As GrapeCity.Win.ElTabelle.MKeyAction
        Dim intKey() As Integer

        With Me.mrsMEISAI
            '行色設定
            Dim colPattern(1) As Color
            colPattern(0) = Color.White
            ' Rows alternate between white and a light cyan built from RGB C0, FF, FF.
            colPattern(1) = Color.FromArgb(&HC0, &HFF, &HFF)
            .AlternateMRowColor = True

            .MRowColorPattern = colPattern

            ' One action array maps Enter to the grid's Enter action in both grids, and F4 gets a
            ' separate array holding -1.
            ReDim alnKey(0)
            alnKey(0) = MKeyAction.Enter
            .Shortcuts.Add(Keys.Enter, alnKey)      'Entety(Tab)

            Me.mrs1Line.Shortcuts.Add(Keys.Enter, alnKey)      'Entety(Tab)

            ReDim intKey(0)
            intKey(0) = -1  'イベントコードを通知しない
            .Shortcuts.Add(Keys.F4, intKey)      '無効
            Me.mrs1Line.Shortcuts.Add(Keys.F4, intKey)      '無効

            .KeepHighlighted = False    'ﾌｫｰｶｽ消失までハイライト表示させておく
            .EditType = EditType.OverwriteCell  '上書き
            .HighlightEditText = True   '文字列強調
            .ExitOnArrows = True  'カーソルキー
            .AllowUserToAddMRows = False    '行追加禁止

            ' When gintIni下代表示 is 0, cells 4 and 5 of template row 1 are blanked and cell (4,1)
            ' cannot be activated. That template then goes to both grids, and their headers and
            ' the two total labels are hidden or cleared as well.
            If gintIni下代表示 = 0 Then
                Template = mrsMEISAI.Template
                Template.Cells(4, 1).CanActivate = False
                Template.Cells(4, 1).Text = ""
                Template.Cells(5, 1).Text = ""
                mrsMEISAI.Template = Template

                mrsMEISAI.ColumnHeaders(4, 1).Value = ""
                mrsMEISAI.ColumnHeaders(5, 1).Value = ""

                Me.mrs1Line.Template = Template
                mrs1Line.ColumnHeaders(4, 1).Value = ""
                mrs1Line.ColumnHeaders(5, 1).Value = ""

                lblDKEI.Visible = False
                lblTDkei.Visible = False
            End If

            ' Column boundaries are cumulative widths from header row 0, starting after the row
            ' header. Row header 30 and columns of 100, 50, 40, 60 and 80 give JAN 30 to 130 and
            ' BUMON 280 to 360. Clearing cells above does not change these widths.
            Dim iX As Integer = .RowHeaders.GetColumnWidth(0) 'Rowheaderの幅 
            Me.mintPosX1_mrsJAN = iX
            Me.mintPosX2_mrsJAN = Me.mintPosX1_mrsJAN + .ColumnHeaders(0, 0).Size.Width
            Me.mintPosX1_mrsBUMON = Me.mintPosX2_mrsJAN + .ColumnHeaders(1, 0).Size.Width
            Me.mintPosX1_mrsBUMON = Me.mintPosX1_mrsBUMON + .ColumnHeaders(2, 0).Size.Width
            Me.mintPosX1_mrsBUMON = Me.mintPosX1_mrsBUMON + .ColumnHeaders(3, 0).Size.Width
            Me.mintPosX2_mrsBUMON = Me.mintPosX1_mrsBUMON + .ColumnHeaders(4, 0).Size.Width

        End With

        With Me.mrs1Line
            .KeepHighlighted = False    'ﾌｫｰｶｽ消失までハイライト表示させておく
            .EditType = EditType.OverwriteCell  '上書き
            .HighlightEditText = True   '文字列強調
            .ExitOnArrows = True  'カーソルキー
            .AllowUserToAddMRows = False    '行追加禁止
        End With

    End Sub
    ''' <summary>
    ''' Deserializes the screen definition file at gstrAPL_PATH &amp; C_FILE_MyXML, using the system
    ''' default encoding, then maps it into gudt項目Data and applies it to the controls.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        Dim fns As String = gstrAPL_PATH & C_FILE_MyXML

        Dim xsr As New XmlSerializer(GetType(XmlData))
        'ファイルを開く
        Dim reader As New StreamReader(fns, System.Text.Encoding.Default)
        Try
            'デシリアライズ
            mXml画面定義 = CType(xsr.Deserialize(reader), XmlData)
            'ファイルを閉じる
            reader.Close()
            ' The mapping must come before sub画面項目セット処理, which reads intLevel, intIndex and
            ' intTabStop from gudt項目Data.
            subXml_to_項目Data()
            sub画面項目セット処理()
        Catch ex As Exception
            ' The reader is created before the Try, so an error while opening the file reaches the
            ' caller. This handler covers deserialization and the field mapping, including a CInt
            ' failure or too few items in one field definition.
            reader.Close()
            'ファイル読込みエラー処理
            Dim strWARNING As String = "運用設定情報の取得エラー" & vbCrLf & _
                                          "プログラムを終了します"
            ' After the message, End stops the whole application at once, with no further form
            ' events.
            MessageBox.Show(strWARNING, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Slots 0 and 1 take the title and printer names; each key field fills its own KeyCtrl slot
    ''' from one comma-separated XML string.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '画面タイトル
        gudt項目Data(0).strName = mXml画面定義.XmlTitle
        'マイプリンタ
        gudt項目Data(1).strName = mXml画面定義.XmlMyPrinter

        Dim Data() As String

        Data = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(Data, KeyCtrl.店舗)

        Data = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(Data, KeyCtrl.担当者)

        Data = Split(mXml画面定義.Xml備考, ",")
        sub各項目定義変換処理(Data, KeyCtrl.備考)

        Data = Split(mXml画面定義.Xml処理日付, ",")
        sub各項目定義変換処理(Data, KeyCtrl.処理日付)

        Data = Split(mXml画面定義.Xml伝票日付, ",")
        sub各項目定義変換処理(Data, KeyCtrl.伝票日付)

        Data = Split(mXml画面定義.Xml伝票番号, ",")
        sub各項目定義変換処理(Data, KeyCtrl.伝票番号)

    End Sub
    ''' <summary>
    ''' Needs at least nine comma-separated items, and items 1 to 5 must convert with CInt,
    ''' otherwise it throws. For example, "店舗,1,0,1,1,1,,店舗を入力," gives level 1, init 0, index 1, tab
    ''' 1, focus 1, an empty new value and memo1 "店舗を入力".
    ''' </summary>
    Private Sub sub各項目定義変換処理( _
                                ByVal strData() As String, _
                                ByVal intI As Integer _
                                  )
        Dim idx As Integer
        idx = intI
        ' The name is stored untrimmed; subSet画面項目属性 trims it when putting it on the label.
        gudt項目Data(idx).strName = strData(0)                            '項目名
        gudt項目Data(idx).intLevel = CInt(strData(1))                     '項目レベル
        gudt項目Data(idx).intInit = CInt(strData(2))                      '初期化 
        gudt項目Data(idx).intIndex = CInt(strData(3))                     'Index  
        gudt項目Data(idx).intTabStop = CInt(strData(4))                   'タブ   
        gudt項目Data(idx).intFocus = CInt(strData(5))                     'フォーカス
        gudt項目Data(idx).strNewSet = strData(6).Trim                     '新規入力時初期値
        gudt項目Data(idx).strMemo1 = strData(7).Trim.TrimEnd()            'Fkeyコメント１
        gudt項目Data(idx).strMemo2 = strData(8).TrimEnd()                 '予備          
    End Sub
    ''' <summary>
    ''' Pairs each KeyCtrl slot with its caption label, its input box and, for store and staff only,
    ''' the label that shows the looked-up name.
    ''' </summary>
    Private Sub sub画面項目セット処理()
        With Me
            '  Labelデータ         ,     ﾃｷｽﾄボックス             , コメント Label
            subSet画面項目属性(KeyCtrl.店舗, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            subSet画面項目属性(KeyCtrl.担当者, .lblTantoCD, .txtTanto, .lblTantoNM)
            subSet画面項目属性(KeyCtrl.備考, .lblBiko, .txtBiko)
            subSet画面項目属性(KeyCtrl.処理日付, .lblSDate, .txtSDate)
            subSet画面項目属性(KeyCtrl.伝票日付, .lblDDate, .txtDDate)
            subSet画面項目属性(KeyCtrl.伝票番号, .lblDenp, .txtDenp)
        End With
    End Sub
    ''' <summary>
    ''' Hides all the given controls first, then shows them again only when the slot's intLevel is
    ''' above zero. A level of 0 or less therefore leaves the field hidden, with its tab settings
    ''' untouched.
    ''' </summary>
    Private Sub subSet画面項目属性( _
                        ByVal intI As Integer, _
                        ByVal lbl項目名 As Label, _
                        ByVal NnsTxt As Control, _
                        Optional ByVal lblコメント As Label = Nothing _
                                  )

        If Not lbl項目名 Is Nothing Then lbl項目名.Visible = False  'OFF
        NnsTxt.Visible = False
        If Not lblコメント Is Nothing Then lblコメント.Visible = False

        Dim Idx As Integer
        Idx = intI
        If 0 < gudt項目Data(Idx).intLevel Then
            If Not lbl項目名 Is Nothing Then lbl項目名.Visible = True 'ON
            NnsTxt.Visible = True
            If Not lbl項目名 Is Nothing Then lbl項目名.Text = Trim(gudt項目Data(Idx).strName) '項目名称
            NnsTxt.TabIndex = gudt項目Data(Idx).intIndex
            ' The integer converts implicitly, so 0 turns the tab stop off and any other value
            ' turns it on.
            NnsTxt.TabStop = gudt項目Data(Idx).intTabStop
            If Not lblコメント Is Nothing Then lblコメント.Visible = True   'ON
        End If

    End Sub
    ''' <summary>
    ''' Handles Enter only, and what it does depends on genmMode. In 新規 mode it checks and locks the
    ''' header, then moves into the line grid. In 変更 or 削除 mode it loads and shows an existing slip.
    ''' </summary>
    Private Sub txtDenp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDenp.KeyDown
        Dim strErrMsg As String = ""

        If e.KeyCode <> Keys.Enter Then Exit Sub 'Enterキー以外は処理しない

        Select Case genmMode
            Case 処理Mode.新規
                ' A blank slip number is filled from gobjCommDB.mintIdotzSEQ_999, read just after
                ' pfcGetIdotzSEQ_999 is called.
                If txtDenp.Text = "" Then
                    gobjCommDB.pfcGetIdotzSEQ_999()
                    txtDenp.Text = gobjCommDB.mintIdotzSEQ_999.ToString
                    txtDenp.Refresh()
                End If
                If fncCheck_HeddaKeyValue() = False Then Exit Sub '見出し項目の必須をチェック
                ' A count above zero from fncGetDenpCount(True) stops entry, so an existing slip
                ' number is never reused for a new slip.
                If 0 < fncGetDenpCount(True) Then   'Trueの時のレコード件数取得
                    strErrMsg = "既にこの伝票はあります。" & _
                                    " 処理を中止します。"
                    Call MessageBox.Show( _
                        strErrMsg, _
                       "確認", _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Exclamation _
                       )
                    Exit Sub
                End If

                With Me
                    .txtTenpo.Enabled = False
                    .cboTenpo.Enabled = False
                    ' Setting Visible to Checked leaves only the selected one of 分解 and 統合 visible
                    ' once entry starts.
                    .rdo分解.Visible = .rdo分解.Checked
                    .rdo統合.Visible = .rdo統合.Checked
                End With
                ' Raises a zero row limit to one before the grid is focused and InsertMRows is
                ' sent, then the cursor is moved one cell left.
                If mrs1Line.MaxMRows = 0 Then
                    mrs1Line.MaxMRows = 1
                End If
                Call sub処理区分Fkey設定(genmMode)
                mrs1Line.Focus()
                mrs1Line.KeyAction(MKeyAction.InsertMRows)  'Insert
                mrs1Line.KeyAction(MKeyAction.MoveToLeftCell)  '一つ左に

            Case 処理Mode.変更, 処理Mode.削除

                ' Uses the lighter search check, which allows a blank staff or slip date. The slip
                ' is shown only when fncGet_1伝票(False) returns True.
                If fncCheck_HeddaKey検索() = False Then Exit Sub '必須項目が入力されているかチェック

                If fncGet_1伝票(False) Then
                    Call sub表示_1伝票()
                End If

        End Select
    End Sub
    ''' <summary>
    ''' After validation, the name label is refreshed from gdtbTENPO using the numeric form of the
    ''' typed code.
    ''' </summary>
    Private Sub txtTenpo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.Validated
        lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
        lblTenpoNM.Refresh()

    End Sub
    Private Sub txtTanto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTanto.Validated
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
        lblTantoNM.Refresh()
    End Sub
    ''' <summary>
    ''' Looks up the name for the text in the sender box, which must be an NnsTextBox or CType
    ''' throws. Returns 1 when found and -1 when the table gives 未登録. It returns 0 when skipped or
    ''' blank, and strNM is written only when found. mblnERR_On starts True and is cleared only by a
    ''' found name, or by 未登録 when bln未登録_許可 is True.
    ''' </summary>
    Private Function fncGetNM( _
                        ByVal bln未登録_許可 As Boolean, _
                        ByVal sender As Object, _
                        ByRef strNM As String, _
                        ByVal dtb As DataTable _
                        ) As Integer
        Dim obj As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
        Dim strKeyValue As Object
        Dim strNM_temp As String = ""
        fncGetNM = 0

        mblnERR_On = True
        ' This empty branch skips all checks when a cancel is pending or the box already reports
        ' an error, returning 0 with mblnERR_On left True.
        If mblnChk_Cancel Or obj.NnsErrValue Then '左端項目を例外処理するとき使用する
        ElseIf obj.Text = "" Then
            obj.Focus()
            mblnERR_On = True
        Else
            strKeyValue = obj.Text
            strNM_temp = fncGetNM_MyTable(dtb, strKeyValue)

            If strNM_temp <> "未登録" Then
                obj.Text = strKeyValue.ToString
                mblnERR_On = False
                strNM = strNM_temp
                fncGetNM = 1    '正常終了
            Else
                fncGetNM = -1   ': 未登録
                If bln未登録_許可 Then
                    mblnERR_On = False
                Else
                    '未登録時
                    obj.SelectAll()
                    obj.Focus()
                    mblnERR_On = True
                End If
            End If
        End If

        ' Clearing the flag here means one raised mblnChk_Cancel covers a single call only.
        mblnChk_Cancel = False
    End Function
    ''' <summary>
    ''' Resets each key field whose intInit is above zero, or every field when bln初期化 is True;
    ''' fields that meet neither condition keep their current text.
    ''' </summary>
    Private Sub subInit_KeyControl( _
                                    ByVal bln初期化 As Boolean _
                                  )

        Dim Idx As Integer
        For Idx = KeyCtrl.店舗 To KeyCtrl.伝票番号
            If 0 < gudt項目Data(Idx).intInit Or bln初期化 Then
                mblnChk_Cancel = True 'GotFocusイベントでの初期化を無効
                Select Case Idx
                    Case KeyCtrl.店舗
                        ' 99999 means no process store is set, so the terminal's own store is used
                        ' instead; with 99999 and gintIni店舗 = 12, the box shows "12".
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(Idx).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(Idx).Text = gintIni店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
                        End If
                    Case KeyCtrl.担当者
                        mctrlKey(Idx).Text = glngIni担当者.ToString
                        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
                    Case KeyCtrl.処理日付, KeyCtrl.伝票日付
                        ' A new value that converts to 0 leaves the date blank; any other value
                        ' puts today's date in yyyy/MM/dd form.
                        If fncCheck_CInt(gudt項目Data(Idx).strNewSet) = 0 Then
                            mctrlKey(Idx).Text = ""
                        Else
                            mctrlKey(Idx).Text = Format(Today, "yyyy/MM/dd")
                        End If
                    Case Else
                        mctrlKey(Idx).Text = gudt項目Data(Idx).strNewSet '新規入力時初期値
                End Select
            End If
        Next
        mblnChk_Cancel = False
    End Sub
    ''' <summary>
    ''' Focuses the first field, in KeyCtrl order, whose intFocus is above zero, or the store box
    ''' when none is. mblnChk_Cancel stays raised only while focus moves.
    ''' </summary>
    Private Sub subSetFocus_KeyControl()
        Dim Idx As Integer
        mblnChk_Cancel = True
        For Idx = KeyCtrl.店舗 To KeyCtrl.伝票番号
            Select Case gudt項目Data(Idx).intFocus
                Case Is > 0
                    mctrlKey(Idx).Focus()
                    mblnChk_Cancel = False
                    Exit Sub
            End Select
        Next

        mctrlKey(KeyCtrl.店舗).Focus()
        mblnChk_Cancel = False

    End Sub
    ''' <summary>
    ''' Three checks in order: a blank in any field but remarks, then store and staff codes missing
    ''' from their tables, then a slip number of zero. Each of the first two shows a message and
    ''' focuses the failing field.
    ''' </summary>
    Private Function fncCheck_HeddaKeyValue() As Boolean
        Dim Idx As Integer
        Dim strMsg As String = ""

        For Idx = KeyCtrl.店舗 To KeyCtrl.伝票番号
            If Idx = KeyCtrl.備考 Then Continue For '備考は必須項目チェックをしない
            If mctrlKey(Idx).Text = "" Then
                Select Case Idx
                    Case KeyCtrl.店舗
                        strMsg = mXml画面定義.XmlTENPO & "番号の入力がありません"
                    Case KeyCtrl.担当者
                        strMsg = mXml画面定義.XmlTANTO & "の入力がありません"
                    Case KeyCtrl.処理日付
                        strMsg = "処理日の入力がありません"
                    Case KeyCtrl.伝票日付
                        strMsg = "伝票日付の入力がありません"
                    Case KeyCtrl.伝票番号
                        strMsg = "伝票番号の入力がありません"
                End Select
                ' Exit For leaves Idx on the first blank field, which the Focus call below relies
                ' on.
                Exit For
            End If
        Next
        If strMsg <> "" Then
            Call MessageBox.Show( _
                        strMsg, _
                        "確認", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation _
                        )
            mctrlKey(Idx).Focus()
            Return False    '失敗終了
        End If

        If strMsg = "" Then
            ' CInt needs numeric text here; this step is reached only when both boxes are
            ' non-blank.
            If "未登録" = fncGetNM_MyTable(gdtbTENPO, CInt(txtTenpo.Text)) Then
                strMsg = mXml画面定義.XmlTENPO & "番号の登録がありません"
                Idx = KeyCtrl.店舗
            End If
        End If
        If strMsg = "" Then
            If "未登録" = fncGetNM_MyTable(gdtbTANTO, CInt(txtTanto.Text)) Then
                strMsg = mXml画面定義.XmlTANTO & "番号の登録がありません"
                Idx = KeyCtrl.担当者
            End If
        End If
        If strMsg <> "" Then
            Call MessageBox.Show( _
                        strMsg, _
                        "確認", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation _
                        )
            mctrlKey(Idx).Focus()
            Return False    '失敗終了
        End If

        ' A slip number such as "0000" converts to 0 and fails without any message, so the caller
        ' simply stops.
        If CInt(mctrlKey(KeyCtrl.伝票番号).Text.Trim) = 0 Then Return False

        Return True     '成功終了


    End Function
    ''' <summary>
    ''' Same blank-field pass as fncCheck_HeddaKeyValue, except that staff and slip date may be
    ''' empty. It does no table lookups and does not check for a zero slip number.
    ''' </summary>
    Private Function fncCheck_HeddaKey検索() As Boolean
        Dim Idx As Integer
        Dim strMsg As String = ""

        For Idx = KeyCtrl.店舗 To KeyCtrl.伝票番号
            If Idx = KeyCtrl.備考 Then Continue For '備考は必須項目チェックをしない
            If mctrlKey(Idx).Text = "" Then
                Select Case Idx
                    Case KeyCtrl.店舗
                        strMsg = mXml画面定義.XmlTENPO & "番号の入力がありません"
                    Case KeyCtrl.担当者
                        ' Inside the Select this moves on to the next field rather than leaving
                        ' the loop, so the blank is ignored.
                        Continue For '担当者はなくてもよい
                    Case KeyCtrl.処理日付
                        strMsg = "処理日の入力がありません"
                    Case KeyCtrl.伝票日付
                        Continue For '伝票日付なくてもよい
                    Case KeyCtrl.伝票番号
                        strMsg = "伝票番号の入力がありません"
                End Select
                Exit For
            End If
        Next
        If strMsg <> "" Then
            Call MessageBox.Show( _
                        strMsg, _
                        "確認", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation _
                        )
            mctrlKey(Idx).Focus()
            Return False    '失敗終了
        End If

        Return True     '成功終了

    End Function

    ''' <summary>
    ''' gblnFlgGuidMsg残す is a one-shot switch: when set, it is cleared and the current guide message
    ''' stays. Otherwise the field's memo1 is shown in the function panel.
    ''' </summary>
    Private Sub KeyControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.GotFocus, txtTanto.GotFocus, txtDenp.GotFocus, txtDDate.GotFocus, txtSDate.GotFocus, txtBiko.GotFocus

        Dim intIdx As Integer
        If gblnFlgGuidMsg残す Then
            gblnFlgGuidMsg残す = False '処理終了
            Exit Sub
        End If

        intIdx = CInt(CType(sender, Control).Tag)

        CntFP.mcntFPstrMsg = gudt項目Data(intIdx).strMemo1
        CntFP.cntsubFP_Disp(5)

    End Sub

    ''' <summary>
    ''' Home opens the master search with event 3; a result above -1 replaces the code, otherwise
    ''' the name label is looked up again from the existing text.
    ''' </summary>
    Private Sub txtTenpo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTenpo.KeyDown
        Dim intイベント As Integer
        Dim lng検索結果 As Long

        If e.KeyCode = Keys.Home Then
            intイベント = 3
            lng検索結果 = fnc検索ByMasterGet(intイベント, lblTenpoNM)
            If -1 < lng検索結果 Then
                txtTenpo.Text = lng検索結果.ToString
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
        End If
        ' The label refresh runs on every key, not only on Home.
        lblTenpoNM.Refresh()

    End Sub

    ''' <summary>
    ''' Also runs when the store caption is clicked. It does nothing once the store box is disabled
    ''' for a started slip. A found code moves focus to staff; otherwise focus stays on store.
    ''' </summary>
    Private Sub txtTenpo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.DoubleClick, lblTenpoCD.Click
        Dim intイベント As Integer
        Dim lng検索結果 As Long

        intイベント = 3
        If txtTenpo.Enabled = False Then Exit Sub
        lng検索結果 = fnc検索ByMasterGet(intイベント, lblTenpoNM)
        If -1 < lng検索結果 Then
            txtTenpo.Text = lng検索結果.ToString
            txtTanto.Focus()
        Else
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            txtTenpo.Focus()
        End If
        lblTenpoNM.Refresh()

    End Sub

    ''' <summary>
    ''' Same as the store search but with event 14 and gdtbTANTO, and here the label refresh happens
    ''' only inside the Home branch.
    ''' </summary>
    Private Sub txtTanto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTanto.KeyDown
        Dim intイベント As Integer
        Dim lng検索結果 As Long

        If e.KeyCode = Keys.Home Then
            intイベント = 14
            lng検索結果 = fnc検索ByMasterGet(intイベント, lblTantoNM)
            If -1 < lng検索結果 Then
                txtTanto.Text = lng検索結果.ToString
            Else
                lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            End If
            lblTantoNM.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Also runs when the staff caption is clicked; a found code moves focus on to remarks.
    ''' </summary>
    Private Sub txtTanto_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTanto.DoubleClick, lblTantoCD.Click
        Dim intイベント As Integer
        Dim lng検索結果 As Long

        intイベント = 14
        If txtTanto.Enabled = False Then Exit Sub
        lng検索結果 = fnc検索ByMasterGet(intイベント, lblTantoNM)
        If -1 < lng検索結果 Then
            txtTanto.Text = lng検索結果.ToString
            txtBiko.Focus()
        Else
            lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            txtTanto.Focus()
        End If
        lblTantoNM.Refresh()

    End Sub

    ''' <summary>
    ''' Each time the list opens, the name label's width is added to the combo's current width
    ''' again.
    ''' </summary>
    Private Sub cboTenpo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDown
        cboTenpo.Width += lblTenpoNM.Width
    End Sub

End Class
