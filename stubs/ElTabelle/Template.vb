' GrapeCity.Win.ElTabelle（グリッド部品）の代わりに置く簡易版（スタンドイン）です。
' レイアウト（TemplateData / Template）、セル、列・行ヘッダ、列挙、イベント引数。
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Win.ElTabelle

    Public Enum MKeyAction
        Enter = 1           ' 次の入力可能セルへ（LeaveCell は MoveStatus.Cancel）
        InsertMRows         ' アクティブ行に空行を挿入（行数は変えず、最終行が押し出される）
        MoveToLeftCell      ' 前の入力可能セルへ
        CellTopLeft         ' アクティブ行の左上セルへ
        CellRight           ' すぐ右のセルへ（入力可能な時だけ）
        SheetCellCancel     ' 入力中の文字をセルに入った時の文字へ戻す
    End Enum

    Public Enum EditType
        OverwriteCell = 1   ' 上書き入力
        NoInput = 2         ' 入力不可（削除モード）
    End Enum

    ''' <summary>LeaveCell の移動理由。Enter キーで離れる時は Cancel（REJ は同じ値）、その他（矢印・マウス・プログラム）は Move</summary>
    Public Enum MoveStatus
        Cancel = 0
        REJ = 0
        Move = 1
    End Enum

    Public Enum CellNotifyEvents
        Check = 1
    End Enum

    Public Class MLeaveCellEventArgs
        Inherits EventArgs
        Public Cancel As Boolean
        Public ReadOnly MoveStatus As MoveStatus
        Friend Sub New(ByVal enmStatus As MoveStatus)
            MoveStatus = enmStatus
        End Sub
    End Class

    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class

    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Name As CellNotifyEvents = CellNotifyEvents.Check
    End Class

    Public Class MRowInsertedEventArgs
        Inherits EventArgs
        Public ReadOnly MRow As Integer
        Friend Sub New(ByVal intMRow As Integer)
            MRow = intMRow
        End Sub
    End Class

    ''' <summary>セル位置（MRow, 列, 行）。列・行は Template.Cells(列, 行) と同じ番号</summary>
    Public Class MPosition
        Public ReadOnly MRow, Column, Row As Integer
        Public Sub New(ByVal intMRow As Integer, ByVal intColumn As Integer, ByVal intRow As Integer)
            MRow = intMRow : Column = intColumn : Row = intRow
        End Sub
    End Class

    ''' <summary>
    ''' レイアウトの文字表現（resx の値）。1行目「RowHeader=幅」、以降1セル1行で
    ''' 「列,行,キー,種類,幅,入力可,見出し」（種類 N:数値（続く数は整数部の桁数、無ければ13） T:文字 C:チェック、入力可 1/0、キーが空なら空き枠）。
    ''' </summary>
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Friend ReadOnly Text As String
        Public Sub New(ByVal strText As String)
            Text = strText
        End Sub
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then Return New TemplateData(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    ''' <summary>シートのレイアウト。Cells(列, 行) が新しい行のセルの元になる</summary>
    Public Class Template
        Friend RowHeaderWidth As Integer = 40
        Friend HeadH As Integer = 20    ' 列ヘッダ1段の高さ
        Friend RowH As Integer = 22     ' セル1段の高さ
        Friend ReadOnly List As New List(Of TemplateCell)

        Friend Sub New(ByVal strText As String)
            For Each strLine As String In strText.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                strLine = strLine.Trim
                If strLine.StartsWith("RowHeader=") Then
                    RowHeaderWidth = CInt(strLine.Substring(10))
                ElseIf strLine <> "" Then
                    Dim a() As String = strLine.Split({","c}, 7)
                    List.Add(New TemplateCell With {.Col = CInt(a(0)), .Row = CInt(a(1)), .Key = a(2), .Kind = a(3).Substring(0, 1),
                             .Digits = If(a(3).Length > 1, CInt(a(3).Substring(1)), 13), .Width = CInt(a(4)), .CanActivate = (a(5) = "1"), .Caption = a(6)})
                End If
            Next
            ' 行ごとに列番号順で左から並べる
            List.Sort(Function(p, q) If(p.Row <> q.Row, p.Row - q.Row, p.Col - q.Col))
            Dim intX As Integer = 0
            For i As Integer = 0 To List.Count - 1
                If i > 0 AndAlso List(i).Row <> List(i - 1).Row Then intX = 0
                List(i).X = intX
                intX += List(i).Width
            Next
        End Sub

        Friend Sub Scale(ByVal factor As SizeF)
            RowHeaderWidth = CInt(RowHeaderWidth * factor.Width)
            HeadH = CInt(HeadH * factor.Height)
            RowH = CInt(RowH * factor.Height)
            For Each t As TemplateCell In List
                t.Width = CInt((t.X + t.Width) * factor.Width) - CInt(t.X * factor.Width)
                t.X = CInt(t.X * factor.Width)
            Next
        End Sub

        Public ReadOnly Property Cells(ByVal intCol As Integer, ByVal intRow As Integer) As TemplateCell
            Get
                Return List.Find(Function(c) c.Col = intCol AndAlso c.Row = intRow)
            End Get
        End Property
    End Class

    ''' <summary>テンプレートのセル。列ヘッダ（ColumnHeaders(列, 行)）も兼ねる</summary>
    Public Class TemplateCell
        Friend Col, Row, X, Width, Digits As Integer
        Friend Key, Kind As String
        Friend Sheet As MultiRowSheet
        Private mstrCaption As String
        Public CanActivate As Boolean           ' 新しい行のセルの入力可否
        Public Text As String = ""              ' 新しい行のセルの文字
        Public Editor As Editors.NumberEditor   ' 数値の書式

        Public Property Caption As String
            Get
                Return mstrCaption
            End Get
            Set(ByVal value As String)
                mstrCaption = value
                If Sheet IsNot Nothing Then Sheet.Invalidate()
            End Set
        End Property

        Public Property Value As Object
            Get
                Return Caption
            End Get
            Set(ByVal value As Object)
                Caption = CStr(value)
            End Set
        End Property

        Public ReadOnly Property Size As Size
            Get
                Return New Size(Width, Sheet.Template.HeadH)
            End Get
        End Property

        ''' <summary>値の表示文字。数値は書式（NumberEditor があればその書式、なければそのまま）</summary>
        Friend Function FormatValue(ByVal objValue As Object, ByVal blnEdit As Boolean) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""
            If Kind = "C" Then Return ""
            If Kind <> "N" OrElse Not IsNumeric(objValue) Then Return CStr(objValue)
            If Editor IsNot Nothing Then
                Return CDec(objValue).ToString(If(blnEdit, Editor.Format, Editor.DisplayFormat).Pattern)
            End If
            Return CDec(objValue).ToString("0.############")
        End Function
    End Class

    ''' <summary>1行（MRow）。行ヘッダの表示文字 Caption を持つ（設定がなければ行番号を表示）</summary>
    Public Class MRow
        Friend ReadOnly Cells As New List(Of Cell)
        Private ReadOnly mSheet As Control
        Private mstrCaption As String

        Friend Sub New(ByVal sheet As MultiRowSheet, ByVal tmpl As Template)
            mSheet = sheet
            For Each t As TemplateCell In tmpl.List
                Cells.Add(New Cell(sheet, t, Me))
            Next
        End Sub

        Public Property Caption As String
            Get
                Return mstrCaption
            End Get
            Set(ByVal value As String)
                mstrCaption = value
                mSheet.Invalidate()
            End Set
        End Property
    End Class

    ''' <summary>行のセル。アクティブセルの Text は入力中の文字（数値セルは空か符号・小数点だけなら "0"）</summary>
    Public Class Cell
        Friend ReadOnly T As TemplateCell
        Friend ReadOnly Owner As MRow
        Private ReadOnly mSheet As MultiRowSheet
        Private mobjValue As Object
        Public CanActivate As Boolean

        Friend Sub New(ByVal sheet As MultiRowSheet, ByVal tc As TemplateCell, ByVal row As MRow)
            mSheet = sheet
            T = tc
            Owner = row
            Reset()
        End Sub

        Friend Sub Reset()
            CanActivate = T.CanActivate
            mobjValue = If(T.Kind = "C", CObj(0), If(T.Text = "", Nothing, T.Text))
        End Sub

        Public Property Value As Object
            Get
                Return mobjValue
            End Get
            Set(ByVal value As Object)
                mobjValue = value
                mSheet.CellChanged(Me)
            End Set
        End Property

        Public Property Text As String
            Get
                Dim str As String = If(mSheet.ActiveCell Is Me, mSheet.EditorText, T.FormatValue(mobjValue, False))
                If T.Kind = "N" AndAlso str.Trim("-"c, "."c, " "c) = "" Then Return "0"
                Return str
            End Get
            Set(ByVal value As String)
                If mSheet.ActiveCell Is Me Then
                    mSheet.EditorText = value
                Else
                    Me.Value = value
                End If
            End Set
        End Property

        ''' <summary>入力中の文字をセルの値にする</summary>
        Friend Sub Commit(ByVal strText As String)
            Select Case T.Kind
                Case "N"
                    strText = strText.Trim
                    mobjValue = If(strText.Trim("-"c, "."c) = "", Nothing, If(IsNumeric(strText), CObj(CDec(strText)), strText))
                Case "T"
                    mobjValue = strText
            End Select
        End Sub
    End Class

    Public Class ColumnHeaderCollection
        Private ReadOnly mSheet As MultiRowSheet
        Friend Sub New(ByVal sheet As MultiRowSheet)
            mSheet = sheet
        End Sub
        Default Public ReadOnly Property Item(ByVal intCol As Integer, ByVal intRow As Integer) As TemplateCell
            Get
                Return mSheet.Template.Cells(intCol, intRow)
            End Get
        End Property
    End Class

    Public Class RowHeaderCollection
        Private ReadOnly mSheet As MultiRowSheet
        Public MaxMHeaders As Integer
        Friend Sub New(ByVal sheet As MultiRowSheet)
            mSheet = sheet
        End Sub
        ''' <summary>
        ''' This stub ignores intCol and intRow and returns the whole MRow, so setting Caption
        ''' changes the header text of the entire row, whereas the library's three-index form
        ''' addresses one row-header cell.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal intCol As Integer, ByVal intRow As Integer) As MRow
            Get
                Return mSheet.Rows(intMRow)
            End Get
        End Property
        ''' <summary>
        ''' This stub ignores intCol and returns the single row-header width, while the library
        ''' keeps a separate width for each row-header column.
        ''' </summary>
        Public Function GetColumnWidth(ByVal intCol As Integer) As Integer
            Return mSheet.Template.RowHeaderWidth
        End Function
    End Class

    Public Class RowFooterCollection
        Public MaxMFooters As Integer
    End Class

    ''' <summary>キーに割り当てる動作。-1 は「何もしない」</summary>
    Public Class ShortcutCollection
        Friend ReadOnly Map As New Dictionary(Of Keys, Integer())
        Public Sub Add(ByVal key As Keys, ByVal actions() As MKeyAction)
            Map(key) = Array.ConvertAll(actions, Function(a) CInt(a))
        End Sub
        Public Sub Add(ByVal key As Keys, ByVal actions() As Integer)
            Map(key) = actions
        End Sub
    End Class

End Namespace

Namespace GrapeCity.Win.ElTabelle.Editors

    ''' <summary>数値の書式。.NET の書式文字列（例 "###,###,##0.00"）だけを使い、残りの引数は受けるだけ</summary>
    Public Class NumberFormat
        Friend ReadOnly Pattern As String
        Public Sub New(ByVal strPattern As String, ByVal ParamArray astrOthers() As String)
            Pattern = strPattern
        End Sub
    End Class

    Public Class NumberEditor
        Public SpinOnKeys As Boolean
        Public Format As NumberFormat
        Public DisplayFormat As NumberFormat
    End Class

End Namespace
