Namespace Global.clsBUMON

    ''' <summary>
    ''' 部門マスタ（BUMON）の読込
    ''' </summary>
    Public Class mclsBUMON

        Public Structure Data
            Dim mintKAISYA As Integer
            Dim mintCD As Integer
            Dim mstrNM As String
            Dim mintSIRTAX As Integer     '0:課税 1:給対食 2:非課税
            Dim mintIKUBN As Integer
        End Structure

        ''' <summary>
        ''' Only element 0 is used; the caller sets its mintKAISYA and mintCD before calling
        ''' fnc部門_get.
        ''' </summary>
        Public mudtBUMON() As Data

        Public Function fnc部門_get() As Boolean
            Dim dtb As DataTable = fncSelect("SELECT * FROM BUMON WHERE KAISYA = @KAISYA AND CD = @CD", _
                                             "KAISYA", mudtBUMON(0).mintKAISYA, "CD", mudtBUMON(0).mintCD)
            If dtb.Rows.Count = 0 Then Return False
            ' On a hit element 0 is replaced by the row's data; with no row it is left as given.
            ' The 4 equals the length of each field prefix such as mint or mstr, as 3 does for the
            ' three-letter prefixes in ClsIDOT.
            mudtBUMON(0) = CType(fncRowToData(dtb.Rows(0), mudtBUMON(0), 4), Data)
            Return True
        End Function

    End Class

End Namespace
