''' <summary>
''' 業務のテストが通らない規則：端数処理の3方式、未登録の部門・担当者、税率の無い会社は起動しない
''' </summary>
Public Class DataTests

    <Fact> Public Sub 端数処理の3方式と_未登録の部門と担当者と_税率が無ければ起動しない()
        subReset()
        ' At 0 decimals, 361.5 gives 361 with 切捨 and 362 with 四捨五入, and -361.2 gives -362 with 切上,
        ' so rounding up moves a negative value away from zero.
        Assert.Equal(361D, modMyTool.fncRound(361.5D, 0, modMyTool.C_切捨))
        Assert.Equal(362D, modMyTool.fncRound(361.5D, 0, modMyTool.C_四捨五入))
        Assert.Equal(-362D, modMyTool.fncRound(-361.2D, 0, modMyTool.C_切上))

        Dim objBumon As New clsBUMON.mclsBUMON
        objBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
        objBumon.mudtBUMON(0).mintKAISYA = 1
        objBumon.mudtBUMON(0).mintCD = 99
        Assert.False(objBumon.fnc部門_get())
        Assert.False(New clsTANTO.clsTANTO With {.mintKAISYA = 1, .mlngCD = 3}.fncTANTO_Check())

        Assert.Equal("", fncInitDB())
        ' Emptying TAXMF on the open connection makes the second fncInitDB return a non-empty
        ' message, where it returned an empty string with the test data loaded.
        Using cmd As New Npgsql.NpgsqlCommand("DELETE FROM TAXMF", gobjCommDB.mcnnMate)
            cmd.ExecuteNonQuery()
        End Using
        Assert.NotEqual("", fncInitDB())
    End Sub
End Class
