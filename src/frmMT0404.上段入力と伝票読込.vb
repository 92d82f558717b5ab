' Handles the single entry row at the top of the slip form and the loading of an existing slip
' into it. Cell edits on mrs1Line go through fncCheckSet_MrsValue_1Line, which dispatches by cell
' key to the JAN, department, quantity and price handlers. These read the product and department
' masters through the shared gobjSYOHN and gobjBumon objects and write into gudtMeisai, where grid
' row n maps to array element n+1. gudtIniValue keeps each row's starting prices, so a price
' re-entered unchanged keeps its stored tax-included value. fncGet_1伝票 reads a slip, sub表示_1伝票
' copies and shows it, and fnc検索_FrmDENP_GET fills the slip key from a search dialog.
Option Strict Off
Option Explicit On
Imports GrapeCity.Win.ElTabelle
Partial Public Class frmMT0404
	Inherits System.Windows.Forms.Form
#Region "定数・変数定義"
	'======================================================================
	'
	'   定数・変数定義
	'
	'======================================================================

#End Region
#Region "共通処理"
	'=========================================================================
	'   処 理 名 : チェックと項目セット処理（詳細）[MrsValueCheck_1Line]
	'   関 数 名 : fncCheckSet_MrsValue_1Line
	'   機能説明 : 詳細入力時のデータチェック、項目のセット処理を行う
	'   備    考 :
	'=========================================================================
	Private Function fncCheckSet_MrsValue_1Line(ByVal sender As System.Object, ByVal bln矢印key As Boolean) As Boolean
		Dim intMRow As Integer
		Dim strMsg As String
		Dim strCellKey As String
		Dim decKOSU As Decimal
		Dim decKIN As Decimal
		' The function result stays False unless a branch sets it, so every Exit Function before
		' an assignment reports failure to the caller.
		intMRow = mrs1Line.ActiveMRowIndex
		strMsg = ""
		strCellKey = mrs1Line.ActiveCellKey
		Select Case strCellKey
			Case "JAN"
				' Entering 0 in JAN, when department entry is enabled, switches the row to
				' department handling. The BUMON cell becomes enterable and no product lookup is
				' done.
				If gblnEnableBumon AndAlso mrs1Line.ActiveCell.Text = "0" Then
					mrs1Line(intMRow, "BUMON").CanActivate = True
					mblnBUMON = True
					If bln矢印key = False Then mrs1Line(intMRow, "JAN_NM").Text = gstrMsg部門扱い
					' If the row held a product before, it is reset. An empty product record is
					' written through subSet_MeisaiArray_1Line, which leaves JAN, department and
					' prices at zero. The starting prices are cleared so later price entries
					' calculate tax afresh.
					If gudtMeisai(intMRow + 1).lngJAN > 0 Then
						mrs1Line(intMRow, "BUMON_NM").Text = ""
						mrs1Line(intMRow, "TAX").Text = ""
						gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
						Call subSet_MeisaiArray_1Line(intMRow, gobjSYOHN.mudtSYOHN(0))

						gudtIniValue(intMRow + 1).decDKIN = 0
						gudtIniValue(intMRow + 1).decUKIN = 0
						gudtIniValue(intMRow + 1).decDKINS = 0
						gudtIniValue(intMRow + 1).decUKINS = 0
					End If
					fncCheckSet_MrsValue_1Line = True
					Exit Function
				End If
				' A real JAN was entered, so the department cell is locked again.
				mrs1Line(intMRow, "BUMON").CanActivate = False
				If Not modMyTool.fncCheckJAN_Tool(mrs1Line.ActiveCell.Text, mblnChk_Cancel) Then
					Exit Function
				End If
				' If the same JAN is confirmed again, the master is not re-read, so prices the
				' user already edited are not overwritten. With Enter this only happens when the
				' row has no error flag; with an arrow key it always happens.
				If gudtMeisai(intMRow + 1).lngJAN = CLng(mrs1Line.ActiveCell.Text) _
				AndAlso (bln矢印key Or gudtMeisai(intMRow + 1).intERR = 0) Then
					fncCheckSet_MrsValue_1Line = True
					Exit Function
				End If
				' The EOS cell is cleared only when the JAN actually changed and mblnEOS is off.
				If (mblnEOS = False) And (Not (gudtMeisai(intMRow + 1).lngJAN = CLng(mrs1Line.ActiveCell.Text))) Then
					mrs1Line(intMRow, "EOS").Text = ""
				End If
				' An empty string means success. Otherwise the text is the error shown, unless
				' mblnChk_Cancel suppresses the message box.
				strMsg = fncCell_JAN_1Line(intMRow)		'品番入力チェック・項目設定(商品マスタ)
				If strMsg <> "" Then
					If mblnChk_Cancel = False Then
						MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					End If
					Exit Function
				End If
				' After a successful Enter, the cursor moves on to the quantity cell.
				If bln矢印key = False Then mrs1Line.ActiveCellKey = "KOSU"
			Case "BUMON"
				' A department that is unchanged and non-zero is accepted without reading the
				' department master again.
				If gudtMeisai(intMRow + 1).intBUMON = CInt(mrs1Line.ActiveCell.Text) _
				AndAlso mrs1Line.ActiveCell.Text <> "0" Then
					fncCheckSet_MrsValue_1Line = True
					Exit Function
				End If
				If fncCell_BUMON_1Line(intMRow) = False Then Exit Function		'部門・入力チェック・項目設定(部門マスタ)
			Case "KOSU"
				' The cell text is converted implicitly to Decimal, which Option Strict Off
				' allows.
				decKOSU = mrs1Line.ActiveCell.Text
				Call subCell_KOSU_1Line(intMRow, decKOSU)		'数量・項目計算・項目設定
			Case "DKIN"
				decKIN = mrs1Line.ActiveCell.Text
				' Moving away with an arrow key over an unchanged price skips the recalculation.
				' Enter always recalculates, even when the price is the same.
				If (gudtMeisai(intMRow + 1).decDKIN = decKIN) And bln矢印key = True Then
					'no Action
				Else
					Call subCell_DKIN_1Line(intMRow, decKIN)		'下代金額・項目計算・項目設定
				End If
			Case "UKIN"
				decKIN = mrs1Line.ActiveCell.Text
				If (gudtMeisai(intMRow + 1).decUKIN = decKIN) And bln矢印key = True Then
					'no Action
				Else
					Call subCell_UKIN_1Line(intMRow, decKIN)		'売上額・項目計算・項目設定
				End If
		End Select
		fncCheckSet_MrsValue_1Line = True
	End Function
	'=========================================================================
	'   処 理 名 : 品番入力チェック・項目設定(詳細)
	'   関 数 名 : fncCell_JAN_1Line(intMRow)
	'   機能説明 : のJANデータ入力チェックの後に、部門マスタの該当レコード読込を行い、
	'   　       : 部門・税区分をセットし、商品マスタ,集計サブ（～該当項目）の読込をし、
	'   備    考 :
	'=========================================================================
	Private Function fncCell_JAN_1Line(ByVal intMRow As Integer) As String
		Dim intTENPO As Integer
		Dim lngJAN As Long
		Dim strMsg As String
		' Returns "" on success, or the message to show. The row is updated only when every check
		' passes.
		fncCell_JAN_1Line = ""
		strMsg = ""
		intTENPO = modMyTool.fncCheck_CInt(txtTenpo.Text)
		lngJAN = CLng(mrs1Line.ActiveCell.Text)
		' gobjSYOHN is shared form state, so its record array is replaced with one fresh element
		' before it is used as the search key.
		gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
		With gobjSYOHN
			.mudtSYOHN(0).mintKAISYA = gintIni会社
			.mudtSYOHN(0).mintTENPO = intTENPO
			.mudtSYOHN(0).mlngCD = lngJAN
		End With
		If Not gobjSYOHN.fnc商品_get Then
			fncCell_JAN_1Line = gstrMsg商品未登録
			Exit Function
		End If
		' A product with a non-zero deletion date is treated the same as one that is not
		' registered.
		If gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then
			fncCell_JAN_1Line = gstrMsg商品未登録
			Exit Function
		End If
		' The name is shown before the set-product check, so a rejected set product still shows
		' its name.
		mrs1Line(intMRow, "JAN_NM").Value = gobjSYOHN.mudtSYOHN(0).mstrNM
		If gobjSYOHN.mudtSYOHN(0).mintSETKUB = 1 Then
			fncCell_JAN_1Line = "セット商品は登録出来ません。"
			Exit Function
		End If
		'-----　     商品マスタの部門で部門マスタを検索する　--------
		gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
		gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
		gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
		If Not gobjBumon.fnc部門_get Then
			fncCell_JAN_1Line = gstrMsg部門未登録
			Exit Function
		End If
		mrs1Line(intMRow, "BUMON_NM").Value = gobjBumon.mudtBUMON(0).mstrNM

		' A product tax class of 9 takes the tax class of its department. For example, a product
		' with 9 in department 5 gets department 5's class before the check below.
		If gobjSYOHN.mudtSYOHN(0).mintSIRTAX = 9 Then
			gobjSYOHN.mudtSYOHN(0).mintSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX
		End If

		' Only classes 0, 1 and 2 are accepted; any other value stops the entry with the
		' invalid-tax message.
		Select Case gobjSYOHN.mudtSYOHN(0).mintSIRTAX
			Case 0	 'Tax = "課税"
			Case 1	 'Tax = "給対食"
			Case 2	 'Tax = "非課税"
			Case Else
				strMsg = gstrMsg税区分不正
		End Select
		If strMsg <> "" Then
			fncCell_JAN_1Line = strMsg
			Exit Function
		End If
		' The master prices are stored as the row's starting prices. subCell_DKIN_1Line and
		' subCell_UKIN_1Line compare against them to decide whether tax must be recalculated.
		gudtIniValue(intMRow + 1).decDKIN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
		gudtIniValue(intMRow + 1).decUKIN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
		gudtIniValue(intMRow + 1).decDKINS = gobjSYOHN.mudtSYOHN(0).mdecDKINS
		gudtIniValue(intMRow + 1).decUKINS = gobjSYOHN.mudtSYOHN(0).mdecUKINS
		Call subSet_MeisaiArray_1Line(intMRow, gobjSYOHN.mudtSYOHN(0))
	End Function
	'=========================================================================
	'   処 理 名 : 部門入力チェック・項目設定(詳細)
	'   関 数 名 : fncCell_BUMON_1Line(intMRow)
	'   機能説明 : 部門マスタの該当レコード読込を行い、
	'   　       : 部門・税区分をセットし、
	'   備    考 :
	'=========================================================================
	Private Function fncCell_BUMON_1Line(ByVal intMRow As Integer) As Boolean
		Dim intSIRTAX As Integer
		Dim strMsg As String
		Dim blnErr As Boolean
		' The function returns True only when the department exists and its tax class is 0, 1 or
		' 2.
		strMsg = ""
		gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
		gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
		' The cell text is assigned implicitly to the integer department code.
		gobjBumon.mudtBUMON(0).mintCD = mrs1Line.ActiveCell.Text
		blnErr = gobjBumon.fnc部門_get
		If blnErr Then
			mrs1Line(intMRow, "BUMON_NM").Value = gobjBumon.mudtBUMON(0).mstrNM
			intSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX
			Select Case intSIRTAX
				Case 0	 'Tax = "課税"
				Case 1	 'Tax = "給対食"
				Case 2	 'Tax = "非課税"
				Case Else
					strMsg = gstrMsg税区分不正
			End Select
		Else
			strMsg = gstrMsg部門未登録
		End If
		If strMsg <> "" Then
			If mblnChk_Cancel = False Then
				MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			End If
			Exit Function
		End If
		' A product record is built holding only the department's tax class, code and mintITAK.
		' The row therefore gets JAN 0 and zero prices from subSet_MeisaiArray_1Line.
		gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
		With gobjSYOHN
			.mudtSYOHN(0).mintSIRTAX = intSIRTAX
			.mudtSYOHN(0).mintBUMON = gobjBumon.mudtBUMON(0).mintCD
			.mudtSYOHN(0).mintITAK = gobjBumon.mudtBUMON(0).mintIKUBN
		End With
		Call subSet_MeisaiArray_1Line(intMRow, gobjSYOHN.mudtSYOHN(0))
		' The starting prices are zeroed, so any non-zero price typed later gets its tax-included
		' value calculated.
		gudtIniValue(intMRow + 1).decDKIN = 0
		gudtIniValue(intMRow + 1).decUKIN = 0
		gudtIniValue(intMRow + 1).decDKINS = 0
		gudtIniValue(intMRow + 1).decUKINS = 0
		fncCell_BUMON_1Line = True
	End Function
	'=========================================================================
	'   処 理 名 : 数量・項目計算・項目設定(詳細)
	'   関 数 名 : subCell_KOSU_1Line(intMRow,decKOSU)
	'   機能説明 : 数量の入力で、計算を行うもの
	'   　       : 
	'   備    考 :
	'=========================================================================
	Private Sub subCell_KOSU_1Line(ByVal intMRow As Integer, ByVal decKOSU As Decimal)
		' Each of the four totals is price times quantity, rounded to 0 decimals with the rounding
		' mode gint小数端数計算. For example, 120.5 × 3 = 361.5 becomes 361 or 362 depending on that
		' mode.
		Dim intL As Integer
		intL = intMRow + 1
		With gudtMeisai(intL)
			.decKOSU = decKOSU
			.decDKEI = modMyTool.fncRound(.decDKIN * .decKOSU, 0, gint小数端数計算)
			.decDKEIS = modMyTool.fncRound(.decDKINS * .decKOSU, 0, gint小数端数計算)
			.decUKEI = modMyTool.fncRound(.decUKIN * .decKOSU, 0, gint小数端数計算)
			.decUKEIS = modMyTool.fncRound(.decUKINS * .decKOSU, 0, gint小数端数計算)
		End With
	End Sub
	'=========================================================================
	'   処 理 名 : 下代金額・項目計算・項目設定(詳細)
	'   関 数 名 : subCell_DKIN_1Line(intMRow,decUKIN)
	'   機能説明 : 下代金額の入力で、計算を行うもの
	'   　       : 
	'   備    考 :
	'=========================================================================
	Private Sub subCell_DKIN_1Line(ByVal intMRow As Integer, ByVal decDKINN As Decimal)
		Dim intL As Integer
		intL = intMRow + 1
		With gudtMeisai(intL)
			.decDKIN = decDKINN
			' For tax classes 0 and 1, a price equal to the row's starting price reuses the stored
			' tax-included price. Otherwise it is calculated from the department with the rounding
			' mode gint端数処理. For example, starting values 1000/1100 give 1100 when 1000 is typed
			' again, while 900 is recalculated. For class 2 the tax-included price equals the
			' price; any other class leaves decDKINS unchanged.
			Select Case .intTAXKUBN
				Case 0, 1 '課税,給対食
					If gudtIniValue(intL).decDKIN = decDKINN Then
						.decDKINS = gudtIniValue(intL).decDKINS
					Else
						.decDKINS = modMyTool.fncGet税込額(.decDKIN, gint端数処理, .intBUMON)
					End If
				Case 2 '非課税
					.decDKINS = decDKINN
			End Select
			.decDKEI = modMyTool.fncRound(.decDKIN * .decKOSU, 0, gint小数端数計算)
			.decDKEIS = modMyTool.fncRound(.decDKINS * .decKOSU, 0, gint小数端数計算)
		End With
	End Sub
	'=========================================================================
	'   処 理 名 : 売上額・項目計算・項目設定(詳細)
	'   関 数 名 : subCell_UKIN_1Line(intMRow,decUKIN)
	'   機能説明 : UKINの入力で、計算を行うもの
	'   　       : 
	'   備    考 :
	'=========================================================================
	Private Sub subCell_UKIN_1Line(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
		Dim intL As Integer
		intL = intMRow + 1
		With gudtMeisai(intL)
			.decUKIN = decUKINN
			' Works the same way as the purchase-price handler, but on the selling price fields
			' decUKIN and decUKINS.
			Select Case .intTAXKUBN
				Case 0, 1 '課税,給対食
					If gudtIniValue(intL).decUKIN = decUKINN Then
						.decUKINS = gudtIniValue(intL).decUKINS
					Else
						.decUKINS = modMyTool.fncGet税込額(.decUKIN, gint端数処理, .intBUMON)
					End If
				Case 2 '非課税
					.decUKINS = decUKINN
			End Select
			.decUKEI = modMyTool.fncRound(.decUKIN * .decKOSU, 0, gint小数端数計算)
			.decUKEIS = modMyTool.fncRound(.decUKINS * .decKOSU, 0, gint小数端数計算)
		End With
	End Sub
	'=========================================================================
	'   処 理 名 : 項目設定(詳細)
	'   関 数 名 : subSet_MeisaiArray_1Line
	'   機能説明 : 各読込レコードからのデータをセットする。
	'   　       : 
	'   備    考 :
	'=========================================================================
	Private Sub subSet_MeisaiArray_1Line(ByVal intMRow As Integer, ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)
		' decKOSU is not taken from the product record, so the row keeps its current quantity and
		' the totals are recalculated with it.
		Dim intL As Integer
		intL = intMRow + 1
		With gudtMeisai(intL)
			.intLine = intMRow + 1
			.intMKUBN = udtSYOHN.mintSETKUB
			.intBGYO = 0	'伝票行
			.lngTANTO = modMyTool.fncCheck_CLng(txtTanto.Text)
			.intSIIRE = udtSYOHN.mintSIIRE	'商品マスタの仕入先
			.intMAKER = udtSYOHN.mintMAKER	'商品マスタのメーカー
			.intBUMON = udtSYOHN.mintBUMON
			.intABUMON = 0
			.lngJAN = udtSYOHN.mlngCD
			.intITAK = udtSYOHN.mintITAK
			.intTAXKUBN = udtSYOHN.mintSIRTAX
			.decDKIN = udtSYOHN.mdecDKIN
			.decDKINS = udtSYOHN.mdecDKINS
			.decUKIN = udtSYOHN.mdecUKIN
			.decUKINS = udtSYOHN.mdecUKINS
			.decDKEI = modMyTool.fncRound(.decDKIN * .decKOSU, 0, gint小数端数計算)
			.decDKEIS = modMyTool.fncRound(.decDKINS * .decKOSU, 0, gint小数端数計算)
			.decUKEI = modMyTool.fncRound(.decUKIN * .decKOSU, 0, gint小数端数計算)
			.decUKEIS = modMyTool.fncRound(.decUKINS * .decKOSU, 0, gint小数端数計算)
			' Marks the row with the same transfer class that fncGet_1伝票 requires when it reads a
			' slip back.
			.intFRKUBN = 88
			' intSKUBN and intZKOSIN are reset only for a new slip; in other modes the values
			' loaded from the slip are kept.
			If genmMode = 処理Mode.新規 Then
				.intSKUBN = 0  '仮値
				.intZKOSIN = 0
			End If
			' The processing date comes from the header text box, converted through
			' modMyTool.fncCheck_CInt.
			.intNDATE = modMyTool.fncCheck_CInt(txtSDate.Text)
			' 画面上で変更可能な項目
			.strHINBAN = udtSYOHN.mstrHINBAN	 '品番
			.intCOLONO = udtSYOHN.mintCOLONO	 '色NO
			.intSIZENO = udtSYOHN.mintSIZENO	 'サイズNO
			.intKISETU = udtSYOHN.mintKISETU	 '季節
			.strCOLONAME = udtSYOHN.mstrCOLOR	 '色NAME
			.strSIZENAME = udtSYOHN.mstrSSIZE	 'サイズNAME
		End With
	End Sub
	'=========================================================================
	'   処 理 名 : 画面表示処理（詳細）
	'   関 数 名 : subDisp_MeisaiArray_1Line
	'   機能説明 : 画面の1行に、値をセットする
	'   備    考 :
	'=========================================================================
	Private Sub subDisp_MeisaiArray_1Line(ByVal intMRow As Integer)
		Dim intL As Integer
		intL = intMRow + 1
		With gudtMeisai(intL)
			mrs1Line(intMRow, "JAN").Value = .lngJAN
			mrs1Line(intMRow, "KOSU").Value = .decKOSU
			mrs1Line(intMRow, "BUMON").Value = .intBUMON
			' The purchase-price columns are written only when gintIni下代表示 is positive, matching
			' the slip display below.
			If gintIni下代表示 > 0 Then
				mrs1Line(intMRow, "DKIN").Value = .decDKIN
				mrs1Line(intMRow, "DKEI").Value = .decDKEI
			End If
			mrs1Line(intMRow, "UKIN").Value = .decUKIN
			mrs1Line(intMRow, "UKEI").Value = .decUKEI
		End With
	End Sub
#End Region
#Region "画面表示処理"

	'==========================================================================
	'   処 理 名 : 画面表示処理（１）
	'   関 数 名 : subDisp_MrsGrid_1Line
	'   機能説明 : データをマルチ行に表示
	'==========================================================================
	Private Sub subDisp_MrsGrid_1Line(ByVal udtkey As clsIDOT.ClsIDOT.Data_Key, ByVal intReadMax As Integer)
		Dim intMRow As Integer
		Dim intL As Integer
		Dim blnErr As Boolean
		' Only element 1 of gudtMeisai is shown, in grid row 0, which has exactly one row;
		' intReadMax is not used here.
		intMRow = 0		 'mrs line
		intL = 1
		'内部・画面項目の初期化
		gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}

		mrs1Line.MaxMRows = 1

			With gudtMeisai(intL)
				.intLine = intL
				'初期画面表示
				mrs1Line(intMRow, "JAN").Value = .lngJAN
				mrs1Line(intMRow, "BUMON").Value = .intBUMON
				mrs1Line(intMRow, "KOSU").Value = .decKOSU
				mrs1Line(intMRow, "UKIN").Value = .decUKIN
				mrs1Line(intMRow, "UKEI").Value = .decUKEI
				mrs1Line(intMRow, "BUMON_NM").Value = fncGetNM_MyTable(gdtbBUMON, .intBUMON)
				'品名の読込
				If .lngJAN > 0 Then
					' The product name is read with the company and store from the slip key, not
					' from the header text box.
					gobjSYOHN.mudtSYOHN(0).mintKAISYA = udtkey.intKAISYA
					gobjSYOHN.mudtSYOHN(0).mintTENPO = udtkey.intTENPO
					gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
					blnErr = gobjSYOHN.fnc商品_get
					If blnErr Then
						' A product that is missing or has a deletion date is still shown, with
						' the not-registered message as its name.
						If gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0 Then
							mrs1Line(intMRow, "JAN_NM").Value = gobjSYOHN.mudtSYOHN(0).mstrNM
						Else
							mrs1Line(intMRow, "JAN_NM").Value = gstrMsg商品未登録
						End If
					Else
						mrs1Line(intMRow, "JAN_NM").Value = gstrMsg商品未登録
					End If
				End If
				'翌朝更新行は、集計系の項目出力 
				If gintIni下代表示 > 0 Then
					mrs1Line(intMRow, "DKIN").Value = .decDKIN
					mrs1Line(intMRow, "DKEI").Value = .decDKEI
				End If
				' The loaded prices become the row's starting prices, so confirming them unchanged
				' keeps the tax-included values saved on the slip.
				gudtIniValue(intL).decDKIN = .decDKIN
				gudtIniValue(intL).decDKINS = .decDKINS
				gudtIniValue(intL).decUKIN = .decUKIN
				gudtIniValue(intL).decUKINS = .decUKINS
			End With
			mrs1Line.RowHeaders(mrs1Line.MaxMRows - 1, 0, 0).Caption = "*"
	End Sub

