''' <summary>
''' 組替入力 共通モジュール（起動・グローバル変数・マスタ読込）
''' </summary>
Module modMT0404

#Region "列挙・構造体"
    Public Enum 処理Mode
        新規
        変更
        削除
    End Enum

    ''' <summary>キー項目（gudt項目Data の Index）</summary>
    Public Enum KeyCtrl
        店舗 = 2
        担当者 = 3
        備考 = 4
        処理日付 = 5
        伝票日付 = 6
        伝票番号 = 7
    End Enum

    ''' <summary>運用設定の項目定義</summary>
    Public Structure 項目
        Dim strName As String
        Dim intLevel As Integer
        Dim intInit As Integer
        Dim intIndex As Integer
        Dim intTabStop As Integer
        Dim intFocus As Integer
        Dim strNewSet As String
        Dim strMemo1 As String
        Dim strMemo2 As String
    End Structure

    ''' <summary>マスタ単価（変更前の値）</summary>
    Public Structure 単価
        Dim decDKIN As Decimal
        Dim decUKIN As Decimal
        Dim decDKINS As Decimal
        Dim decUKINS As Decimal
    End Structure
#End Region

#Region "オブジェクト"
    ''' <summary>
    ''' fncStartMain reads its settings and its connection, so this must be set before that call; if
    ''' it is Nothing, the access throws inside the Try and fncStartMain returns False.
    ''' </summary>
    Public gobjCommDB As clsCommDB.mclsCommDB
    Public gobjIDOTZ As clsIDOT.ClsIDOT
    Public gobjSYOHN As clsSYOHN.mclsSYOHN
    Public gobjBumon As clsBUMON.mclsBUMON
    Public gobjTanto As clsTANTO.clsTANTO
    Public gobjPassWord As FrmPassWard.frmPassW
    Public gFrmMs_Get As clsMasterGet.FrmMs_Get
    Public gobj共通JAN As cls共通JAN
    Public mobjDENP_Get As FrmDENP_GET
    Public mFrmMCalender As FrmMCalender
#End Region

#Region "データ"
    Public gudtMeisai() As clsIDOT.ClsIDOT.Data_M
    Public gudtIniValue() As 単価
    ''' <summary>
    ''' The upper bound 7 gives eight slots, 0 through 7, so every KeyCtrl value from 2 to 7 indexes
    ''' a valid slot; slots 0 and 1 are not named by KeyCtrl.
    ''' </summary>
    Public gudt項目Data(7) As 項目
    Public genmMode As 処理Mode
    Public gintReadMax As Integer
    Public gblnFlgGuidMsg残す As Boolean
    Public gdtbTENPO As DataTable
    Public gdtbTANTO As DataTable
    Public gdtbBUMON As DataTable
#End Region

#Region "表示色・メッセージ"
    ''' <summary>
    ''' Background (B) and foreground (F) colours are paired per state: new, change, delete, print
    ''' and free.
    ''' </summary>
    Public gcolB新規 As Color = Color.FromArgb(192, 255, 192)
    Public gcolF新規 As Color = Color.DarkGreen
    Public gcolB変更 As Color = Color.FromArgb(255, 255, 192)
    Public gcolF変更 As Color = Color.Blue
    Public gcolB削除 As Color = Color.FromArgb(255, 192, 192)
    Public gcolF削除 As Color = Color.Red
    Public gcolB印字 As Color = Color.LightGray
    Public gcolF印字 As Color = Color.Black
    Public gcolBフリー As Color = Color.LightGray
    Public gcolFフリー As Color = Color.Black

    Public gstr新規処理 As String = "新規登録"
    Public gstr変更処理 As String = "変更登録"
    Public gstr削除処理 As String = "削除"
    Public gstrMsg商品未登録 As String = "商品 未登録"
    Public gstrMsg店舗未登録 As String = "店舗 未登録"
    Public gstrMsg担当者未登録 As String = "担当者 未登録"
    Public gstrMsg部門未登録 As String = "部門 未登録"
    Public gstrMsg部門扱い As String = "部門扱い"
    Public gstrMsg税区分不正 As String = "税区分が正しくありません"
#End Region

