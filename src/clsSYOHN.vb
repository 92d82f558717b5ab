Namespace Global.clsSYOHN

    ''' <summary>
    ''' 商品マスタ（SYOHN）の読込
    ''' </summary>
    Public Class mclsSYOHN

        Public Structure Data
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mlngCD As Long
            Dim mstrNM As String
            Dim mintBUMON As Integer
            Dim mintSIIRE As Integer
            Dim mintMAKER As Integer
            Dim mintSETKUB As Integer
            Dim mintSIRTAX As Integer     '0:課税 1:給対食 2:非課税 9:部門による
            Dim mintITAK As Integer
            Dim mdecDKIN As Decimal
            Dim mdecDKINS As Decimal
            Dim mdecUKIN As Decimal
            Dim mdecUKINS As Decimal
            Dim mintDELDATE As Integer
            Dim mstrHINBAN As String
            Dim mintCOLONO As Integer
            Dim mintSIZENO As Integer
            Dim mintKISETU As Integer
            Dim mstrCOLOR As String
            Dim mstrSSIZE As String
        End Structure

        ''' <summary>
        ''' Only element 0 is used; the caller sets its mintKAISYA, mintTENPO and mlngCD first.
        ''' </summary>
        Public mudtSYOHN() As Data

        ''' <summary>会社・店舗（店舗の商品が無ければ全店共通）・コードで mudtSYOHN(0) を読む</summary>
        Public Function fnc商品_get() As Boolean
            Dim dtb As DataTable
            With mudtSYOHN(0)
                ' With TENPO DESC the store's own row comes before the shared TENPO 0 row;
                ' example: for store 5 with rows at 5 and 0, the row at 5 is used, and for a code
                ' found only at 0 that row is used.
                dtb = fncSelect("SELECT * FROM SYOHN WHERE KAISYA = @KAISYA AND TENPO IN (0, @TENPO) AND CD = @CD ORDER BY TENPO DESC", _
                                "KAISYA", .mintKAISYA, "TENPO", .mintTENPO, "CD", .mlngCD)
            End With
            ' With no row the function returns False and element 0 keeps the values the caller
            ' set.
            If dtb.Rows.Count = 0 Then Return False
            ' Only the first row is copied into element 0; 4 is the length of the field prefixes
            ' such as mint and mlng.
            mudtSYOHN(0) = CType(fncRowToData(dtb.Rows(0), mudtSYOHN(0), 4), Data)
            Return True
        End Function

    End Class

End Namespace
