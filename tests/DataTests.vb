''' <summary>
''' データクラス（clsCommDB・ClsIDOT・商品・部門・担当者）をフォームと同じ呼び方で
''' </summary>
Public Class DataTests

    Public Sub New()
        subReset()
        gobjIDOTZ = New clsIDOT.ClsIDOT
    End Sub

    ''' <summary>上段1行＋下段の明細（下段は保存時の符号）</summary>
    Private Function fncSlip(ByVal intDENP As Integer, ByVal intDDATE As Integer, ByVal ParamArray lngJAN() As Long) As Boolean
        subMakeSlip(intDENP, intDDATE, lngJAN)
        Return gobjIDOTZ.FncIdotz_Insert_Syori()
    End Function

    Private Sub subMakeSlip(ByVal intDENP As Integer, ByVal intDDATE As Integer, ByVal ParamArray lngJAN() As Long)
        Dim udtM(lngJAN.Length) As clsIDOT.ClsIDOT.Data_M
        For i As Integer = 1 To lngJAN.Length
            udtM(i).lngJAN = lngJAN(i - 1)
            udtM(i).decKOSU = If(i = 1, 1, -2)
            udtM(i).intFRKUBN = 88
        Next
        udtM(1).strMEMO = "メモ"
        With gobjIDOTZ
            .mudtKey = New clsIDOT.ClsIDOT.Data_Key With {.intKAISYA = 1, .intS_DATE = 20261215, .intTENPO = 1, .intKUBN = 11, .intDDATE = intDDATE, .intDENP = intDENP}
            .mudtM = udtM
            .mintM_udt_Max = lngJAN.Length
            .mlngTANTO = 2
        End With
    End Sub

    <Fact> Public Sub 分解伝票の登録と読込_削除チェック行は登録しない()
        subMakeSlip(5002, 20261214, 4900000000011, 4900000000028, 4900000000035, 4900000000042)
        gobjIDOTZ.mudtM(3).intchkDelete = 1
        Assert.True(gobjIDOTZ.FncIdotz_Insert_Syori())
        gobjIDOTZ.mudtKey = New clsIDOT.ClsIDOT.Data_Key With {.intKAISYA = 1, .intS_DATE = 20261215, .intTENPO = 1, .intKUBN = 11, .intDENP = 5002}
        Assert.True(gobjIDOTZ.FncIdotz_SEQ_Get())
        Assert.True(gobjIDOTZ.FncIdotz_DATA_Get())
        With gobjIDOTZ
            Assert.Equal(3, .mintM_Raed_Max)
            Assert.Equal(4900000000011, .mudtM(1).lngJAN)
            Assert.Equal(4900000000028, .mudtM(2).lngJAN)
            Assert.Equal(4900000000042, .mudtM(3).lngJAN)
            Assert.Equal(-2D, .mudtM(3).decKOSU)
            Assert.Equal("メモ", .mudtM(1).strMEMO)
            Assert.Equal(2L, .mudtM(1).lngTANTO)
            Assert.Equal(88, .mudtM(1).intFRKUBN)
            Assert.Equal(20261214, .mudtKey.intDDATE)
            Assert.Equal(11, .mudtKey.intKUBN)
        End With
    End Sub

    <Fact> Public Sub 伝票数は伝票日付ありなしで数え_同じ番号の二伝票は二()
        Assert.True(fncSlip(6001, 20261201, 4900000000011, 4900000000028))
        Assert.True(fncSlip(6001, 20261202, 4900000000011, 4900000000035))
        With gobjIDOTZ
            .mudtKey.intDDATE = 20261201
            Assert.Equal(1, .FncIdotz_Check_SEQ())
            .mudtKey.intDDATE = 20261130
            Assert.Equal(0, .FncIdotz_Check_SEQ())
            .mudtKey.intDDATE = 0
            Assert.Equal(2, .FncIdotz_Check_SEQ())
            .mudtKey.intKUBN = 12
            Assert.Equal(0, .FncIdotz_Check_SEQ())
        End With
    End Sub

    <Fact> Public Sub 変更は明細と伝票日付を書き換え_削除で消える()
        Assert.True(fncSlip(7001, 20261201, 4900000000011, 4900000000028))
        With gobjIDOTZ
            Assert.True(.FncIdotz_DATA_Get())
            .mudtM(2).decKOSU = -5
            .mudtKey.intDDATE = 20261210
            .mintM_udt_Max = .mintM_Raed_Max
            Assert.True(.FncIdotz_Update_Syori())
            .mudtKey.intDDATE = 0
            Assert.True(.FncIdotz_DATA_Get())
            Assert.Equal(-5D, .mudtM(2).decKOSU)
            Assert.Equal(20261210, .mudtKey.intDDATE)
            Assert.Equal(1, .FncIdotz_Check_SEQ())
            Assert.True(.FncIdotz_Delete_Syori())
            Assert.Equal(0, .FncIdotz_Check_SEQ())
            Assert.False(.FncIdotz_DATA_Get())
        End With
    End Sub

    <Fact> Public Sub 商品は未登録と削除日付と部門を読む()
        Dim objSYOHN As New clsSYOHN.mclsSYOHN
        objSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
        With objSYOHN.mudtSYOHN(0)
            .mintKAISYA = 1 : .mintTENPO = 1 : .mlngCD = 4999999999999
        End With
        Assert.False(objSYOHN.fnc商品_get())
        objSYOHN.mudtSYOHN(0).mlngCD = 4900000000059
        Assert.True(objSYOHN.fnc商品_get())
        Assert.Equal(20250101, objSYOHN.mudtSYOHN(0).mintDELDATE)
        objSYOHN.mudtSYOHN(0).mlngCD = 4900000000028
        Assert.True(objSYOHN.fnc商品_get())
        Assert.Equal("タオル", objSYOHN.mudtSYOHN(0).mstrNM)
        Assert.Equal(330D, objSYOHN.mudtSYOHN(0).mdecDKINS)

        Dim objBumon As New clsBUMON.mclsBUMON
        objBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
        objBumon.mudtBUMON(0).mintKAISYA = 1
        objBumon.mudtBUMON(0).mintCD = objSYOHN.mudtSYOHN(0).mintBUMON
        Assert.True(objBumon.fnc部門_get())
        Assert.Equal("雑貨", objBumon.mudtBUMON(0).mstrNM)
        objBumon.mudtBUMON(0).mintCD = 99
        Assert.False(objBumon.fnc部門_get())
    End Sub

    <Fact> Public Sub 担当者はパスワードありなしと未登録()
        Dim objTanto As New clsTANTO.clsTANTO With {.mintKAISYA = 1, .mlngCD = 1}
        Assert.True(objTanto.fncTANTO_Check())
        Assert.Equal(0, objTanto.mintPassWord)
        objTanto.mlngCD = 2
        Assert.True(objTanto.fncTANTO_Check())
        Assert.Equal("佐藤花子", objTanto.mstrTANTO_Name)
        Assert.Equal(1234, objTanto.mintPassWord)
        Assert.Equal(2, objTanto.mintLevel)
        objTanto.mlngCD = 3
        Assert.False(objTanto.fncTANTO_Check())
    End Sub

    <Fact> Public Sub 伝票番号の採番は毎回次の番号()
        gobjCommDB.pfcGetIdotzSEQ_999()
        Dim intFirst As Integer = gobjCommDB.mintIdotzSEQ_999
        gobjCommDB.pfcGetIdotzSEQ_999()
        Assert.Equal(1001, intFirst)
        Assert.Equal(1002, gobjCommDB.mintIdotzSEQ_999)
    End Sub

    <Fact> Public Sub 端数処理と税込額と数値変換()
        Assert.Equal(361D, modMyTool.fncRound(361.5D, 0, modMyTool.C_切捨))
        Assert.Equal(362D, modMyTool.fncRound(361.5D, 0, modMyTool.C_四捨五入))
        Assert.Equal(-362D, modMyTool.fncRound(-361.2D, 0, modMyTool.C_切上))
        Assert.True(fncInitDB() = "")
        Assert.Equal(108D, modMyTool.fncGet税込額(100, modMyTool.C_切捨, 10))
        Assert.Equal(110D, modMyTool.fncGet税込額(100, modMyTool.C_切捨, 20))
        Assert.Equal(20261215, modMyTool.fncCheck_CInt("2026/12/15"))
        Assert.Equal(0, modMyTool.fncCheck_CInt("abc"))
        Assert.False(modMyTool.fncCheckJAN_Tool("12a", True))
        fncSelect("DELETE FROM TAXMF")
        Assert.NotEqual("", fncInitDB())
    End Sub
End Class
