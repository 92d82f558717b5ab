Namespace Global.cntHaedPanel

    ''' <summary>
    ''' ヘッダ表示部（0: タイトル、1: 名称、2: バージョン、3/4: 店舗、5/6: 端末、7/8/9: 担当者）
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>
        ''' Indexes follow the class summary. Set the entries, then call mcntHP_Disp to show them.
        ''' </summary>
        Public mcntHP_NAME(9) As String

        Private mlblName(9) As Label
        Private mflpLine As New FlowLayoutPanel     '1～9 を並べる行

        Public Sub New()
            Dim i As Integer

            Me.TabStop = False
            For i = 0 To 9
                mlblName(i) = New Label
                mlblName(i).AutoSize = True
            Next i

            'タイトル（大きく中央）
            With mlblName(0)
                ' The title fills whatever space the bottom line leaves, centred.
                .AutoSize = False
                .Dock = DockStyle.Fill
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = New Font(Me.Font.FontFamily, 18, FontStyle.Bold)
            End With

            With mflpLine
                .Dock = DockStyle.Bottom
                .Height = 26
                .Padding = New Padding(310, 0, 0, 0)    '左下は処理区分の表示欄
                ' Without wrapping, items 1–9 stay on one 26px line; text that does not fit is
                ' clipped instead of moving to a new line.
                .WrapContents = False
                For i = 1 To 9
                    mlblName(i).Font = New Font(Me.Font.FontFamily, 10)
                    '店舗・端末・担当者の前は間を空ける
                    If i = 3 OrElse i = 5 OrElse i = 7 Then mlblName(i).Margin = New Padding(24, 3, 0, 3)
                    .Controls.Add(mlblName(i))
                Next i
            End With

            ' Docking is laid out from the last-added control first, so the bottom line takes its
            ' 26px before the title fills the rest.
            Me.Controls.Add(mlblName(0))
            Me.Controls.Add(mflpLine)
            mcntHP_Init()
        End Sub

        ''' <summary>表示内容を消す</summary>
        Public Sub mcntHP_Init()
            Dim i As Integer

            For i = 0 To 9
                mcntHP_NAME(i) = ""
            Next i
            ' Updates the labels as well as the array, so the panel shows blanks at once.
            mcntHP_Disp()
        End Sub

        ''' <summary>mcntHP_NAME を表示</summary>
        Public Sub mcntHP_Disp()
            Dim i As Integer

            For i = 0 To 9
                mlblName(i).Text = mcntHP_NAME(i)
            Next i
        End Sub

    End Class

End Namespace

Namespace Global.cntHaedPanel86

    ''' <summary>ヘッダ表示部（設定画面用）</summary>
    Public Class cntHeadPanel86
        Inherits Global.cntHaedPanel.cntHeadPanel
    End Class

End Namespace
