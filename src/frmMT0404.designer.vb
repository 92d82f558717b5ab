<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMT0404
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents lblKOSU As System.Windows.Forms.Label
    Friend WithEvents lblDKEI As System.Windows.Forms.Label
    Friend WithEvents lblUKEI As System.Windows.Forms.Label
    Friend WithEvents pnlTAIL As System.Windows.Forms.Panel
    Friend WithEvents lblTkosu As System.Windows.Forms.Label
    Friend WithEvents lblTUkei As System.Windows.Forms.Label
    Friend WithEvents lblTDkei As System.Windows.Forms.Label
    Friend WithEvents pnlKey As System.Windows.Forms.Panel
    Friend WithEvents cboTenpo As System.Windows.Forms.ComboBox
    Friend WithEvents txtTenpo As NnsTextBox.NnsTextBox
    Friend WithEvents lblTenpoNM As System.Windows.Forms.Label
    Friend WithEvents lblTenpoCD As System.Windows.Forms.Label
    Friend WithEvents cboTanto As System.Windows.Forms.ComboBox
    Friend WithEvents txtTanto As NnsTextBox.NnsTextBox
    Friend WithEvents txtDenp As NnsTextBox.NnsTextBox
    Friend WithEvents txtDDate As NnsTextBox.NnsTextBox
    Friend WithEvents txtSDate As NnsTextBox.NnsTextBox
    Friend WithEvents lblDenp As System.Windows.Forms.Label
    Friend WithEvents lblDDate As System.Windows.Forms.Label
    Friend WithEvents lblSDate As System.Windows.Forms.Label
    Friend WithEvents lblBiko As System.Windows.Forms.Label
    Friend WithEvents txtBiko As NnsTextBox.NnsTextBox
    Friend WithEvents lblTantoNM As System.Windows.Forms.Label
    Friend WithEvents lblTantoCD As System.Windows.Forms.Label
    Friend WithEvents mrsMEISAI As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents mrs1Line As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents grpKUBN As System.Windows.Forms.GroupBox
    Friend WithEvents rdo統合 As System.Windows.Forms.RadioButton
    Friend WithEvents rdo分解 As System.Windows.Forms.RadioButton
    Friend WithEvents pnl下へ As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbl下矢印 As System.Windows.Forms.Label
    Friend WithEvents pnl上へ As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label

    Private Const C_FILE_MyXML As String = "\INI\MT0404_組替入力.xml"

    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const Fフリー As Integer = 5
    Private Const F新規 As Integer = 6
    Private Const F変更 As Integer = 7
    Private Const F削除 As Integer = 8
    Private Const F印刷 As Integer = 9
    Private Const F検索 As Integer = 11
    Private Const F実行 As Integer = 12
    Private Const F担当 As Integer = 13
    Private Const F設定 As Integer = 17

    Private Const C_区分分解 As Integer = 11    '伝票区分 11:分解
    Private Const C_区分統合 As Integer = 12    '伝票区分 12:統合

    Private mblnChk_Cancel As Boolean   'CancelEventのチェック

    Private mblnERR_On As Boolean       'エラーフラグ
    Private blnFlgUpKey As Boolean
    Private mXml画面定義 As XmlData   'XMLデータ

    '２度処理防止

    Private mIniCnnState As ConnectionState

    'ASP.NET利用中かのフラグ

    'グリッドの列設定変更時のスキップ用

    Private mintMouseX As Integer     'マウス座標
    Private mintPosX1_mrsJAN As Integer    'mrsJan排他Min値
    Private mintPosX2_mrsJAN As Integer    'mrsJan排他Max値
    Private mintPosX1_mrsBUMON As Integer  'mrsBumon排他Min値
    Private mintPosX2_mrsBUMON As Integer  'mrsBumon排他Max値


End Class
