Namespace Global.clsTANTO

    ''' <summary>
    ''' 担当者マスタ（TANTO）の読込
    ''' </summary>
    Public Class clsTANTO

        Public mintKAISYA As Integer
        Public mlngCD As Long
        ''' <summary>
        ''' On a miss the fields below are not touched, so values from an earlier successful call
        ''' remain.
        ''' </summary>
        Public mstrTANTO_Name As String = ""
        Public mintPassWord As Integer
        Public mintLevel As Integer

        ''' <summary>会社・担当者コードの登録チェック（名称・パスワード・レベルを取得）</summary>
        Public Function fncTANTO_Check() As Boolean
            ' Both mintKAISYA and mlngCD must be set before calling; the code must exist for that
            ' company.
            Dim dtb As DataTable = fncSelect("SELECT NM, PASSWORD, LVL FROM TANTO WHERE KAISYA = @KAISYA AND CD = @CD", _
                                             "KAISYA", mintKAISYA, "CD", mlngCD)
            If dtb.Rows.Count = 0 Then Return False
            With dtb.Rows(0)
                mstrTANTO_Name = .Item("NM").ToString
                mintPassWord = CInt(.Item("PASSWORD"))
                mintLevel = CInt(.Item("LVL"))
            End With
            Return True
        End Function

    End Class

End Namespace