#Region "起動情報"
    ''' <summary>
    ''' Trailing backslashes and slashes are removed, so the path never ends in a separator and
    ''' callers add their own.
    ''' </summary>
    Public gstrAPL_PATH As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    Public gstrName As String = ""
    Public gstrVER As String = ""
    Public gstrPGMID As String = "MT0404"

    ''' <summary>
    ''' These are filled by fncStartMain from the XML settings, and each numeric value goes through
    ''' fncCheck_CInt or fncCheck_CLng.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gintIni端末 As Integer
    Public gintIni処理店舗 As Integer
    Public gintIni下代表示 As Integer
    Public gintIni伝票変更Pass As Integer
    Public gintIni伝票削除Pass As Integer
    Public gintIniSuperPassWord As Integer
    Public glngIni担当者 As Long
    Public gintIni担当Level As Integer
    Public gblnIni実行chk As Boolean
    Public gstrIniCSV_WRITE_PATHLast As String = ""

    ''' <summary>
    ''' These are filled by fncInitDB from SETMF; gdec税率 below is filled from TAXMF.
    ''' </summary>
    Public gbln数量小数桁 As Boolean
    Public gint小数端数計算 As Integer
    Public gint端数処理 As Integer
    Public gintSyohnTenpoLock As Integer
    Public gblnEnableBumon As Boolean
    ''' <summary>税率(%)　税区分 0:課税 1:給対食 2:非課税</summary>
    Public gdec税率(2) As Decimal
#End Region

    Sub Main()
        ' Application.Run blocks until the form closes, so the program ends when that form closes.
        Application.Run(New frmMT0404)
    End Sub

    ''' <summary>
    ''' 初期設定の取得、オブジェクト生成、DB接続　False:プログラム終了
    ''' </summary>
    Public Function fncStartMain() As Boolean
        ' Any failure in reading the settings, creating the objects, opening the connection or
        ' loading the company name lands in the one Catch, which shows the message and returns
        ' False.
        Try
            With gobjCommDB.Xml初期設定
                gintIni会社 = fncCheck_CInt(.Xml会社)
                gintIni店舗 = fncCheck_CInt(.Xml店舗)
                gintIni端末 = fncCheck_CInt(.Xml端末)
                gintIni処理店舗 = fncCheck_CInt(.Xml処理店舗)
                gintIni下代表示 = fncCheck_CInt(.Xml下代表示)
                gintIni伝票変更Pass = fncCheck_CInt(.Xml伝票変更Pass)
                gintIni伝票削除Pass = fncCheck_CInt(.Xml伝票削除Pass)
                gintIniSuperPassWord = fncCheck_CInt(.XmlSuperPassWord)
                glngIni担当者 = fncCheck_CLng(.Xml担当者)
                gintIni担当Level = fncCheck_CInt(.Xml担当Level)
                ' Any nonzero setting becomes True; only 0 gives False.
                gblnIni実行chk = (fncCheck_CInt(.Xml実行chk) <> 0)
                gstrIniCSV_WRITE_PATHLast = .XmlCSV_WRITE_PATHLast
            End With

            gobjIDOTZ = New clsIDOT.ClsIDOT
            gobjSYOHN = New clsSYOHN.mclsSYOHN
            gobjBumon = New clsBUMON.mclsBUMON
            gobjTanto = New clsTANTO.clsTANTO
            gobjPassWord = New FrmPassWard.frmPassW
            gFrmMs_Get = New clsMasterGet.FrmMs_Get
            gobj共通JAN = New cls共通JAN
            mobjDENP_Get = New FrmDENP_GET
            mFrmMCalender = New FrmMCalender

            ' The connection is opened only when it is Closed; other states are left as they are.
            If gobjCommDB.mcnnMate.State = ConnectionState.Closed Then gobjCommDB.mcnnMate.Open()
            ' Passing Nothing means no combo is filled; only the company name is loaded into
            ' gstrName.
            subMF_Index_Get_SName(Nothing)
        Catch ex As Exception
            MessageBox.Show("起動情報の取得エラー" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 会社設定・税率の取得　"":正常　以外:エラーメッセージ
    ''' </summary>
    Public Function fncInitDB() As String
        Dim dtb As DataTable
        ' The KAISYA parameter comes from gintIni会社, so fncStartMain must run first; only the
        ' first returned row is used.
        dtb = fncGetTable("SELECT SURYO_SYOSU, SYOSU_HASU, HASU, SYOHN_TENPO_LOCK, ENABLE_BUMON FROM SETMF WHERE KAISYA = @KAISYA")
        If dtb.Rows.Count = 0 Then Return "会社設定（SETMF）がありません。" & vbCrLf & "プログラムを終了します"
        With dtb.Rows(0)
            ' Conversion errors here, such as a null column, are not caught and go to the caller,
            ' unlike the empty-table case, which returns a message.
            gbln数量小数桁 = (CInt(.Item("SURYO_SYOSU")) <> 0)
            gint小数端数計算 = CInt(.Item("SYOSU_HASU"))
            gint端数処理 = CInt(.Item("HASU"))
            gintSyohnTenpoLock = CInt(.Item("SYOHN_TENPO_LOCK"))
            gblnEnableBumon = (CInt(.Item("ENABLE_BUMON")) <> 0)
        End With

        dtb = fncGetTable("SELECT TAXKUBN, RITU FROM TAXMF WHERE KAISYA = @KAISYA")
        If dtb.Rows.Count = 0 Then Return "税率（TAXMF）がありません。" & vbCrLf & "プログラムを終了します"
        For Each row As DataRow In dtb.Rows
            ' Codes outside 0 to 2 are skipped, a repeated code keeps the last row's rate, and a
            ' code with no row keeps its earlier value, which is 0 on first load; for example,
            ' TAXKUBN 1 with RITU 8 sets gdec税率(1) to 8.
            If 0 <= CInt(row("TAXKUBN")) AndAlso CInt(row("TAXKUBN")) <= 2 Then gdec税率(CInt(row("TAXKUBN"))) = CDec(row("RITU"))
        Next
        Return ""
    End Function

    ''' <summary>会社（gintIni会社）を条件に SELECT を実行する</summary>
    Public Function fncGetTable(ByVal strSQL As String) As DataTable
        ' Every master query in this module goes through here with KAISYA bound to gintIni会社.
        Return fncSelect(strSQL, "KAISYA", gintIni会社)
    End Function

    ''' <summary>SELECT を実行する　objPrm：パラメータ名, 値 の並び</summary>
    Public Function fncSelect(ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As DataTable
        Return fncSelectCnn(gobjCommDB.mcnnMate, strSQL, objPrm)
    End Function

    ''' <summary>fncSelect と同じ（接続は呼出し元から渡されたもの）</summary>
    Public Function fncSelectCnn(ByVal cnn As Npgsql.NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As DataTable
        Dim dtb As New DataTable
        ' fncCommand binds to mcnnMate with no transaction; the next line swaps in the caller's
        ' connection, and both objects are disposed after the fill.
        Using cmd As Npgsql.NpgsqlCommand = fncCommand(strSQL, Nothing, objPrm)
            cmd.Connection = cnn
            Using da As New Npgsql.NpgsqlDataAdapter(cmd)
                ' If the connection is closed, the adapter opens it for the fill and closes it
                ' again.
                da.Fill(dtb)
            End Using
        End Using
        Return dtb
    End Function

    ''' <summary>パラメータ付きコマンドを作る　objPrm：パラメータ名, 値 の並び</summary>
    Public Function fncCommand(ByVal strSQL As String, ByVal trn As Npgsql.NpgsqlTransaction, ByVal ParamArray objPrm() As Object) As Npgsql.NpgsqlCommand
        ' The command belongs to the caller, who must dispose it.
        Dim cmd As New Npgsql.NpgsqlCommand(strSQL, gobjCommDB.mcnnMate, trn)
        ' The arguments are read as name/value pairs: {"KAISYA", 1} has UBound 1, so the loop runs
        ' once with i = 0; an empty array has UBound -1, so no parameter is added; with three
        ' items only the first pair is used.
        For i As Integer = 0 To UBound(objPrm) - 1 Step 2
            cmd.Parameters.AddWithValue(CStr(objPrm(i)), objPrm(i + 1))
        Next
        Return cmd
    End Function

    ''' <summary>行の値を構造体の同名項目へ（項目名の先頭 intKeta 文字を除いた名前が列名）</summary>
    Public Function fncRowToData(ByVal row As DataRow, ByVal objData As ValueType, ByVal intKeta As Integer) As ValueType
        ' objData arrives boxed, and SetValue changes that box, so callers must use the returned
        ' value; their own struct variable stays unchanged.
        For Each fld As Reflection.FieldInfo In objData.GetType.GetFields
            ' With intKeta 3, the field decDKIN maps to the column DKIN; a field name shorter than
            ' intKeta makes Substring throw.
            Dim strCol As String = fld.Name.Substring(intKeta)
            If row.Table.Columns.Contains(strCol) Then fld.SetValue(objData, Convert.ChangeType(row(strCol), fld.FieldType))
        Next
        Return objData
    End Function

    ''' <summary>
    ''' dtb is ByRef, so the caller's global table is replaced even when cbo is Nothing and no combo
    ''' is filled.
    ''' </summary>
    Private Sub subMF_Index_Get(ByVal strSQL As String, ByRef dtb As DataTable, ByRef cbo As ComboBox)
        dtb = fncGetTable(strSQL)
        If cbo Is Nothing Then Exit Sub
        cbo.Items.Clear()
        For Each row As DataRow In dtb.Rows
            ' The code is right-aligned to width 5, so CD 12 and NM "ABC" give "   12 ABC".
            cbo.Items.Add(String.Format("{0,5} {1}", row("CD"), row("NM")))
        Next
    End Sub

    Public Sub subMF_Index_Get_Tenpo(ByRef cbo As ComboBox)
        subMF_Index_Get("SELECT CD, NM FROM TENPO WHERE KAISYA = @KAISYA ORDER BY CD", gdtbTENPO, cbo)
    End Sub

    Public Sub subMF_Index_Get_Tanto(ByRef cbo As ComboBox)
        subMF_Index_Get("SELECT CD, NM FROM TANTO WHERE KAISYA = @KAISYA ORDER BY CD", gdtbTANTO, cbo)
    End Sub

    Public Sub subMF_Index_Get_Bumon(ByRef cbo As ComboBox)
        subMF_Index_Get("SELECT CD, NM FROM BUMON WHERE KAISYA = @KAISYA ORDER BY CD", gdtbBUMON, cbo)
    End Sub

    ''' <summary>社名（ヘッダーの名称）</summary>
    Public Sub subMF_Index_Get_SName(ByRef cbo As ComboBox)
        Dim dtb As DataTable = Nothing
        subMF_Index_Get("SELECT KAISYA AS CD, NM FROM SETMF WHERE KAISYA = @KAISYA", dtb, cbo)
        ' An empty result leaves gstrName as it was.
        If dtb.Rows.Count > 0 Then gstrName = dtb.Rows(0).Item("NM").ToString
    End Sub

    ''' <summary>マスタ表(CD,NM)から名称を返す　無い時は "未登録"</summary>
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal objKey As Object) As String
        If dtb Is Nothing Then Return "未登録"
        For Each row As DataRow In dtb.Rows
            ' Both keys are compared after fncCheck_CLng, not as text; objKey must not be Nothing,
            ' because ToString is called on it.
            If fncCheck_CLng(row("CD").ToString) = fncCheck_CLng(objKey.ToString) Then Return row("NM").ToString
        Next
        Return "未登録"
    End Function

    ''' <summary>カレンダーを表示し、OKなら日付(yyyy/MM/dd)を戻す</summary>
    Public Sub subShowCalendar(ByVal txt As Object)
        Dim dtm As Date
        With mFrmMCalender
            ' txt is late-bound through .Text; the number is formatted as 0000/00/00, so eight
            ' yyyyMMdd digits gain slashes before parsing, and any input that does not parse
            ' starts the calendar at today.
            If Not Date.TryParse(Format(fncCheck_CLng(txt.Text), "0000/00/00"), dtm) Then dtm = Today
            .mdtmInDate = dtm
            .ShowDialog()
            ' The text box is written only when the calendar sets mblnOutFlag; otherwise it keeps
            ' its value.
            If .mblnOutFlag Then txt.Text = Format(.mdtmOutDate, "yyyy/MM/dd")
        End With
    End Sub

End Module
