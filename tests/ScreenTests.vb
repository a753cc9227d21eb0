Imports System.Text.RegularExpressions

'起動、画面定義、終了、設定
Public Class ScreenTests

    Private Shared Function HeaderText() As String
        ' Joins the text of every header control with spaces, so one string can be searched for
        ' title, version, store, terminal and operator.
        Return String.Join(" ", gFrmプリント範囲.CntHP.Controls.Cast(Of Control).Select(Function(c) c.Text))
    End Function

    <Fact>
    Public Sub FirstStartWritesDefaultDefinitionAndNextStartShowsEditedTitle()
        ' With no definition file, Start writes the default one, which is then read back as
        ' Shift_JIS.
        File.Delete(gstr画面定義)
        Dim strHeader = ""
        Start(Sub() strHeader = HeaderText())
        Assert.StartsWith("予約売価変更（複税） H1116MT Ver ", strHeader)
        Assert.Contains("店舗番号: 1 端末番号: 1 担当者: 00001", strHeader)
        Dim strXml = File.ReadAllText(gstr画面定義, Shift_JIS)
        Assert.Contains("<Xml委託>Dummy,予約コード :   ,0001,", strXml)

        ' Only the title is changed, so the next header must come from the edited file. The file
        ' is deleted afterwards so that later tests get the default definition again.
        File.WriteAllText(gstr画面定義, strXml.Replace("予約売価変更（複税）", "予約売価変更テスト"), Shift_JIS)
        Start(Sub() strHeader = HeaderText())
        File.Delete(gstr画面定義)
        Assert.StartsWith("予約売価変更テスト H1116MT", strHeader)
    End Sub

    <Fact>
    Public Sub DefinitionFlagsDecideWhichBoxesShow()
        File.Delete(gstr画面定義)
        Start(Sub() Key(Keys.F3))
        Dim strXml = File.ReadAllText(gstr画面定義, Shift_JIS)
        ' Entries read name, label and flag separated by commas, as in <Xml委託>Dummy,予約コード :
        ' ,0001. The regex keeps name and label, clears the store flag to 0000 and sets the report
        ' flag to 0001.
        strXml = Regex.Replace(strXml, "(<Xml店舗>Dummy,[^,]*),0001", "$1,0000")
        strXml = Regex.Replace(strXml, "(<Xmlレポート>Dummy,[^,]*),0000", "$1,0001")
        File.WriteAllText(gstr画面定義, strXml, Shift_JIS)
        Dim blnShown() As Boolean = Nothing
        Start(Sub()
                  With gFrmプリント範囲
                      blnShown = {.txt店舗From.Visible, .txt店舗To.Visible, .mtxtFrom(14).Visible, .mtxtTo(14).Visible, .txt日付From.Visible, .txt日付To.Visible, .txt委託To.Visible}
                  End With
              End Sub)
        File.Delete(gstr画面定義)
        Assert.Equal({False, False, True, True, True, False, True}, blnShown)
    End Sub

    <Fact>
    Public Sub F1WritesOperatorBackAndLogsEndLine()
        Dim strIni = File.ReadAllText(gstr設定)
        Dim lngPos = LogLength()
        Try
            ' Setting the operator to 7 during the run must reach the settings file, padded to
            ' five digits.
            Start(Sub() gFrmプリント範囲.glngIni担当者 = 7)
            Assert.Contains("<Xml担当者>00007</Xml担当者>", File.ReadAllText(gstr設定))
            ' The log must hold a start line with 自動実行=0, then a manual-run line, and end with the
            ' 終了 line.
            Assert.Matches(",開始,自動実行=0\r\n.*手動実行\r\n.*,終了\r\n$", LogSince(lngPos))
        Finally
            ' The original settings text is written back, so later tests see the original
            ' operator.
            File.WriteAllText(gstr設定, strIni)
        End Try
    End Sub

    <Fact>
    Public Sub Key17OpensSettingsAndChangeReachesFileAtExit()
        Dim strIni = File.ReadAllText(gstr設定)
        Dim blnOpened = False
        Try
            Start(Sub()
                      ' The settings dialog is looked for by a timer while Key is still running.
                      ' The timer stops before closing the dialog so that it acts only once.
                      Dim tmr As New Timer With {.Interval = 100}
                      AddHandler tmr.Tick,
                          Sub()
                              ' ToList copies OpenForms, because closing a form inside the loop
                              ' changes that collection.
                              For Each frm In Application.OpenForms.OfType(Of FrmHACYU_設定).ToList()
                                  tmr.Stop()
                                  blnOpened = True
                                  Dim grid = frm.Controls.OfType(Of PropertyGrid).Single()
                                  ' The printer is changed through the grid's object, not the
                                  ' file. The assertion after Start shows that the change is
                                  ' written out when the program ends.
                                  CType(grid.SelectedObject, clsXml初期設定).Xmlプリンター = "PRN-TEST"
                                  frm.Close()
                              Next
                          End Sub
                      tmr.Start()
                      Key(Keys.F5 Or Keys.Shift)
                      tmr.Dispose()
                  End Sub)
            Assert.True(blnOpened)
            Assert.Contains("<Xmlプリンター>PRN-TEST</Xmlプリンター>", File.ReadAllText(gstr設定))
        Finally
            File.WriteAllText(gstr設定, strIni)
        End Try
    End Sub

End Class
