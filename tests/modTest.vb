Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト共通：データベース・設定ファイルの初期化、画面の起動、モーダル画面への応答
''' </summary>
Module modTest
    Public ReadOnly gstrDir As String = AppDomain.CurrentDomain.BaseDirectory
    Private WithEvents mtimAnswer As New Timer With {.Interval = 50}
    Private ReadOnly mqueAnswer As New Queue(Of Action(Of Form))
    ''' <summary>応答したモーダル画面の文言（MessageBox は本文）</summary>
    Public ReadOnly glstMsg As New List(Of String)
    Private ReadOnly mlstAnswered As New List(Of Form)

    ''' <summary>テストデータと設定ファイルを元に戻し、DBに接続する</summary>
    Public Sub subReset()
        Dim strIni As String = IO.Path.Combine(gstrDir, "INI")
        If Not IO.Directory.Exists(strIni & ".org") Then My.Computer.FileSystem.CopyDirectory(strIni, strIni & ".org")
        My.Computer.FileSystem.CopyDirectory(strIni & ".org", strIni, True)
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjCommDB.mcnnMate.Open()
        Using cmd As New Npgsql.NpgsqlCommand(IO.File.ReadAllText(IO.Path.Combine(gstrDir, "data.sql")), gobjCommDB.mcnnMate)
            cmd.ExecuteNonQuery()
        End Using
        gintIni会社 = 1
        mqueAnswer.Clear()
        mlstAnswered.Clear()
        glstMsg.Clear()
    End Sub

    ''' <summary>Sub Main と同じく frmMT0404 を作って表示する</summary>
    Public Function fncStart() As frmMT0404
        subReset()
        Dim frm As New frmMT0404
        frm.Show()
        subWait()
        Return frm
    End Function

    Public Sub subWait(Optional ByVal intMs As Integer = 300)
        Dim dtm As Date = Now.AddMilliseconds(intMs)
        Do While Now < dtm
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>次に開くモーダル画面へ、順に応答する</summary>
    Public Sub subAnswer(ByVal ParamArray acts() As Action(Of Form))
        For Each act As Action(Of Form) In acts
            mqueAnswer.Enqueue(act)
        Next
        mtimAnswer.Start()
    End Sub

    Public Function fncResult(ByVal res As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = res
    End Function

    Private Sub mtimAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mtimAnswer.Tick
        If mqueAnswer.Count = 0 Then mtimAnswer.Stop() : Exit Sub
        mlstAnswered.RemoveAll(Function(f) Not f.Visible)
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible AndAlso Not mlstAnswered.Contains(f) Then
                Dim fld As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                glstMsg.Add(If(fld Is Nothing, f.Text, CStr(fld.GetValue(f))))
                mlstAnswered.Add(f)
                mqueAnswer.Dequeue()(f)
                Exit For
            End If
        Next
    End Sub
End Module