#End Region
#Region "部"
	Private Sub mrs1Line_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mrs1Line.MouseDown
		' Keeps the X coordinate of the last mouse press on the grid in the form field mintMouseX.
		mintMouseX = e.X
	End Sub
#End Region
#Region "Fkey"
	'==========================================================================
	'   処 理 名 : 伝票読込
	'   関 数 名 : fncGet_1伝票()
	'
	'   機能説明 : 伝票数をチェックし、組替伝票を読込む
	'   備    考 :
	'==========================================================================
	Private Function fncGet_1伝票(ByVal blnFullKey As Boolean) As Boolean
		Dim strMSG As String
		Dim intCount As Integer
		Dim blnErr As Boolean
		strMSG = ""
		blnErr = False
		' Exactly one matching slip is required. A negative count, zero or more than one each
		' shows a message and returns False.
		intCount = fncGetDenpCount(blnFullKey)
		If intCount < 0 Then strMSG = "伝票番号のチェック エラー。"
		If intCount = 0 Then strMSG = "この組替伝票はありません。"
		If intCount > 1 Then strMSG = "この組替伝票は複数あります。" & "  F11 検索 で選択して下さい。"
		If strMSG <> "" Then
			strMSG = strMSG & vbCrLf & "処理を中止します"
			MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return blnErr
		End If
		' The data read runs only after the sequence read succeeds; a failure in either step is
		' returned as False.
		blnErr = gobjIDOTZ.FncIdotz_SEQ_Get()
		If blnErr = True Then blnErr = gobjIDOTZ.FncIdotz_DATA_Get()
		If blnErr = True Then
			' A slip whose first detail row does not carry the transfer class 88, the value
			' entered rows get, is reported as not found.
			If gobjIDOTZ.mudtM(1).intFRKUBN <> 88 Then
				strMSG = "この組替伝票はありません。" & vbCrLf & "処理を中止します"
				MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If
		End If
		Return blnErr
	End Function
	'==========================================================================
	'   処 理 名 : 項目表示(ヘッダー・マルチ行)
	'   関 数 名 : sub表示_1伝票
	'   機能説明 : ヘッダー項目の表示を行う
	'   備    考 :
	'==========================================================================
	Private Sub sub表示_1伝票()
		Dim strMsg As String
		strMsg = ""
		'構造体を初期化
		gintReadMax = gobjIDOTZ.mintM_Raed_Max
		' ReDim without Preserve discards the previous rows. Five spare elements are added, and
		' gudtIniValue is reset to defaults until the grid display fills it.
		ReDim gudtMeisai(gintReadMax + 5)
		ReDim gudtIniValue(gintReadMax + 5)
		' Copying from index 0 keeps each read row at the same index, so detail row 1 lands in
		' gudtMeisai(1) and matches grid row 0.
		gobjIDOTZ.mudtM.CopyTo(gudtMeisai, 0)
		With Me
			' A slip kind of 分解 is shown as a split, and the merge option is hidden.
			' Otherwise it is shown as a merge, and the split option is hidden.
			If gobjIDOTZ.mudtKey.intKUBN = C_区分分解 Then
				.rdo分解.Checked = True
				.rdo統合.Visible = False
			Else
				.rdo統合.Checked = True
				.rdo分解.Visible = False
			End If
			.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, modMyTool.fncCheck_CInt(.txtTenpo.Text))
			' The person in charge and the memo in the header are taken from the first detail row.
			.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)
			.txtTanto.Text = gudtMeisai(1).lngTANTO.ToString()
			.txtBiko.Text = gudtMeisai(1).strMEMO
			.txtDDate.Text = Format(gobjIDOTZ.mudtKey.intDDATE, "####/##/##")
		End With
		'マルチ行表示
		Call subDisp_MrsGrid_1Line(gobjIDOTZ.mudtKey, gintReadMax)
		Call subDisp_MrsGrid(gobjIDOTZ.mudtKey, gintReadMax)		'下代計を計算し、画面に出力
		Call subTotal_Mrs()		 '下代額＆売上額の合計を計算し、画面に出力
		Call sub処理区分Fkey設定(genmMode)			'処理モード別,Fkey操作
		With Me
			' The key fields are locked once a slip is shown, so the loaded slip cannot be
			' switched by editing them.
			.txtTenpo.Enabled = False
			.cboTenpo.enabled=false
			.txtSDate.Enabled = False
			.txtDenp.Enabled = False
		End With
		' Change mode puts the cursor on the JAN cell; delete mode instead shows the F12 prompt
		' and moves focus to the execute key.
		If genmMode = 処理Mode.変更 Then
			mrs1Line.Focus()
			mrs1Line.ActiveCellKey="JAN"
		ElseIf genmMode = 処理Mode.削除 Then
			CntFP.mcntFPstrMsg = " F12実行で、この伝票を削除します。"
			CntFP.cntsubFP_Disp(5)
			CntFP.cntsubFP_Focus(F実行)
		End If
	End Sub
