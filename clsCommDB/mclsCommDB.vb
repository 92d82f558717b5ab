''' <summary>
''' 共通DBクラス（共通初期設定の読込・書戻し、DB接続、伝票番号の採番）
''' </summary>
Public Class mclsCommDB

    ''' <summary>共通初期設定（INI\共通初期設定.xml）</summary>
    Public Class XmlIni
        ''' <summary>
        ''' Any element missing from the XML keeps the default written here, because XmlSerializer
        ''' builds the object with these initializers and then sets only the elements it finds.
        ''' </summary>
        Public Xml会社 As String = "1"
        Public Xml店舗 As String = "1"
        Public Xml端末 As String = "1"
        Public Xml処理店舗 As String = "99999"
        Public Xml担当者 As String = "0"
        Public Xml担当Level As String = "0"
        Public Xml下代表示 As String = "1"
        Public Xml実行chk As String = "0"
        Public Xml伝票変更Pass As String = "0"
        Public Xml伝票削除Pass As String = "0"
        Public XmlSuperPassWord As String = "0"
        Public XmlCSV_WRITE_PATHLast As String = ""
        Public XmlSYS_TYPE As String = "0"
        Public XmlDB_HOST As String = ""
        Public XmlDB_PORT As String = ""
        Public XmlDB_NAME As String = ""
        Public XmlDB_USER As String = ""
        Public XmlDB_PASSWORD As String = ""
    End Class

    ''' <summary>
    ''' The leading backslash supplies the separator, because mstrPath trims any trailing slash from
    ''' the program folder before appending this path.
    ''' </summary>
    Public Const C_FILE_共通初期設定 As String = "\INI\共通初期設定.xml"

    Public mcnnMate As Npgsql.NpgsqlConnection
    Public Xml初期設定 As XmlIni
    Public gintSYS_TYPE As Integer
    Public mintIdotzSEQ_999 As Integer

    Private mstrPath As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c) & C_FILE_共通初期設定

    Public Sub New()
        Dim xsr As New Xml.Serialization.XmlSerializer(GetType(XmlIni))
        ' The constructor throws if the settings file is missing or cannot be deserialized, so the
        ' file must exist before any instance is created.
        Using reader As New IO.StreamReader(mstrPath, Text.Encoding.UTF8)
            Xml初期設定 = CType(xsr.Deserialize(reader), XmlIni)
        End Using
        ' Val reads leading digits and gives 0 for text without a number, so a blank or
        ' non-numeric XmlSYS_TYPE yields 0 rather than an error.
        gintSYS_TYPE = CInt(Val(Xml初期設定.XmlSYS_TYPE))
        With Xml初期設定
            ' The connection is only built here, not opened; pfcGetIdotzSEQ_999 opens it on first
            ' use and then leaves it open.
            mcnnMate = New Npgsql.NpgsqlConnection(String.Format("Host={0};Port={1};Database={2};Username={3};Password={4}", _
                                                       .XmlDB_HOST, .XmlDB_PORT, .XmlDB_NAME, .XmlDB_USER, .XmlDB_PASSWORD))
        End With
    End Sub

    ''' <summary>共通終了処理：共通初期設定を書き戻す</summary>
    Public Sub psb共通終了()
        Dim xsr As New Xml.Serialization.XmlSerializer(GetType(XmlIni))
        ' False overwrites the file, so every change made to Xml初期設定 since construction replaces
        ' the previous contents.
        Using writer As New IO.StreamWriter(mstrPath, False, Text.Encoding.UTF8)
            xsr.Serialize(writer, Xml初期設定)
        End Using
    End Sub

    ''' <summary>伝票番号の採番（mintIdotzSEQ_999 に次の番号）</summary>
    Public Function pfcGetIdotzSEQ_999() As Boolean
        ' The connection is opened only when Closed, so repeated calls reuse it.
        If mcnnMate.State = ConnectionState.Closed Then mcnnMate.Open()
        Using cmd As New Npgsql.NpgsqlCommand("SELECT nextval('IDOTZ_SEQ_999')", mcnnMate)
            ' nextval advances the sequence on every call, so each call uses up a number even if
            ' the caller never stores a slip; CInt throws if the value is outside the Integer
            ' range.
            mintIdotzSEQ_999 = CInt(cmd.ExecuteScalar())
        End Using
        ' Failures surface as exceptions, not as False.
        Return True
    End Function

End Class
