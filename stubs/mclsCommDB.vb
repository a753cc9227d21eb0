' Stand-in for the maker's shared library clsCommDB: terminal settings (INI\CommDB.xml), the
' database connection (PostgreSQL through Npgsql in place of the original server), the log and
' the message table. Written from what H1116MT calls.
Namespace clsCommDB

    Public Class mclsCommDB
        Public mstrPATH As String
        Public CommConnection As DbConnection
        Public Xml初期設定 As New clsXml初期設定
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        Public mbln起動終了No_Log As Boolean

        Private ReadOnly mobjSerializer As New XmlSerializer(GetType(clsXml初期設定))

        Private Function Fnc設定File() As String
            Return Path.Combine(mstrPATH, "INI", "CommDB.xml")
        End Function

        '共通開始：端末設定の読込み
        Public Function pfc共通開始(ByVal intAutoRun As Integer) As Boolean
            Try
                Using sr As New StreamReader(Fnc設定File())
                    Xml初期設定 = CType(mobjSerializer.Deserialize(sr), clsXml初期設定)
                End Using
            Catch
                Return False
            End Try
            If Not mbln起動終了No_Log Then psbログ出力("開始,自動実行=" & intAutoRun)
            Return True
        End Function

        Public Function pfcDBOpen() As Boolean
            Try
                CommConnection = New Npgsql.NpgsqlConnection(Xml初期設定.Xmlオラクル)
                CommConnection.Open()
                Return True
            Catch ex As Exception
                psbログ出力("DB接続エラー," & ex.Message)
                Return False
            End Try
        End Function

        'DBの日付(yyyyMMdd)と時刻(HHmmss)
        Public Function pfcGetSysdate() As Boolean
            Using rdr = CommConnection.FncCommand(Nothing, "SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')").ExecuteReader()
                rdr.Read()
                mintSYSDATE = CInt(rdr(0))
                mintSYSDATE_Time = CInt(rdr(1))
            End Using
            Return True
        End Function

        Public Sub psbログ出力(ByVal strText As String)
            Dim strDir = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH)
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, Xml初期設定.XmlLOG), Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strText & vbCrLf)
        End Sub

        Public Function FncGET_MSG(ByVal intMain As Integer, ByVal intSub As Integer) As Boolean
            Using cmd = CommConnection.FncCommand(Nothing, "SELECT MSG1 FROM MSG WHERE MAIN = @p0 AND SUB = @p1", intMain, intSub)
                Dim obj = cmd.ExecuteScalar()
                mstrMsg_1 = If(obj Is Nothing, "", CStr(obj))
                Return obj IsNot Nothing
            End Using
        End Function

        '共通終了：端末設定の保存、ログ、切断
        Public Sub psb共通終了()
            Using sw As New StreamWriter(Fnc設定File())
                mobjSerializer.Serialize(sw, Xml初期設定)
            End Using
            If Not mbln起動終了No_Log Then psbログ出力("終了")
            If CommConnection IsNot Nothing Then CommConnection.Close()
        End Sub
    End Class

    '端末設定 INI\CommDB.xml
    Public Class clsXml初期設定
        Public Property Xml会社 As String
        Public Property Xml店舗 As String
        Public Property Xml名称 As String
        Public Property Xml端末 As String
        Public Property Xml端末名称 As String
        Public Property Xml担当者 As String
        Public Property Xml複数起動 As String
        Public Property Xmlオラクル As String
        Public Property XmlCSV_READ_PATH As String
        Public Property XmlCSV_READ_PATHLast As String
        Public Property XmlCSV_READ_Last As String
        Public Property XmlCSV_WRITE_PATH As String
        Public Property XmlCSV_WRITE_PATHLast As String
        Public Property XmlCSV_WRITE_Last As String
        Public Property XmlEXCEL_PATH As String
        Public Property XmlPDF_PATH As String
        Public Property XmlLOG_PATH As String
        Public Property XmlLOG As String
        Public Property Xml端末Level As String
        Public Property Xml担当Level As String
        Public Property XmlメンテMode As String
        Public Property Xml実行チェック As String
        Public Property XmlSuperPassWord As String
        Public Property XmlPrintNo As String
        Public Property Xml検索 As String
        Public Property Xml処理店舗 As String
        Public Property Xmlプリンター As String
        Public Property Xml週開始曜日 As String
    End Class

End Namespace