#End Region
#Region "共通処理"
	Private Function fnc検索_FrmDENP_GET() As Boolean
		Dim blnOK As Boolean
		blnOK = False
		' Sets up the search dialog's input filter. The store comes from the header, and the
		' sub-kind is 1 when split is selected, otherwise 2.
		With mobjDENP_Get
			.mcnnMate = gobjCommDB.mcnnMate
			.gintInMode = 1
			.gintInDenpNo = 81
			.gintInIKaisya = gintIni会社
			.gintIn区分 = 1
			.gintIn処理日付 = 99999999
			.gintIn伝票日付 = 99999999
			.gintIn店舗 = modMyTool.fncCheck_CInt(txtTenpo.Text)
			.glngIn担当者 = Nothing
			.gintIn伝票番号 = Nothing
			.gintIn店舗in = Nothing
			.glngIn振替Sub = IIf(rdo分解.Checked = True, 1, 2)
		End With
		' The dialog is modal. Only when it reports a selection through gblnOutFlag are its
		' results copied and True returned.
		mobjDENP_Get.ShowDialog()
		Me.Refresh()
		If mobjDENP_Get.gblnOutFlag = True Then

			With mobjDENP_Get
				txtSDate.Text = Format(.gintOut処理日付, "0000/00/00")
				txtDDate.Text = Format(.gintOut伝票日付, "0000/00/00")
				txtDenp.Text = .gintOut伝票番号.ToString
				txtTenpo.Text = .gintOut店舗.ToString
			End With
			' The full slip key, including the sequence number, is stored in gobjIDOTZ.mudtKey,
			' where the slip reading routines take it from.
			gobjIDOTZ.mintKaisya = gintIni会社
			With gobjIDOTZ
				.mudtKey.intKAISYA = gintIni会社
				.mudtKey.intS_DATE = mobjDENP_Get.gintOut処理日付
				.mudtKey.intTENPO = mobjDENP_Get.gintOut店舗
				.mudtKey.intKUBN = mobjDENP_Get.gintOut区分
				.mudtKey.intDDATE = mobjDENP_Get.gintOut伝票日付
				.mudtKey.intDENP = mobjDENP_Get.gintOut伝票番号
				.mudtKey.intSEQ = mobjDENP_Get.gintOut連番
			End With
			blnOK = True
		End If
		Return blnOK
	End Function
#End Region
End Class
