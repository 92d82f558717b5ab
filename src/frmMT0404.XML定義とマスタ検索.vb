' Holds a structure of screen labels read from an XML definition, plus two private helpers for
' this form. The first helper sets up the shared lookup dialog gFrmMs_Get and shows it modally. It
' builds an optional range condition from the master number and the XML labels, then hands the
' chosen code and name back to the caller. The second helper copies screen fields into the key of
' gobjIDOTZ and returns the sequence count from FncIdotz_Check_SEQ.
Option Explicit On

Partial Public Class frmMT0404
    Inherits System.Windows.Forms.Form

    '========================================================================================
    ' 定数宣言
    '========================================================================================

    '========================================================================================
    ' ワーク変数
    '========================================================================================

    '========================================================================================
    ' XML定義値
    '========================================================================================
    Public Structure XmlData
        '# 画面定義;タイトル、プリンタテンポラリー...
        Dim Xml名称 As String
        Dim XmlTitle As String
        Dim XmlMyPrinter As String
        Dim Xml店舗 As String
        Dim Xml担当者 As String
        Dim Xml備考 As String
        Dim Xml処理日付 As String
        Dim Xml伝票日付 As String
        Dim Xml伝票番号 As String
        '# マスタ名称
        Dim XmlTENPO As String
        ''' <summary>
        ''' Of these master names, only XmlTENPO, XmlBUMON and XmlSIIRE are read in this file, as
        ''' condition captions in fnc検索ByMasterGet.
        ''' </summary>
        Dim XmlBUMON As String
        Dim XmlSIIRE As String
        Dim XmlSYOHN As String
        Dim XmlTANTO As String
    End Structure

    ''' <summary>
    ''' マスタ参照メソッド
    ''' </summary>
    ''' <param name="intMaster"> マスタ番号 +:貼付け有  -:貼付け無</param>
    ''' <param name="lblNM">データ取得用のラベル</param>
    ''' <returns>複数キーの取得 OutCD</returns>
    ''' <remarks></remarks>
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, _
                              Optional ByVal lblNM As Label = Nothing) As Long

        ' Stays -1 when the dialog closes without setting mblnOutFlag.
        fnc検索ByMasterGet = -1
        With gFrmMs_Get
            ' Both conditions are cleared on every call because gFrmMs_Get is shared and would
            ' otherwise keep the previous lookup's settings.
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            '-- 複数キーのマスタ用
            If intMaster < 0 Then
                ' The dialog gets the absolute number, so -14 becomes 14; the original sign is
                ' still used after the dialog closes.
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If
            .mintInKaisya = gintIni会社

            ' Masters 3, 5, 8 and 13 get a first range condition. For example, 8 gets caption
            ' XmlSIIRE + ":" and range 1 to 999999, while 13 gets a range with no caption. Any
            ' other number leaves the conditions off.
            Select Case .mintInMaster
                Case 3
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlTENPO + ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999
                Case 5
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlBUMON + ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999
                Case 8
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlSIIRE + ":"
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999
                Case 13
                    .mblnInCond1_Flag = True
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 9999999999
            End Select
            '-- 追加項目(3行の場合)
            If .mblnInCond1_Flag = True Then
                ' Makes the dialog taller to fit the extra condition row, and taller again when
                ' the second condition is on.
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If
            End If
        End With
        ' mblnChk_Cancel is True only while the modal dialog is open.
        mblnChk_Cancel = True
        '-- 画面表示
        gFrmMs_Get.ShowDialog()
        mblnChk_Cancel = False

        With gFrmMs_Get
            If .mblnOutFlag = True Then
                ' Branches on the signed number. -14 stores the code in slot 8 of
                ' CntHP.mcntHP_NAME and calls subTANTO_Get(True), and 5 keeps focus where it is.
                ' Every other value, including +14, moves focus to the next control.
                Select Case intMaster
                    Case -14
                        CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        Call subTANTO_Get(True)
                    Case 5
                    Case Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select
                fnc検索ByMasterGet = .mlngOutCD
                '--
                If Not (lblNM Is Nothing) Then lblNM.Text = .mstrOutNM.TrimEnd
            End If
        End With
    End Function


    ''' <summary>
    ''' 伝票カウント(SEQ)
    ''' </summary>
    ''' <param name="blnFullKey">伝票日付付加[T:全キー  F:伝票日付なし]</param>
    ''' <returns>File_SEQ</returns>
    ''' <remarks></remarks>
    Private Function fncGetDenpCount(ByVal blnFullKey As Boolean) As Integer

        ' Read once so the date part of the key can be replaced by 0 below.
        Dim intDDate As Integer
        '---伝票日付Key
        '   画面上の伝票日付をキーに使用する
        intDDate = fncCheck_CInt(txtDDate.Text)

        With gobjIDOTZ
            .mintKaisya = gintIni会社
            With .mudtKey
                .intKAISYA = gintIni会社
                .intS_DATE = fncCheck_CInt(txtSDate.Text)
                .intTENPO = fncCheck_CInt(txtTenpo.Text)
                ' The 分解 radio button selects C_区分分解; otherwise C_区分統合 is used.
                .intKUBN = IIf(rdo分解.Checked = True, C_区分分解, C_区分統合)
                ' When blnFullKey is False, the date key is 0, so the count is looked up without
                ' the slip date.
                .intDDATE = IIf(blnFullKey = True, intDDate, 0)
                .intDENP = fncCheck_CInt(txtDenp.Text)
            End With
            Return .FncIdotz_Check_SEQ()
        End With

    End Function
End Class
