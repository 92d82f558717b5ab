' Builds a Windows form whose constructors all run the designer setup, put the product version
' into the shared gstrVER string and place the up panel exactly over the down panel. Overloads
' that take a clsCommDB.mclsCommDB object also store it in the shared gobjCommDB field.
Imports System.Windows.Forms                        'Formを使用する場合
Imports System.IO.IsolatedStorage                   'ローカル環境への書込用
Imports System.IO                                   'ローカル環境への書込用（ファイル操作時）
Imports Microsoft.VisualBasic
Imports cntHaedPanel.cntHeadPanel
Imports clsCommDB.mclsCommDB
Imports clsMasterGet


Partial Public Class frmMT0404
    Inherits System.Windows.Forms.Form


#Region "変数宣言"
    '----- ANAKEY使用可否 -----
    Dim mblnFkeyUse(24) As Boolean

    '----- ENTER動作制御用ﾌﾗｸﾞ -----
    Private mblnEnterFlag As Boolean                        '接続・切断で使用
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds eight controls, indices 0 through 7.
    ''' </summary>
    Private mctrlKey(7) As Control
    Private mblnDoubleAction As Boolean = False             'マウスダブルクリック動作制御用（マスタメンテ起動可否）

    '----- 単価マスタ「更新ボタン」制限制御 -----
    Private mblnModeASP As Boolean = False                  '処理区分　True:追加モード、False:修正モード
    Private mblnBUMON As Boolean = False                    '採用部門マスタ、納品先、伝票番号
    Private mblnEOS As Boolean = False                      '採用部門マスタ、納品先、伝票番号
    Private mstrtxtEOSValue As String                       'EOS売変部門マスタ検索用変数

    Private C_OFSET As Integer = 2                          '検証処理用列数

#End Region
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Sub New()
        'この呼び出しは必ず初期化関数の先頭に記述してください、
        '非表示部分の内容は[InitializeComponent 非表示部分の内容]を参照してください。
        ' デザイナーサポートに必要Formの初期化関数
        InitializeComponent()

        'アセンブリの部分のバージョンを表示する。
        gstrVER = "Ver " & Me.ProductVersion

        ' Copying only Top and Left makes both panels start at the same point, while each keeps
        ' its designed size.
        pnl上へ.Top = pnl下へ.Top
        pnl上へ.Left = pnl下へ.Left

    End Sub

    Sub New(ByVal strArg As String)
        ' Chaining to the parameterless constructor first means the controls exist and the panels
        ' are aligned before this overload returns.
        Me.New()
    End Sub

    Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
        Me.New()
        ' Assigned after Me.New, so the caller's object replaces gobjCommDB only once designer
        ' initialization has completed.
        gobjCommDB = objCommDB
    End Sub

    Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strArg As String)
        ' The string argument changes nothing here, so this overload behaves the same as the one
        ' taking only the database object.
        Me.New()
        gobjCommDB = objCommDB
    End Sub
End Class
