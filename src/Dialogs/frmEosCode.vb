Option Explicit On

''' <summary>
''' ＥＯＳコード → ＪＡＮ変換（複数ある時は一覧から選択）
''' </summary>
Public Class frmEosCode
    Inherits System.Windows.Forms.Form

    ''' <summary>変換後のＪＡＮ（1件の時、または選択時）</summary>
    Public gstrJan As String = ""

    Private mdtbJAN As DataTable
    Private WithEvents mlvw As ListView

    Public Sub New()
        Dim lblGuide As New Label

        Me.Font = New Font("ＭＳ ゴシック", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.Text = "ＥＯＳコード検索"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.KeyPreview = True
        Me.ClientSize = New Size(520, 260)

        mlvw = New ListView
        With mlvw
            .Dock = DockStyle.Fill
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .MultiSelect = False
            .HideSelection = False
            .Columns.Add("商品コード", 150, HorizontalAlignment.Right)
            .Columns.Add("商品名", 250)
            .Columns.Add("店舗", 60, HorizontalAlignment.Right)
        End With
        lblGuide.Dock = DockStyle.Bottom
        lblGuide.Height = 22
        lblGuide.TextAlign = ContentAlignment.MiddleLeft
        lblGuide.Text = " Enter・ダブルクリック:選択  Esc:中止"
        Me.Controls.Add(mlvw)
        Me.Controls.Add(lblGuide)
    End Sub

    ''' <summary>
    ''' ＥＯＳコードの商品を探す（会社 gintIni会社、全店共通(0)と店舗の商品、削除除く）
    ''' </summary>
    ''' <param name="lngEOS">ＥＯＳコード</param>
    ''' <param name="intTENPO">店舗</param>
    ''' <param name="intMode">0 固定</param>
    ''' <returns>件数（1件の時 gstrJan にＪＡＮ）</returns>
    Public Function GetJanFromEosCode(ByVal lngEOS As Long, ByVal intTENPO As Integer, ByVal intMode As Integer) As Integer
        Dim strSQL As String
        ' 同じコードは店舗の商品を優先
        strSQL = "SELECT DISTINCT ON (CD) CD, NM, TENPO FROM SYOHN" &
                 " WHERE KAISYA = @KAISYA AND TENPO IN (0, @TENPO) AND DELDATE = 0 AND EOS = @EOS" &
                 " ORDER BY CD, TENPO DESC"
        gstrJan = ""
        Me.Text = "ＥＯＳコード検索  " & lngEOS.ToString
        mdtbJAN = New DataTable
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            cmd.Parameters.AddWithValue("TENPO", intTENPO)
            cmd.Parameters.AddWithValue("EOS", lngEOS)
            Using da As New Npgsql.NpgsqlDataAdapter(cmd)
                da.Fill(mdtbJAN)
            End Using
        End Using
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
        If mlvw.Items.Count > 0 Then
            mlvw.Items(0).Selected = True
            mlvw.Items(0).Focused = True
        End If
        Me.ActiveControl = mlvw
    End Sub

    Private Sub frmEosCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                Me.DialogResult = DialogResult.Cancel
            Case Keys.Enter
                e.Handled = True
                e.SuppressKeyPress = True
                sub選択()
        End Select
    End Sub

    Private Sub mlvw_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mlvw.DoubleClick
        sub選択()
    End Sub

    ''' <summary>選択行のＪＡＮを戻す（Yes）</summary>
    Private Sub sub選択()
        If mlvw.SelectedItems.Count = 0 Then Exit Sub
        gstrJan = mlvw.SelectedItems(0).SubItems(0).Text
        Me.DialogResult = DialogResult.Yes
    End Sub

End Class
