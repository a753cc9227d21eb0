Imports System.Runtime.ExceptionServices

'プログラムを同じプロセスで起動し、範囲フォームのキーを押す
Public Module Harness
    Public ReadOnly gstrBin As String = Application.StartupPath
    Public ReadOnly gstr画面定義 As String = Path.Combine(gstrBin, "INI", "H1116MT_予約売価変更.xml")
    Public ReadOnly gstr設定 As String = Path.Combine(gstrBin, "INI", "CommDB.xml")
    Public ReadOnly gstrLog As String = Path.Combine(gstrBin, "LOG", "H1116MT.log")
    Public ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    ' subClose leaves the globals Nothing, so each start creates them again. act runs once the
    ' range form is shown; F1 follows it. Without act the run must close the form by itself.
    Public Sub Start(Optional ByVal act As Action = Nothing, Optional ByVal setup As Action(Of mFrmH1116MT) = Nothing)
        gobjCommDB = New mclsCommDB
        gobjSystm = New clsSYSTM
        gobjSyohn配列 = New clsSyohn配列
        gobjBaihen = New clsBAIHEN
        gFrmMs_Get = New FrmMs_Get
        gFrmプリント範囲 = New Frmプリント範囲
        gblnAutoRun = False
        gblnAutoRun_Out = False
        gintDate = 0
        Dim child = gFrmプリント範囲
        Dim err As ExceptionDispatchInfo = Nothing
        If act IsNot Nothing Then
            ' BeginInvoke queues the work, so act runs only after every ShownGo handler has
            ' returned and the Shown handling has finished.
            AddHandler child.Frmプリント範囲_ShownGo,
                Sub() child.BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            act()
                        Catch ex As Exception
                            ' The failure is stored instead of being thrown inside the message
                            ' loop. It is rethrown with its original stack trace once ShowDialog
                            ' returns, and F1 is still sent either way.
                            err = ExceptionDispatchInfo.Capture(ex)
                        End Try
                        Key(Keys.F1)
                    End Sub))
        End If
        Dim frm As New mFrmH1116MT
        ' setup gets the host form before ShowDialog, so its changes are in place before the form
        ' loads.
        If setup IsNot Nothing Then setup(frm)
        frm.ShowDialog()
        If err IsNot Nothing Then err.Throw()
    End Sub

    Public Sub Key(ByVal k As Keys)
        ' Calls the handler directly instead of posting a key message, and modifiers travel in the
        ' Keys value. For example, Key(Keys.F1 Or Keys.Shift) reaches subKey(13). A key whose Fkey
        ' entry is False does nothing.
        gFrmプリント範囲.Frmプリント範囲_KeyDown(gFrmプリント範囲, New KeyEventArgs(k))
    End Sub

    Public Function LogLength() As Long
        ' Record this value before a run and pass it to LogSince. A missing log counts as 0 bytes,
        ' but LogSince itself needs the file to exist.
        Return If(File.Exists(gstrLog), New FileInfo(gstrLog).Length, 0)
    End Function

    Public Function LogSince(ByVal lngPos As Long) As String
        Dim bytes = File.ReadAllBytes(gstrLog)
        ' Offsets are in bytes, and File.AppendAllText writes UTF-8 by default, so slicing at an
        ' earlier length starts on a whole line.
        Return Encoding.UTF8.GetString(bytes, CInt(lngPos), bytes.Length - CInt(lngPos))
    End Function

    Public Function Sql(ByVal strSQL As String, ParamArray values() As Object) As Object
        Using cnn As New Npgsql.NpgsqlConnection("Host=localhost;Username=h1116mt;Password=h1116mt;Database=h1116mt")
            cnn.Open()
            ' Returns the first column of the first row, or Nothing when the statement returns no
            ' rows, as TRUNCATE and INSERT do. It uses its own connection, outside the program's
            ' transaction.
            Return cnn.FncCommand(Nothing, strSQL, values).ExecuteScalar()
        End Using
    End Function

    Public Sub ResetTables()
        Sql("TRUNCATE SYOHN, SSYOHN, BAIHEN")
    End Sub

    '商品マスタ：売価 100 / 91、売変 5 / 4
    Public Sub Syohn(ByVal intTenpo As Integer, ByVal lngCd As Long)
        Sql("INSERT INTO SYOHN (KAISYA, TENPO, CD, UKINS, UKIN, DKINS, DKIN) VALUES (1, @p0, @p1, 100, 91, 5, 4)", intTenpo, lngCd)
    End Sub

    Public Sub Baihen(ByVal intTenpo As Integer, ByVal lngCd As Long, ByVal intCode As Integer, ByVal intDate As Integer, ByVal decUkins As Decimal, Optional ByVal decDkin As Decimal = 0)
        ' Parameters are positional: @p1 fills YOYAKU_CD from intCode and @p2 fills JAN from
        ' lngCd. UKIN and UKIN_K2 are UKINS less 10, so a decUkins of 120 stores 110 in both.
        Sql("INSERT INTO BAIHEN (KAISYA, TENPO, YOYAKU_CD, JAN, TEKIDATE, UKINS, UKIN, DKINS, DKIN, TAXNO, TAXNO2, TAXNO_D, UKINS_K2, UKIN_K2)" &
            " VALUES (1, @p0, @p1, @p2, @p3, @p4, @p4 - 10, @p5, @p5, 1, 2, 3, @p4, @p4 - 10)", intTenpo, intCode, lngCd, intDate, decUkins, decDkin)
    End Sub

    '店舗・JAN 順の列の値
    Public Function Values(ByVal strTable As String, ByVal strColumn As String) As String
        ' strColumn and strTable are pasted into the SQL, so they must be plain names. With no
        ' rows, string_agg yields NULL and coalesce turns it into an empty string.
        Return CStr(Sql("SELECT coalesce(string_agg(" & strColumn & "::text, ',' ORDER BY TENPO, CD), '') FROM " & strTable))
    End Function

    Public Function Today(ByVal intAdd As Integer) As Integer
        ' Reads the local clock and returns the date as a yyyyMMdd integer. AddDays carries across
        ' month and year ends.
        Return CInt(Now.AddDays(intAdd).ToString("yyyyMMdd"))
    End Function
End Module
