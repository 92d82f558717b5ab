Option Explicit On

''' <summary>
''' ＥＯＳコード → ＪＡＮ変換（複数ある時は一覧から選択）
''' </summary>
Public Class frmEosCode
    Inherits System.Windows.Forms.Form

    ''' <summary>変換後のＪＡＮ（1件の時、または選択時）</summary>
    Public gstrJan As String = ""

    ''' <summary>
    ''' Holds the rows of the last GetJanFromEosCode call; Load builds the list from it, so that
    ''' call must come before ShowDialog for any rows to appear.
    ''' </summary>
    Private mdtbJAN As DataTable
    Private WithEvents mlvw As ListView

    Public Sub New()
        subInitDialog(Me, 520, 260)
        Me.Text = "ＥＯＳコード検索"
        mlvw = fncNewList(Me)
        With mlvw.Columns
            .Add("商品コード", 150, HorizontalAlignment.Right)
            .Add("商品名", 250)
            .Add("店舗", 60, HorizontalAlignment.Right)
        End With
    End Sub

    ''' <summary>
    ''' ＥＯＳコードの商品を探す（会社 gintIni会社、全店共通(0)と店舗の商品、削除除く）
    ''' </summary>
    ''' <param name="lngEOS">ＥＯＳコード</param>
    ''' <param name="intTENPO">店舗</param>
    ''' <param name="intMode">0 固定</param>
    ''' <returns>件数（1件の時 gstrJan にＪＡＮ）</returns>
    Public Function GetJanFromEosCode(ByVal lngEOS As Long, ByVal intTENPO As Integer, ByVal intMode As Integer) As Integer
        ' DISTINCT ON keeps the first row for each CD in ORDER BY order; with TENPO DESC that is
        ' the store's own row when both it and the shared TENPO 0 row exist, so each code is
        ' counted once.
        Dim strSQL As String
        ' 同じコードは店舗の商品を優先
        strSQL = "SELECT DISTINCT ON (CD) CD, NM, TENPO FROM SYOHN" &
                 " WHERE KAISYA = @KAISYA AND TENPO IN (0, @TENPO) AND DELDATE = 0 AND EOS = @EOS" &
                 " ORDER BY CD, TENPO DESC"
        ' Cleared first so that for any count other than 1 gstrJan stays empty until the user
        ' picks a row.
        gstrJan = ""
        Me.Text = "ＥＯＳコード検索  " & lngEOS.ToString
        mdtbJAN = fncSelect(strSQL, "KAISYA", gintIni会社, "TENPO", intTENPO, "EOS", lngEOS)
        ' With exactly one match the caller can use gstrJan without showing the dialog at all;
        ' with 0 or several it has to decide whether to show the list.
        If mdtbJAN.Rows.Count = 1 Then gstrJan = mdtbJAN.Rows(0).Item("CD").ToString
        Return mdtbJAN.Rows.Count
    End Function

    Private Sub frmEosCode_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        mlvw.Items.Clear()
        If mdtbJAN IsNot Nothing Then
            For Each row As DataRow In mdtbJAN.Rows
                mlvw.Items.Add(New ListViewItem(New String() {row("CD").ToString, row("NM").ToString, row("TENPO").ToString}))
            Next
        End If
        ' The top row is preselected so that Enter picks it at once.
        subSelectTop(mlvw)
        Me.ActiveControl = mlvw
    End Sub

    Private Sub frmEosCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                Me.DialogResult = DialogResult.Cancel
            Case Keys.Enter
                e.Handled = True
                ' KeyPreview, set in subInitDialog, lets the form see Enter before the list does;
                ' SuppressKeyPress keeps the key from going on to the list.
                e.SuppressKeyPress = True
                sub選択()
        End Select
    End Sub

    Private Sub mlvw_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mlvw.DoubleClick
        sub選択()
    End Sub

    ''' <summary>選択行のＪＡＮを戻す（Yes）</summary>
    Private Sub sub選択()
        ' With no row selected nothing happens and the dialog stays open.
        If mlvw.SelectedItems.Count = 0 Then Exit Sub
        gstrJan = mlvw.SelectedItems(0).SubItems(0).Text
        ' Setting DialogResult closes the modal form; Yes tells the caller a row was picked, as
        ' against Cancel from Escape.
        Me.DialogResult = DialogResult.Yes
    End Sub

End Class
