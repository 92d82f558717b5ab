' Keeps the detail array gudtMeisai, the one-line grid mrs1Line and the detail grid mrsMEISAI in
' step for a 分解/統合 slip, always mapping grid row intMRow to array slot intMRow + C_OFSET.
' subDisp_MrsGrid loads saved slots into the grid, flipping the sign of quantities and totals and
' recording each slot's loaded unit prices in gudtIniValue. subCell_KOSU, subCell_DKIN,
' subCell_UKIN and subSet_MeisaiArray recompute a slot's extended amounts when its quantity, a
' price or its product changes. subTotal_Mrs shows the gap between slot 1's totals and the detail
' rows, and fncMake振替Data flips the signs back and hands the array to gobjIDOTZ. The mrs1Line
' handlers drive entry: keys and double-clicks open search or EOS lookups, and LeaveCell validates
' each move and passes focus into the detail grid.
Option Explicit On

Imports GrapeCity.Win.ElTabelle

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public Class frmMT0404
    Inherits System.Windows.Forms.Form

    '   フォーム XML 格納クラス


    Private Sub subCell_KOSU(ByVal intMRow As Integer, _
                                ByVal decKOSU As Decimal)

        Dim intLine As Integer

        ' Every routine here uses this same offset, so a grid row and its array slot always refer
        ' to the same line.
        intLine = intMRow + C_OFSET

        With gudtMeisai(intLine)

            .decKOSU = decKOSU

            ' Only the quantity changes here, so all four extended amounts are refreshed from the
            ' stored unit prices: cost and selling, each excluding and including tax. Each is
            ' rounded to whole units with the mode in gint小数端数計算; for example a unit price of
            ' 123.5 times a quantity of 3 gives 370.5 before rounding.
            .decDKEI = fncRound(.decDKIN * .decKOSU, 0, gint小数端数計算)
            .decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gint小数端数計算)

            .decUKEI = fncRound(.decUKIN * .decKOSU, 0, gint小数端数計算)
            .decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gint小数端数計算)

        End With

    End Sub

    Private Sub subCell_DKIN(ByVal intMRow As Integer, _
                                ByVal decDKINN As Decimal)

        Dim intLine As Integer

        intLine = intMRow + C_OFSET

        With gudtMeisai(intLine)

            .decDKIN = decDKINN

            ' The tax-inclusive cost follows the tax class. Classes 0 and 1 derive it, and class 2
            ' takes the entered price as it is. Any other class leaves decDKINS unchanged.
            Select Case .intTAXKUBN

                Case 0, 1
                    ' When the entered price equals the one recorded at load in gudtIniValue, the
                    ' loaded tax-inclusive price is reused rather than recalculated. For example,
                    ' a row loaded as 1000/1100 that is given 1000 again keeps 1100 exactly.
                    If gudtIniValue(intLine).decDKIN = decDKINN Then
                        .decDKINS = gudtIniValue(intLine).decDKINS
                    Else
                        ' Any other price is converted with fncGet税込額, using the row's department
                        ' and the rounding setting gint端数処理.
                        .decDKINS = fncGet税込額(.decDKIN, gint端数処理, .intBUMON)
                    End If

                Case 2
                    .decDKINS = decDKINN

            End Select

            ' Only the cost totals are refreshed here; the selling totals depend on UKIN and keep
            ' their values.
            .decDKEI = fncRound(.decDKIN * .decKOSU, 0, gint小数端数計算)
            .decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gint小数端数計算)

        End With

    End Sub

    Private Sub subCell_UKIN(ByVal intMRow As Integer, _
                                ByVal decUKINN As Decimal)

        Dim intLine As Integer

        intLine = intMRow + C_OFSET

        With gudtMeisai(intLine)

            .decUKIN = decUKINN

            ' Same tax-class rule as subCell_DKIN, applied to the selling price and its loaded
            ' snapshot.
            Select Case .intTAXKUBN
                Case 0, 1
                    If gudtIniValue(intLine).decUKIN = decUKINN Then
                        .decUKINS = gudtIniValue(intLine).decUKINS
                    Else
                        .decUKINS = fncGet税込額(.decUKIN, gint端数処理, .intBUMON)
                    End If

                Case 2
                    .decUKINS = decUKINN

            End Select

            ' Only the selling totals are refreshed; the cost totals are left as they were.
            .decUKEI = fncRound(.decUKIN * .decKOSU, 0, gint小数端数計算)
            .decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gint小数端数計算)

        End With

    End Sub

    ''' <summary>
    ''' Copies a chosen product's master values into the row's slot. The quantity already in the
    ''' slot is kept and used for the totals, so swapping the product on a row with quantity 5
    ''' yields totals for 5 of the new product.
    ''' </summary>
    Private Sub subSet_MeisaiArray(ByVal intMRow As Integer, _
                                    ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)

        Dim intLine As Integer

        intLine = intMRow + C_OFSET

        With gudtMeisai(intLine)

            .intLine = intMRow + C_OFSET

            .intMKUBN = udtSYOHN.mintSETKUB
            .intBGYO = 0

            .lngTANTO = fncCheck_CLng(txtTanto.Text)

            .intSIIRE = udtSYOHN.mintSIIRE
            .intMAKER = udtSYOHN.mintMAKER
            .intBUMON = udtSYOHN.mintBUMON
            .intABUMON = 0
            .lngJAN = udtSYOHN.mlngCD

            .intITAK = udtSYOHN.mintITAK
            .intTAXKUBN = udtSYOHN.mintSIRTAX

            .decDKIN = udtSYOHN.mdecDKIN
            .decDKINS = udtSYOHN.mdecDKINS
            .decUKIN = udtSYOHN.mdecUKIN
            .decUKINS = udtSYOHN.mdecUKINS

            .decDKEI = fncRound(.decDKIN * .decKOSU, 0, gint小数端数計算)
            .decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gint小数端数計算)
            .decUKEI = fncRound(.decUKIN * .decKOSU, 0, gint小数端数計算)
            .decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gint小数端数計算)

            .intFRKUBN = 88

            ' Status fields are cleared only for a new slip or for slots at or beyond gintReadMax,
            ' while loaded rows in edit mode keep theirs. VB's Or evaluates both operands.
            If genmMode = 処理Mode.新規 Or intMRow + C_OFSET >= gintReadMax Then

                .intSKUBN = 0
                .intZKOSIN = 0

            End If
            .intNDATE = fncCheck_CInt(txtSDate.Text)

            .strHINBAN = udtSYOHN.mstrHINBAN
            .intCOLONO = udtSYOHN.mintCOLONO
            .intSIZENO = udtSYOHN.mintSIZENO
            .intKISETU = udtSYOHN.mintKISETU
            .strCOLONAME = udtSYOHN.mstrCOLOR
            .strSIZENAME = udtSYOHN.mstrSSIZE

        End With
    End Sub

    ''' <summary>
    ''' Writes the slot back to the detail grid. The cost columns are filled only when gintIni下代表示
    ''' is positive; otherwise they keep whatever the grid already shows.
    ''' </summary>
    Private Sub subDisp_MeisaiArray(ByVal intMRow As Integer)

        Dim intLine As Integer

        intLine = intMRow + C_OFSET

        With gudtMeisai(intLine)

            mrsMEISAI(intMRow, "JAN").Value = .lngJAN

            mrsMEISAI(intMRow, "KOSU").Value = .decKOSU

            mrsMEISAI(intMRow, "BUMON").Value = .intBUMON

            If 0 < gintIni下代表示 Then
                mrsMEISAI(intMRow, "DKIN").Value = .decDKIN
                mrsMEISAI(intMRow, "DKEI").Value = .decDKEI
            End If

            mrsMEISAI(intMRow, "UKIN").Value = .decUKIN
            mrsMEISAI(intMRow, "UKEI").Value = .decUKEI

        End With

    End Sub

    ''' <summary>
    ''' Fills the detail grid from slots already read into gudtMeisai. It has to run before any
    ''' edits, because it sets the sign shown on screen and records the gudtIniValue snapshot that
    ''' subCell_DKIN and subCell_UKIN compare against.
    ''' </summary>
    Private Sub subDisp_MrsGrid(ByVal udtkey As clsIDOT.ClsIDOT.Data_Key, _
                                ByVal intReadMax As Integer)

        Dim intLine As Integer
        Dim intMRow As Integer
        Dim blnRtn As Boolean

        With gobjSYOHN

            ' Shrinks the product lookup buffer to one element, which is reused for each row's
            ' lookup below.
            ReDim .mudtSYOHN(0)

        End With

        With mrsMEISAI

            ' The row at MaxMRows - 1 is marked "*" below as the entry row.
            .MaxMRows = intReadMax

            ' Starts at slot 2. Slot 1 is kept apart and serves as the reference totals in
            ' subTotal_Mrs.
            For intLine = 2 To intReadMax

                intMRow = intLine - C_OFSET

                With gudtMeisai(intLine)

                    .intLine = intLine

                    ' Quantity and extended amounts are stored with the opposite sign to what is
                    ' shown. They are negated here for display and negated back in fncMake振替Data,
                    ' while unit prices are never flipped. For example, a stored -3 shows as 3.
                    .decKOSU = .decKOSU * -1

                    .decDKEI = .decDKEI * -1
                    .decDKEIS = .decDKEIS * -1

                    .decUKEI = .decUKEI * -1
                    .decUKEIS = .decUKEIS * -1

                    mrsMEISAI(intMRow, "JAN").Value = .lngJAN

                    mrsMEISAI(intMRow, "BUMON").Value = .intBUMON
                    mrsMEISAI(intMRow, "KOSU").Value = .decKOSU

                    mrsMEISAI(intMRow, "UKIN").Value = .decUKIN
                    mrsMEISAI(intMRow, "UKEI").Value = .decUKEI

                    mrsMEISAI(intMRow, "BUMON_NM").Value = fncGetNM_MyTable(gdtbBUMON, .intBUMON)

                    ' A positive code is a product: its name is fetched for the slip's company and
                    ' store, and the department cell is locked. A code of zero or less marks a
                    ' department-only row.
                    If 0 < .lngJAN Then

                        gobjSYOHN.mudtSYOHN(0).mintKAISYA = udtkey.intKAISYA

                        gobjSYOHN.mudtSYOHN(0).mintTENPO = udtkey.intTENPO

                        gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN

                        blnRtn = gobjSYOHN.fnc商品_get()

                        ' A product that isn't found, or that has a nonzero deletion date, shows
                        ' the unregistered message instead of a name.
                        If blnRtn AndAlso gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0 Then
                            mrsMEISAI(intMRow, "JAN_NM").Value = gobjSYOHN.mudtSYOHN(0).mstrNM
                        Else
                            mrsMEISAI(intMRow, "JAN_NM").Value = gstrMsg商品未登録
                        End If

                        With mrsMEISAI

                            .Item(intMRow, "BUMON").CanActivate = False
                        End With
                    Else

                        mrsMEISAI(intMRow, "JAN_NM").Value = gstrMsg部門扱い

                    End If

                    If 0 < gintIni下代表示 Then

                        mrsMEISAI(intMRow, "DKIN").Value = .decDKIN
                        mrsMEISAI(intMRow, "DKEI").Value = .decDKEI

                    End If

                    ' This snapshot of loaded unit prices is what later price edits compare
                    ' against to decide whether to reuse the saved tax-inclusive price.
                    gudtIniValue(intLine).decDKIN = .decDKIN
                    gudtIniValue(intLine).decDKINS = .decDKINS
                    gudtIniValue(intLine).decUKIN = .decUKIN
                    gudtIniValue(intLine).decUKINS = .decUKINS

                End With
            Next intLine

            mrsMEISAI.RowHeaders(.MaxMRows - 1, 0, 0).Caption = "*"

        End With

    End Sub

    ''' <summary>
    ''' Sums the non-deleted detail rows, excluding the trailing entry row (hence MaxMRows - 2), and
    ''' shows slot 1's totals minus those sums.
    ''' </summary>
    Private Sub subTotal_Mrs()

        Dim decKOSU As Decimal
        Dim decDKEI As Decimal
        Dim decDKEIS As Decimal
        Dim decUKEI As Decimal
        Dim decUKEIS As Decimal
        Dim intLine As Integer
        Dim intMRow As Integer

        decKOSU = 0
        decDKEI = 0
        decDKEIS = 0
        decUKEI = 0
        decUKEIS = 0

        For intMRow = 0 To mrsMEISAI.MaxMRows - 2
            intLine = intMRow + C_OFSET
            With gudtMeisai(intLine)

                If .intchkDelete = 0 Then
                    decKOSU = decKOSU + .decKOSU
                    decDKEI = decDKEI + .decDKEI
                    decDKEIS = decDKEIS + .decDKEIS
                    decUKEI = decUKEI + .decUKEI
                    decUKEIS = decUKEIS + .decUKEIS
                End If

            End With
        Next intMRow

        With Me
            ' For example, a slot 1 selling total of 10,000 against detail rows summing to 9,500
            ' shows 500; only the totals excluding tax are displayed.
            .lblTDkei.Text = Format(gudtMeisai(1).decDKEI - decDKEI, "##,###,###,##0")
            .lblTUkei.Text = Format(gudtMeisai(1).decUKEI - decUKEI, "##,###,###,##0")

            ' Relies on the format yielding exactly "0" for a zero difference, which shows in
            ' black. Any other result turns red, including a negative difference, which formats
            ' with a minus sign.
            If .lblTDkei.Text = "0" Then
                .lblTDkei.ForeColor = Color.Black
            Else
                .lblTDkei.ForeColor = Color.Red
            End If

            If .lblTUkei.Text = "0" Then
                .lblTUkei.ForeColor = Color.Black
            Else
                .lblTUkei.ForeColor = Color.Red
            End If

        End With

    End Sub

    ''' <summary>
    ''' Builds the gobjIDOTZ key from the header text boxes, puts the memo in slot 1 and takes the
    ''' kind from the radio buttons, then passes the detail array. It always returns 0.
    ''' </summary>
    Private Function fncMake振替Data(ByVal enmMode As 処理Mode) As Integer

        Dim intLine As Integer
        Dim intMRow As Integer
        Dim intRtn As Integer
        Dim udtMB As List(Of clsIDOT.ClsIDOT.Data_M)

        intRtn = 0
        intMRow = 0
        udtMB = New List(Of clsIDOT.ClsIDOT.Data_M)

        'ヘッダー部
        With gobjIDOTZ

            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intS_DATE = fncCheck_CInt(txtSDate.Text)
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intATEN = 0
            .mudtKey.intDDATE = fncCheck_CInt(txtDDate.Text)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)
            gudtMeisai(1).strMEMO = txtBiko.Text.TrimEnd

            If rdo分解.Checked Then
                gobjIDOTZ.mudtKey.intKUBN = C_区分分解
            Else
                gobjIDOTZ.mudtKey.intKUBN = C_区分統合
            End If

            ' Restores the stored sign of non-deleted rows, undoing the flip made in
            ' subDisp_MrsGrid. Because gudtMeisai is changed in place, a second call without
            ' reloading would flip those rows back to the displayed sign.
            For intMRow = 0 To mrsMEISAI.MaxMRows - 2
                intLine = intMRow + C_OFSET

                If gudtMeisai(intLine).intchkDelete = 0 Then

                    gudtMeisai(intLine).decKOSU = gudtMeisai(intLine).decKOSU * -1

                    gudtMeisai(intLine).decDKEI = gudtMeisai(intLine).decDKEI * -1
                    gudtMeisai(intLine).decDKEIS = gudtMeisai(intLine).decDKEIS * -1
                    gudtMeisai(intLine).decUKEI = gudtMeisai(intLine).decUKEI * -1
                    gudtMeisai(intLine).decUKEIS = gudtMeisai(intLine).decUKEIS * -1

                End If
            Next intMRow

            ' mudtM is assigned the detail array right after its ReDim. udtMB is still empty here,
            ' so mudtMB ends with a single element and the copy adds nothing.
            ReDim gobjIDOTZ.mudtM(UBound(gudtMeisai) + 1)
            ReDim gobjIDOTZ.mudtMB(udtMB.Count)

            gobjIDOTZ.mudtM = gudtMeisai
            udtMB.CopyTo(gobjIDOTZ.mudtMB, 1)

        End With

        Return intRtn

    End Function


    ''' <summary>
    ''' Records the pointer X so the double-click handler can test whether the click fell inside the
    ''' JAN or department column bounds.
    ''' </summary>
    Private Sub mrsMEISAI_MouseDown(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.MouseEventArgs) _
                                        Handles mrsMEISAI.MouseDown

        mintMouseX = e.X

    End Sub

    Private Sub mrs1Line_EnterEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) Handles mrs1Line.EnterEdit

        ' mblnBUMON redirects the next edit to the department cell, and it is cleared at once so
        ' the redirect happens only once.
        If mblnBUMON Then

            mrs1Line.ActiveCellKey = "BUMON"
            mblnBUMON = False     'フラグOFF

        End If

        With mrs1Line

            ' Guidance text per column; for keys not listed, the previous message stays and is
            ' shown again.
            Select Case .ActiveCellKey

                Case "JAN"
                    CntFP.mcntFPstrMsg = mXml画面定義.XmlSYOHN & "コードを入力して下さい。 " &
                                        "Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で" & mXml画面定義.XmlSYOHN & "検索"
                Case "BUMON"
                    CntFP.mcntFPstrMsg = mXml画面定義.XmlBUMON & "コードを入力して下さい"
                Case "KOSU"
                    CntFP.mcntFPstrMsg = "数量を入力して下さい"
                Case "DKIN"
                    CntFP.mcntFPstrMsg = "原単価を確認、入力して下さい"
                Case "UKIN"
                    CntFP.mcntFPstrMsg = "売単価を確認、入力して下さい"
            End Select

            CntFP.cntsubFP_Disp(5)

        End With

    End Sub


    Private Sub mrs1Line_MRowInserted(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MRowInsertedEventArgs) Handles mrs1Line.MRowInserted

    End Sub


    Private Sub mrs1Line_KeyDown(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.KeyEventArgs) _
                                    Handles mrs1Line.KeyDown

        Dim intPoint As Integer

        intPoint = mrs1Line.ActiveMRowIndex

        ' With no active row there is no cell to act on, so every key shortcut is skipped.
        If intPoint < 0 Then Exit Sub

        Dim frmEosCode As frmEosCode
        Dim strMsg As String

        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.Left
                'セル移動だけなのでサブルーチン化せず
                With mrs1Line

                    If .ActiveCellKey = "KOSU" Then

                        .ActiveCellKey = "JAN"
                        e.Handled = True

                    End If

                End With

            Case System.Windows.Forms.Keys.Right
                'セル移動だけなのでサブルーチン化せず
                With mrs1Line

                    ' Right arrow leaves the code cell for the quantity only when the code text
                    ' isn't "0".
                    If .ActiveCellKey = "JAN" AndAlso .ActiveCell.Text <> "0" Then

                        .ActiveCellKey = "KOSU"
                        e.Handled = True

                    End If

                End With

            Case System.Windows.Forms.Keys.Add, System.Windows.Forms.Keys.Oemplus
                ' The plus key treats the code cell's number as an EOS code and replaces it with
                ' the matching JAN for the store. The result is the match count: 1 converts
                ' directly, 0 warns, and anything else opens frmEosCode to choose.
                If mrs1Line.ActiveCellKey = "JAN" AndAlso 0 < CLng(mrs1Line.ActiveCell.Text) Then

                    frmEosCode = New frmEosCode

                    Dim intReturn As Integer = 0

                    intReturn = frmEosCode.GetJanFromEosCode(CLng(mrs1Line.ActiveCell.Text),
                                                        fncCheck_CInt(txtTenpo.Text), 0)

                    If intReturn = 1 Then  '１件のとき

                        ' The original EOS code is kept in the row's EOS cell before the code cell
                        ' is overwritten. mblnEOS is True only while the cursor moves, so handlers
                        ' raised synchronously by that move can tell it apart.
                        mrs1Line.Item(intPoint, "EOS").Text = "EOSｺｰﾄﾞ: " + mrs1Line.ActiveCell.Text
                        mrs1Line.ActiveCell.Text = frmEosCode.gstrJan
                        'ブレークを拾わないために
                        mblnEOS = True
                        mrs1Line.ActiveCellKey = "KOSU"
                        mblnEOS = False
                        e.Handled = True

                    ElseIf intReturn = 0 Then  'データなし

                        strMsg = "このＥＯＳコードはありません"
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Handled = True

                    Else

                        If DialogResult.Yes = frmEosCode.ShowDialog() Then
                            mrs1Line.Item(intPoint, "EOS").Text = "EOSｺｰﾄﾞ: " + mrs1Line.ActiveCell.Text
                            mrs1Line.ActiveCell.Text = frmEosCode.gstrJan
                            'ブレークを拾わないために
                            mblnEOS = True
                            mrs1Line.ActiveCellKey = "KOSU"
                            mblnEOS = False
                            e.Handled = True

                        End If

                    End If

                End If

            Case System.Windows.Forms.Keys.Home

                With mrs1Line

                    ' Home on the code cell opens a single-select product search for the store. A
                    ' pick fills the code and moves the cursor to the quantity.
                    If .ActiveCellKey = "JAN" Then

                        Dim frmSyohnSelect As New frmSYOHN_SELECT.mFrmSYOHN_SELECT

                        With frmSyohnSelect
                            .CommDB = gobjCommDB
                            .mintInKaisya = gintIni会社
                            .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                            .mblnMultiSelect = False
                            .mbln初期表示 = False
                            .mblnTaxMode = True
                            .mintSyohnTenpoLock = gintSyohnTenpoLock
                        End With

                        frmSyohnSelect.ShowDialog()
                        Me.Refresh()

                        If frmSyohnSelect.mblnOutFlag Then

                            .ActiveCell.Text = frmSyohnSelect.mudtOutSYOHN(0).lngCD.ToString()
                            .ActiveCellKey = "KOSU"
                            e.Handled = True

                        End If
                        frmSyohnSelect.Dispose()

                    End If

                    ' Checked after the code branch, which moves the cursor to KOSU on success, so
                    ' one key press never runs both searches. A result above -1 means a department
                    ' was picked.
                    If .ActiveCellKey = "BUMON" Then

                        Dim intCode As Integer

                        intCode = CInt(fnc検索ByMasterGet(5, Nothing))

                        If -1 < intCode Then

                            .ActiveCell.Text = intCode.ToString()
                            .Focus()

                            .ActiveCellKey = "KOSU"

                        End If


                    End If

                End With

            Case System.Windows.Forms.Keys.End

                With mrs1Line

                    If .ActiveCellKey = "JAN" Then

                        ' End appends a check digit to a positive code via gobj共通JAN. If that
                        ' fails, the cell keeps its text and a warning is shown.
                        If 0 < CLng(.ActiveCell.Text) Then

                            gobj共通JAN.mlngInJAN = CLng(.ActiveCell.Text)

                            If gobj共通JAN.fncＪＡＮ_Chk_Add() Then

                                .ActiveCell.Text = gobj共通JAN.mlngOutJAN.ToString()

                            Else

                                strMsg = "チェックディジットの付加エラー"
                                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK,
                                                             MessageBoxIcon.Warning)

                            End If

                        End If

                    End If

                End With

        End Select

    End Sub

    Private Sub mrs1Line_DoubleClick(ByVal sender As Object,
                                            ByVal e As System.EventArgs) _
                                                    Handles mrs1Line.DoubleClick
        ' Acts only when the X recorded at mouse-down lies strictly between the column's bounds,
        ' and offers the same searches as the Home key.
        If 0 < mrs1Line.MaxMRows AndAlso mrs1Line.ActiveCellKey = "JAN" AndAlso mintPosX1_mrsJAN < mintMouseX AndAlso mintMouseX < mintPosX2_mrsJAN Then
            Dim frmSyohnSelect As New frmSYOHN_SELECT.mFrmSYOHN_SELECT

            With frmSyohnSelect
                .CommDB = gobjCommDB
                .mintInKaisya = gintIni会社
                .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                .mblnMultiSelect = False
                .mbln初期表示 = False
                .mblnTaxMode = True
                .mintSyohnTenpoLock = gintSyohnTenpoLock
            End With

            frmSyohnSelect.ShowDialog()
            Me.Refresh()

            If frmSyohnSelect.mblnOutFlag Then
                mrs1Line.ActiveCell.Text = frmSyohnSelect.mudtOutSYOHN(0).lngCD.ToString()
                mrs1Line.ActiveCellKey = "KOSU"
            End If
            frmSyohnSelect.Dispose()
        End If

        If 0 < mrs1Line.MaxMRows AndAlso mrs1Line.ActiveCellKey = "BUMON" AndAlso mintPosX1_mrsBUMON < mintMouseX AndAlso mintMouseX < mintPosX2_mrsBUMON Then
            Dim intCode As Integer

            intCode = CInt(fnc検索ByMasterGet(5, Nothing))
            If -1 < intCode Then
                mrs1Line.ActiveCell.Text = intCode.ToString()
                mrs1Line.Focus()
                mrs1Line.ActiveCellKey = "KOSU"
            End If

        End If
    End Sub

    Private Sub mrs1Line_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles mrs1Line.LeaveCell

        Dim intMRow As Integer
        Dim blnRtn As Boolean
        Dim blnREJ As Boolean

        intMRow = mrs1Line.ActiveMRowIndex

        blnREJ = False

        ' The flag passed to fncCheckSet_MrsValue_1Line is True for every move status other than
        ' REJ.
        If e.MoveStatus <> GrapeCity.Win.ElTabelle.MoveStatus.REJ Then  '移動時処理

            blnREJ = True

        End If

        blnRtn = fncCheckSet_MrsValue_1Line(sender, blnREJ)

        If blnRtn Then

            subDisp_MeisaiArray_1Line(intMRow)

            ' Leaving the selling-price cell ends one-line entry and focus passes to the detail
            ' grid. If that grid is empty, it first gets a single row marked "*" as its entry row.
            If mrs1Line.ActiveCellKey = "UKIN" Then

                If mrsMEISAI.MaxMRows = 0 Then

                    mrsMEISAI.MaxMRows = 1
                    mrsMEISAI.RowHeaders(0, 0, 0).Caption = "*"

                End If

                mrsMEISAI.Focus()
                ' Jumps to the top-left cell and then one cell right, so the cursor lands on the
                ' second column of the first row.
                mrsMEISAI.ActivePosition = New MPosition(0, 0, 0)
                mrsMEISAI.KeyAction(MKeyAction.CellTopLeft)
                mrsMEISAI.KeyAction(MKeyAction.CellRight)

            End If

            ' Totals are refreshed after every accepted move, so the red/black balance follows the
            ' entry as it happens.
            Call subTotal_Mrs()
        Else

            ' Cancelling the move keeps the cursor in the cell that failed the check.
            e.Cancel = True

        End If

    End Sub

    Private Sub mrs1Line_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrs1Line.Validated

        Dim intMRow As Integer
        Dim blnRtn As Boolean
        Dim blnREJ As Boolean

        ' Runs the same check when the grid loses focus, always passing True.
        blnREJ = True

        intMRow = mrs1Line.ActiveMRowIndex

        If intMRow < 0 Then Exit Sub

        blnRtn = fncCheckSet_MrsValue_1Line(sender, blnREJ)

        If blnRtn Then

            subDisp_MeisaiArray_1Line(intMRow)

        Else
            ' On failure, focus returns to the one-line grid only when the active row isn't its
            ' last row.
            If intMRow + 1 < mrs1Line.MaxMRows Then

                mrs1Line.Focus()

            End If

        End If

    End Sub

End Class
