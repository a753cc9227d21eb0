'予約売価の適用（F12、自動実行、メニューからの実行）
Public Class PriceUpdateTests

    <Fact>
    Public Sub F12AppliesReservationsOfRangesAndDate()
        ' Each test starts from ResetTables, so rows and prices left by earlier tests cannot be
        ' counted or applied.
        ResetTables()
        For Each intTenpo In {1, 2, 3}
            Syohn(intTenpo, 4901)
        Next
        Syohn(1, 4902)
        ' Only the first two reservations fall inside store 1-2, date 2030/01/15 and code 1-999,
        ' which is why the message expects 2 targets. Each of the other three misses one bound:
        ' store, code or date.
        Baihen(1, 4901, 5, 20300115, 150)
        Baihen(2, 4901, 999, 20300115, 160)
        Baihen(3, 4901, 5, 20300115, 170)       '店舗外
        Baihen(1, 4902, 1000, 20300115, 180)    'コード外
        Baihen(2, 4901, 5, 20300116, 190)       '日付外
        ' The log position is taken before the run, so LogSince checks only the lines this test
        ' writes.
        Dim lngPos = LogLength()
        Dim strMsg = ""
        Start(Sub()
                  With gFrmプリント範囲
                      .txt店舗From.Text = "1"
                      .txt店舗To.Text = "2"
                      ' Date To and the code boxes are left as they are; the log below reports the
                      ' single date and code range 1-999.
                      .txt日付From.Text = "2030/01/15"
                      Key(Keys.F12)
                      strMsg = .CntFP.mcntFPstrMsg
                  End With
              End Sub)
        Assert.Equal("予約売価変更処理終了しました。対象は 2 件でした。", strMsg)
        ' Applied rows take the reserved prices 150 and 160, and the other rows keep 100.00. UKIN
        ' moves with UKINS: 150 gives 140, 160 gives 150 and 100 stays at 91.
        Assert.Equal("150.00,100.00,160.00,100.00", Values("SYOHN", "UKINS"))
        Assert.Equal("140.00,91.00,150.00,91.00", Values("SYOHN", "UKIN"))
        ' SSYOHN gets one row per applied reservation, each stamped with H1116MT.
        Assert.Equal("150.00,160.00", Values("SSYOHN", "UKINS"))
        Assert.Equal("H1116MT,H1116MT", Values("SSYOHN", "PGMID"))
        Assert.Contains(",対象店舗 : 1-2,対象日付 : 2030/01/15,対象コード : 1-999,担当者 : 1,更新件数 : 2", LogSince(lngPos))
    End Sub

    'データベースが書き込みを拒んだ F12 は取り消され、次の F12 が適用する
    <Fact>
    Public Sub F12AfterRefusedWriteRollsBackAndRunsAgain()
        ResetTables()
        Syohn(1, 4901)
        Baihen(1, 4901, 5, 20300115, 150)
        Start(Sub()
                  gFrmプリント範囲.txt店舗From.Text = "1"
                  gFrmプリント範囲.txt日付From.Text = "2030/01/15"
                  ' Revoking INSERT makes the SSYOHN write fail inside F12. The grant is restored
                  ' in Finally so that the second F12 and later tests can insert.
                  Sql("REVOKE INSERT ON SSYOHN FROM h1116mt")
                  Try
                      Key(Keys.F12)
                  Finally
                      Sql("GRANT INSERT ON SSYOHN TO h1116mt")
                  End Try
                  ' UKINS still at 100.00 shows that the SYOHN change was rolled back together
                  ' with the refused insert, so the reservation is still pending for the next F12.
                  Assert.Equal("100.00", Values("SYOHN", "UKINS"))
                  Key(Keys.F12)
              End Sub)
        Assert.Equal("150.00", Values("SYOHN", "UKINS"))
        Assert.Equal("150.00", Values("SSYOHN", "UKINS"))
    End Sub

    <Fact>
    Public Sub CommandLineRunAppliesTomorrowAndExits()
        ResetTables()
        Syohn(1, 4901)
        Baihen(1, 4901, 5, Today(0), 140)
        Baihen(1, 4901, 6, Today(1), 150)
        ' Runs the built exe under mono with argument 1 and no form interaction. It must apply the
        ' reservation dated Today(1), not Today(0), and exit by itself within 60 seconds.
        Dim prc = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(gstrBin, "H1116MT.exe") & """ 1") With {.UseShellExecute = False})
        Assert.True(prc.WaitForExit(60000))
        Assert.Equal("150.00", Values("SYOHN", "UKINS"))
        Assert.Equal("150.00", Values("SSYOHN", "UKINS"))
    End Sub

    <Fact>
    Public Sub PresetRunAppliesGivenDateAndStoresAndCloses()
        ResetTables()
        Syohn(1, 4901)
        Syohn(2, 4901)
        Baihen(1, 4901, 5, 20300120, 150)
        Baihen(2, 4901, 5, 20300120, 160)
        ' Store range 2-2 leaves store 1 at 100.00, although both stores have a reservation on
        ' that date.
        StartPreset(20300120, 0, 2, 2)
        Assert.Equal("100.00,160.00", Values("SYOHN", "UKINS"))
    End Sub

    'メニューからの起動：共通DB、自動実行、日付、店舗範囲を渡す
    Private Shared Sub StartPreset(ByVal intDate As Integer, Optional ByVal intMode As Integer = 0, Optional ByVal intTenpo_S As Integer = 0, Optional ByVal intTenpo_E As Integer = 99999)
        ' The form properties are set before the run starts. gintAutoMode is shared, so it is set
        ' on every call to keep an earlier test's mode from carrying over. The default range
        ' 0-99999 appears in the log as 対象店舗 : 0-99999.
        Start(, Sub(frm)
                    frm.PobjCommDB = New mclsCommDB
                    frm.PblnAutoRun = True
                    frm.PintRunDate = intDate
                    frm.PintTenpo_S = intTenpo_S
                    frm.PintTenpo_E = intTenpo_E
                    gintAutoMode = intMode
                End Sub)
    End Sub

    <Fact>
    Public Sub NoReservationLogsNoTargetAndChangesNothing()
        ResetTables()
        Syohn(1, 4901)
        Baihen(1, 4901, 5, 20300115, 150)
        Dim lngPos = LogLength()
        ' 2030/01/16 has no reservation, so the run only logs 対象なし and leaves SSYOHN empty.
        StartPreset(20300116)
        Assert.Contains("予約売価変更処理（複税）対象なし ,対象店舗 : 0-99999,対象日付 : 2030/01/16", LogSince(lngPos))
        Assert.Equal("100.00", Values("SYOHN", "UKINS"))
        Assert.Equal("", Values("SSYOHN", "UKINS"))
    End Sub

    <Fact>
    Public Sub ZeroMarkdownPricesLeaveThoseColumns()
        ResetTables()
        Syohn(1, 4901)
        Syohn(1, 4902)
        Baihen(1, 4901, 5, 20300115, 150)
        Baihen(1, 4902, 5, 20300115, 160)
        ' Reservations made without a sixth Baihen argument leave DKINS, DKIN and TAXNO_D at 5.00,
        ' 4.00 and 3.
        StartPreset(20300115)
        Assert.Equal("150.00,160.00", Values("SYOHN", "UKINS"))
        Assert.Equal("5.00,5.00", Values("SYOHN", "DKINS"))
        Assert.Equal("4.00,4.00", Values("SYOHN", "DKIN"))
        Assert.Equal("3,3", Values("SYOHN", "TAXNO_D"))

        ' Tables are not reset, so this run starts from the prices applied above. Only 4901 has a
        ' reservation on the 16th: its 77 replaces DKINS, while 4902 keeps 5.00.
        Baihen(1, 4901, 6, 20300116, 170, 77)
        StartPreset(20300116)
        Assert.Equal("77.00,5.00", Values("SYOHN", "DKINS"))
    End Sub

    <Theory>
    <InlineData(0, 140)>
    <InlineData(1, 150)>
    Public Sub ModePicksTodayOrTomorrow(ByVal intMode As Integer, ByVal intUkins As Integer)
        ResetTables()
        Syohn(1, 4901)
        Baihen(1, 4901, 5, Today(0), 140)
        Baihen(1, 4901, 6, Today(1), 150)
        ' With date 0 the mode decides the day: mode 0 applies Today(0)'s 140 and mode 1 applies
        ' Today(1)'s 150.
        StartPreset(0, intMode)
        Assert.Equal(intUkins & ".00", Values("SYOHN", "UKINS"))
    End Sub

End Class
