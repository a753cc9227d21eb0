Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports NnsTextBox.NnsTextBox
Imports System.Xml.Serialization
Imports System.Text
Imports System.IO
Imports clsCommDB.CommExtensions

''' <summary>
''' The form is a host for the shared range form gFrmプリント範囲. Load reads the settings and opens the
''' database. Shown wires up the child's events and shows the child modally. The child's ShownGo and
''' Out events call back here, which leads to Sub実行処理 either at once (unattended) or on F12. When
''' the child closes, this form closes and FormClosed runs subClose.
''' </summary>
Public Class mFrmH1116MT

    '定数定義
    Const C_PGMID As String = "H1116MT"

    '画面キーワード
    '---------------------------------------------------------------------------
    Private mblnDBOpen As Boolean

    '--- 画面制御用項目 ----------------------------------------------------------
    '格納場所
    Dim mstr画面定義_File As String = "\INI\H1116MT_予約売価変更.xml"   '画面制御定義　Xmlファイル格納場所
    ''' <summary>
    ''' Holds the full path to the screen-definition XML. subXml_画面定義_Read builds it by putting the
    ''' application startup path in front of mstr画面定義_File. subXML_NoFile writes its defaults back
    ''' to this same path.
    ''' </summary>
    Dim mstrXml画面定義_File As String                               'ファイルロケーション
    ''' <summary>
    ''' The same encoding is used by the StreamReader in subXml_画面定義_Read and the StreamWriter in
    ''' subXML_NoFile, so a file this form writes reads back with the same Japanese text.
    ''' </summary>
    Dim Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")    'ファイル文字コード取得
    ''' <summary>
    ''' Deserialize replaces this whole structure, or subXML_NoFile fills it with defaults. Each
    ''' field is one comma-separated row that subXml_to_項目Data later splits into the global item
    ''' arrays.
    ''' </summary>
    Public mXml画面定義 As New XmlData()                             'Sheet Load用 Xmlデータ構造の変数
    ''' <summary>
    ''' Built once for XmlData and used both to read the file and to write the default file.
    ''' </summary>
    Dim serializer As New XmlSerializer(GetType(XmlData))            'XMLシリアライズデータ設定

    '考査用項目
    Dim mdecRec_Cnt As Decimal = 0     '全レコード件数

    Dim mdecRec_Cnt_M As Decimal = 0   '--- カウント ---------------------------------------------------------
    Dim mdecRec_Cnt_T As Decimal = 0   '--- カウント ---------------------------------------------------------

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Holds the raw command line captured in Load. subXml_to_項目Data splits it on commas into
    ''' gudtCommandData, and subCommand_処理 later treats its first token as the unattended run mode.
    ''' </summary>
    Private mstrCommand As String

    ''' <summary>
    ''' The store range. When the menu sets gblnAutoRun_Out, PintTenpo_S/PintTenpo_E fill it.
    ''' Otherwise Sub実行処理 reads it from the child's store text boxes.
    ''' </summary>
    Private mintTenpo_S As Integer
    Private mintTenpo_E As Integer
    ''' <summary>
    ''' The reservation-code range. Sub実行処理 always reads it from the txt委託From/To boxes, even when
    ''' running unattended.
    ''' </summary>
    Private mintCd_S As Integer
    Private mintCd_E As Integer
    ''' <summary>
    ''' The target date as a yyyyMMdd integer. It is made by removing the slashes from the child's
    ''' yyyy/MM/dd date text.
    ''' </summary>
    Private mintGetDate As Integer

    '****************************************************************
    'Close処理
    '****************************************************************
    Private Sub mFrmH1116MT_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Every close path ends here, including the Close() after ShowDialog returns in Shown.
        ' That way operator settings are written back and the connection is released each time.
        Call subClose()

    End Sub

    '****************************************************************
    'Close処理
    '****************************************************************
    Private Sub subClose()
        'データベースの切断
        With gobjCommDB
            ' The operator and level are written into the XML settings object before psb共通終了 runs.
            ' That means the shared shutdown sees the values current at exit, such as the operator
            ' copied back from the child form.
            .Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")     '終了時の担当者を保持
            .Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")   '終了時の担当者を保持
            .Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
            .psb共通終了()      'ログ書込、Mate切断
        End With
        '---- Closeされてない場合はCloseする ----
        If mblnDBOpen = True Then gobjCommDB.CommConnection.Close()

        ' The globals are cleared only after psb共通終了 and the connection close, because both of
        ' those steps still go through gobjCommDB.
        gobjCommDB = Nothing
        gobjSystm = Nothing
        gobjSyohn配列 = Nothing
        gobjBaihen = Nothing

        gFrmMs_Get = Nothing

        gFrmプリント範囲 = Nothing

    End Sub

    '****************************************************************
    '単品発注の処理
    '****************************************************************
    Private Sub mFrmH1116MT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Passed to pfc共通開始 as 1 for an unattended start and 0 otherwise. gblnAutoRun is already
        ' set at this point only if the menu set PblnAutoRun before Load.
        Dim intAutoRun As Integer = 0

        'プログラムの名前取得
        gstrVER = "Ver " & Me.ProductVersion
        '実行ﾊﾟｽ取得
        gstrAPL_PATH = Application.StartupPath
        ' The startup path is handed to the shared DB object before pfc共通開始 and pfcDBOpen run.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通項目の初期設定
        If gblnAutoRun Then intAutoRun = 1
        ' The End statement stops the process at once. FormClosed does not run, so subClose and
        ' its write-back of settings are skipped on this path.
        If gobjCommDB.pfc共通開始(intAutoRun) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'DB OPEN
        If gobjCommDB.pfcDBOpen() = False Then
            ' Same as above: on a connection failure the process ends without subClose.
            MsgBox("データベースに接続できませんでした。強制終了いたします。")
            End
        End If

        ' The module-level connection is replaced by the one just opened, overriding anything set
        ' through PcnnMate. Sub実行処理 later begins its transaction on it.
        mcnnMate = gobjCommDB.CommConnection
        mblnDBOpen = True

        'Commクラス
        gobjSyohn配列.SetCommConnection(gobjCommDB.CommConnection)
        ' Every helper object gets the same connection, so they all work on the one session opened
        ' above.
        gobjSystm.SetCommConnection(gobjCommDB.CommConnection)
        gobjSname.SetCommConnection(gobjCommDB.CommConnection)
        gobjBaihen.SetCommConnection(gobjCommDB.CommConnection)

        'MS_GET
        gFrmMs_Get.SetCommConnection(gobjCommDB.CommConnection)

        'ローカル帳票
        gFrmプリント範囲.SetCommConnection(gobjCommDB.CommConnection)

        ' The helpers also get the shared DB object itself.
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn配列.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjBaihen.mobjcommDB = gobjCommDB

        ' The child range form gets the same DB object as this form.
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '開始時刻取得
        Call gobjCommDB.pfcGetSysdate()
        ' The start date and time are read only after pfcGetSysdate has filled mintSYSDATE and
        ' mintSYSDATE_Time.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time
        '初期値保持
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        ' The settings are copied into globals. CInt, CLng and CBool throw on text they cannot
        ' convert, which would stop Load with an exception.
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        ' subClose writes this value back in 00000 form, and the gFrmプリント範囲 Close paths can
        ' overwrite it.
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast          '2016/12/02 追加
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast        '2016/12/01 追加
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH

        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)

        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)

        '2014.05.18　処理店舗追加
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)

        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        '2015/05/03 追加
        gintInType = 0
        ' Looks up an other-name record for the company with main 999 and sub 144. Its VALUE1
        ' becomes gintInType only when the lookup returns True; otherwise gintInType keeps the 0
        ' set just above.
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 144
            If .fncその他名_get() = True Then
                gintInType = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        'AutoRun
        mstrCommand = Command()

        '画面定義ファイルの読込み
        Call subXml_画面定義_Read()

        '対象ファイル
        With gobjSystm
            ' The system record is cleared, keyed by company and fetched. gint期首 and gint締日 taken
            ' from it are later passed to gobj日付管理 in Sub日付設定処理.
            .subシステム_Clear_All()        '初期化
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            .fncシステム_get()
            gint期首 = .mudtSYSTM(0).mintHAJIME
            gint締日 = .mudtSYSTM(0).mintSIME
            gintSIDENGYO = .mudtSYSTM(0).mintSIDENGYO      '2011.07.07
            ' A stored 0 is replaced by 100; any other value stays as it is.
            If gintSIDENGYO = 0 Then
                gintSIDENGYO = 100
            End If
        End With

    End Sub

    '****************************************************************
    '表示処理
    '****************************************************************
    Private Sub FrmH1116MT_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' While this flag is True, the radio and check-box handlers return at once. It stays True
        ' during setup so that events raised while the child is being built are ignored, and it is
        ' reset just before ShowDialog.
        mblnFrmChg_Cancel = True
        ' gFrmプリント範囲 is a separate, shared form. This form only subscribes to its events and
        ' configures it. Shown runs once per instance, so each handler is added once.
        With gFrmプリント範囲

            '----------
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            ' Out carries the function-key number that gFrmプリント範囲_Out dispatches on.
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            ' Arrays are reference types, so the assignment after each ReDim makes the child refer
            ' to the same array object as the global. Later changes through either side are seen
            ' by both.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' gudt項目Data(0) is the title row parsed in Load, so its Memo1 text, right-trimmed,
            ' becomes the header title.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

            .Text = " "

            ' ヘッダ表示
            .CntHP.mcntHP_Init()

            ' Header slots 0–8 hold the title, program id, version, and the store, terminal and
            ' operator labels with their values. Slot 8 is later parsed back with CLng for the log
            ' lines.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrPGMID
            .CntHP.mcntHP_NAME(2) = gstrVER

            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' Printer slot 11 is filled only when the XML printer text is non-blank.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            Call .CntFP.mcntFP_Init()
            ' mcntFPintF_FUNC marks which keys are shown. Each key index has its own label,
            ' caption and colours, and index 12 is the run key.
            .CntFP.mcntFPintF_FUNC(0) = True        'ファンクションキーを表示する
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = False
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = False
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = False
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = False
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = True       '処理
            .CntFP.mcntFPstrL_NAME(12) = "F12"       '処理
            .CntFP.mcntFPstrB_NAME(12) = "実行"       '処理
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the visibility flags for keys 1–24 into the child's Fkey array.
            For Fkeysub As Integer = 1 To 24
                .Fkey(Fkeysub) = .CntFP.mcntFPintF_FUNC(Fkeysub)
            Next

            .CntFP.cntsubFP_Disp(1)

            '---- ｷｬﾝｾﾙ制御 ----
            .mblnChk_Cancel = False
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")         '担当者
            .CntHP.mcntHP_Disp()

            '--ファンクションキーコントロール配列に設定
            .Fkey(1) = True
            ' These assignments come after the loop, so they win over it. For example, F3 中止 ends
            ' up enabled even though its FUNC flag was set to False.
            .Fkey(3) = True
            .Fkey(5) = False
            .Fkey(6) = False
            .Fkey(7) = False
            .Fkey(8) = False
            .Fkey(12) = True        '処理
            .Fkey(13) = True
            .Fkey(17) = True

            ' Applies the Fkey array that was just set.
            .subFkey_Function()
            ' This must run before ShowDialog, because ShownGo is raised from inside the dialog
            ' and reads gblnAutoRun to choose between manual and unattended flow.
            Call subCommand_処理()

            mblnFrmChg_Cancel = False

            ' Blocks until the child closes. Both the manual F1 path and the unattended path close
            ' it, and then Close() below runs subClose through FormClosed.
            .ShowDialog()

            ' After an unattended run the startup/shutdown log flag is set again before this form
            ' closes.
            If gblnAutoRun = True Then
                gobjCommDB.mbln起動終了No_Log = True
            End If

            Close()
        End With
    End Sub

    ''    必ずTagを指定する
    ''    autorun=            -1    起動処理（自動実行）
    ''                        0    起動処理（売価反映）（通常）
    ''                        1    自動実行（売価反映）（通常）
    ''                        2    起動処理（売価反映）（特売）
    ''                        3    自動実行（売価反映）（特売）
    ''                        4    起動処理（売価反映）（特売）
    ''                        5    自動実行（売価反映）（特売）

    Private Sub subCommand_処理()

        ' If the menu already set gblnAutoRun, the command line is ignored. Otherwise an empty
        ' first token means a manual run. Any other first token makes the run unattended with
        ' gintAutoMode = Val(token): "3" gives 3, and a non-numeric token gives 0 but still runs
        ' unattended.
        If gblnAutoRun Then
        Else

            ' With no command line, Split("", ",") returns one empty string, which fills
            ' gudtCommandData(1). VB treats an empty string as equal to Nothing, so this branch is
            ' taken.
            If gudtCommandData(1).mstrConnand = Nothing Then
                gblnAutoRun = False

                gobjCommDB.psbログ出力(gstrPGMID & ",予約売価変更処理（複税）手動実行")
            Else
                ' Val reads leading digits, so "1" gives 1. Modes 0–3 are handled by
                ' subAutoRun_Date_check.
                gintAutoMode = CInt(Val(gudtCommandData(1).mstrConnand))
                gblnAutoRun = True

                gobjCommDB.psbログ出力(gstrPGMID & ",予約売価変更処理（複税）自動実行=" & CStr(gintAutoMode))
            End If

        End If

    End Sub

    '****************************************************************
    'Xmlデータ読込処理
    '****************************************************************
    Private Sub subXml_画面定義_Read()
        ' Declared here so both the Try and the Catch can close the reader.
        Dim sr As StreamReader
        Dim ex As Exception

        ' The relative XML path is joined to the application folder.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File     '2016/12/02 追加

        ' If the file exists it is deserialized; a failure shows message 90/90 and closes the
        ' form. If the file is missing, the defaults are written to disk and then parsed, so the
        ' next start reads them from the file.
        If File.Exists(mstrXml画面定義_File) Then
            sr = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' The reader is closed before the rows are parsed, so a parse error inside
                ' subXml_to_項目Data still reaches the Catch with the reader already closed.
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                sr.Close()
                Call subXml_to_項目Data()
            Catch ex
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                ' The form is closed after the message, from inside Load.
                Me.Close()

            End Try
        Else
            ' subXML_NoFile must come first: it fills mXml画面定義 and writes the file that
            ' subXml_to_項目Data then splits.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub

    '****************************************************************
    'Xmlファイル無しの場合　初期値設定
    '****************************************************************
    Private Sub subXML_NoFile()
        ' Each row is comma-separated, and field 0 is a placeholder. sub各項目定義変換処理 reads fields
        ' 1–18 in the order this header row names them. The header row itself is never parsed.
        mXml画面定義.Xml名称 = _
            "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' The title row has flag 1, so its ToTxtFlag field is read. Its Memo1 text becomes the
        ' header title shown in the child form.
        mXml画面定義.Xmlタイトル = _
            "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,予約売価変更（複税）                                       ,                  ,"
        ' Store row, item 1: flag 1, key 3, range 0–99999, at most 5 bytes.
        mXml画面定義.Xml店舗 = _
            "Dummy,店舗*:         ,0001,003,0220,0110,0001,0001,0003,00000,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = _
            "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = _
            "Dummy,処理日付*:　　 ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,対象日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = _
            "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = _
            "Dummy,分類*:         ,0000,005,0220,0200,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = _
            "Dummy,部門*:      　 ,0000,006,0220,0250,0000,0000,0005,00000,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = _
            "Dummy,仕入先*:     ,0000,007,0220,0210,0000,0000,0008,00000,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = _
            "Dummy,メーカー*: ,0000,008,0220,0350,0000,0000,0009,00000,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = _
            "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00000,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = _
            "Dummy,顧客*:       ,0000,012,0220,0210,0000,0000,0022,00000,0000,得意先　              ,000000001,0000000000001,9999999999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = _
            "Dummy,担当者*:   　,0000,011,0220,0310,0000,0000,0014,00000,0000,担当者　　            ,000000001,0000000000000,9999999999999,0000000013,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = _
            "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00000,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        ' Reservation-code row, item 13: flag 1, range 1–999, at most 3 bytes. These are the txt委託
        ' boxes that supply the code range.
        mXml画面定義.Xml委託 = _
            "Dummy,予約コード :   ,0001,019,0220,0210,0003,0001,0999,00000,0000,1:商品移動 3:部門振替 ,000000001,0000000000001,0000000000999,0000000003,00000000,予約コードを設定してください　０－９９９。　         　　　,                  ,"
        mXml画面定義.Xmlレポート = _
            "Dummy,管理番号 : ,0000,015,0220,0210,0000,0000,0999,00000,0000,伝票番号              ,000000001,000000000000 ,0000000999999,0000000006,00000000,管理番号を設定してください。　０－９９９９９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = _
            "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00000,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' Item 16 has a blank From and letters in To. sub各項目定義変換処理 reads item 16's range as
        ' strings, because CLng would throw on either value.
        mXml画面定義.Xml品番 = _
            "Dummy,品番*: 　　　　,0000,021,0220,0260,0000,0000,0030,00000,0000,品番番号　            ,000000001, ,zzzzzzzzzzzzzzz,0000000015,00000000,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = _
            "Dummy,会社*:   　　,0000,021,0220,0220,0000,0000,1391,00000,0000,会社　　　            ,000000001,0000000000000,0000000009999,0000000003,00000001,会社番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = _
            "Dummy,船名*:   　　,0000,021,0220,0270,0000,0000,1392,00000,0000,船名　                ,000000001,0000000000000,0000000009999,0000000003,00000001,船名番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = _
            "Dummy,部署*:     　　,0000,021,0220,0320,0000,0000,1393,00000,0000,部署　　              ,000000001,0000000000000,0000000009999,0000000001,00000001,部署番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = _
            "Dummy,  伝票日付*: ,0000,001,0220,0410,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,伝票日付を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = _
            "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = _
            "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = _
            "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日５ = _
            "Dummy,年月日５*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        mXml画面定義.Xml店舗１ = _
            "Dummy,移動先店舗*: ,0000,003,0220,0210,0000,0000,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,移動先店舗を設定してください。　０－９９９９９                   ,                  ,"

        mXml画面定義.Xmlテンダー = _
            "Dummy,テンダー*: ,0000,003,0220,0450,0000,0000,1307,00001,0000,テンダー              ,000000001,0000000000000,0000000000999,0000000003,00000000,テンダーを設定してください。　０－９９９                   ,                  ,"

        ' Check-box layout: placeholder, flag, group name, x, y, width, height, then eight groups
        ' of flag, x, y and caption. That is indexes 0–38, and the trailing comma adds an empty
        ' element 39 that is never read.
        mXml画面定義.Xmlチェック1 = _
            "Dummy,0,区分選択  　,220,500,590,062,1,100,024,取置中　,1,250,024,引渡済み,1,400,024,取消済み,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = _
            "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' Radio rows use the same 39-field layout. The leading full-width space only touches field
        ' 0, which is never read.
        mXml画面定義.Xmlラジオ1 = _
            "　Dummy,0,商品明細印字,220,410,590,050,1,175,017,する　  ,1,350,017,しない  ,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"

        mXml画面定義.Xmlラジオ2 = _
            "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        mXml画面定義.Xmlラジオ3 = _
            "　Dummy,0,店舗改頁    ,220,470,590,050,1,175,017,する　  ,1,350,017,しない  ,0,040,120,月　次  ,0,040,160,４半期  ,0,040,200,年　次  ,0,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"

        ' 34 commas give 35 elements, so the header parser's indexes 1–30 all exist and are empty.
        mXml画面定義.Xml帳票ヘッダーA = _
            "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xml帳票ヘッダーB = _
            "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xml帳票ヘッダーC = _
            "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xml帳票ヘッダーD = _
            "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xmlプリンター = ""
        ''''''''''''''''''''''''''''''''''''''''''''

        Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        ' False means overwrite, so the file is replaced with the defaults rather than appended
        ' to.
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()

    End Sub

    '****************************************************************
    'Xmlデータ　項目定義変換処理
    '****************************************************************
    Private Sub subXml_to_項目Data()

        Dim strData() As String

        gudt項目Data(0).mintHome = 14
        '項目定義読み込み（タイトル：０）
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        ' Each row goes to a fixed index of gudt項目Data. Other code relies on these numbers, for
        ' example index 0 for the title and index 16 for the string range.
        Call sub各項目定義変換処理(strData, 0)
        '項目定義読み込み（店舗CD：１）
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 1)
        '項目定義読み込み（年月：２）
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, 2)

        '項目定義読み込み（日付：３）
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, 3)

        '項目定義読み込み（大分類：４）
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, 4)
        '項目定義読み込み（分類）
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, 5)
        '項目定義読み込み（部門）
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 6)
        '項目定義読み込み（仕入先）
        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 7)
        '項目定義読み込み（メーカー）
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 8)
        '項目定義読み込み（商品）
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 9)
        '項目定義読み込み（得意先）
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, 10)
        '項目定義読み込み（担当者）
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 11)
        '項目定義読み込み（クラス）
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, 12)
        '項目定義読み込み（委託）
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 13)
        '項目定義読み込み（レポートNo）
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, 14)
        '項目定義読み込み（レジ番合）
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 15)
        '項目定義読み込み（品番）
        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, 16)
        '項目定義読み込み（会社）
        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, 17)
        '項目定義読み込み（船名）
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, 18)
        '項目定義読み込み（部署）
        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, 19)

        '項目定義読み込み（日付）
        strData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strData, 20)
        '項目定義読み込み（日付２）
        strData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strData, 21)

        '項目定義読み込み（日付３）
        strData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strData, 22)
        '項目定義読み込み（日付４）
        strData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strData, 23)

        '項目定義読み込み（日付５）
        If mXml画面定義.Xml年月日５ = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml年月日５, ",")
            Call sub各項目定義変換処理(strData, 24)
        End If

        '項目定義読み込み（移動先店舗）
        If mXml画面定義.Xml店舗１ = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml店舗１, ",")
            ' The destination-store row goes to index 27, which no other row here fills.
            Call sub各項目定義変換処理(strData, 27)
        End If

        '項目定義読み込み（テンダー）
        If mXml画面定義.Xmlテンダー = Nothing Then
        Else
            strData = Split(mXml画面定義.Xmlテンダー, ",")
            ' When present, the tender row is the last write to index 23.
            Call sub各項目定義変換処理(strData, 23)
        End If

        '**************************
        '項目定義読み込み
        '**************************
        'チェックボックス1
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Check-box and radio indexes start at 1; element 0 of those arrays is not filled here.
        Call subチェックボックス定義変換処理(strData, 1)
        'チェックボックス2
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)

        'ラジオボックス1
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)

        'ラジオボックス2
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)

        'ラジオボックス3
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        ' The printer name is taken as it is; it may be empty.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'Command 項目定義読み込み（変換　各項目間）
        strData = Split(mstrCommand, ",")
        ' This runs in Load, so gudtCommandData is filled before subCommand_処理 reads element 1 in
        ' Shown.
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    '****************************************************************
    '変換　各項目間
    '****************************************************************
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' CBool turns "0" into False and "1" into True. A row with fewer than 39 fields throws
        ' IndexOutOfRangeException at the first index it is missing.
        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub

    ''' <summary>
    ''' Same field layout and index rules as the check-box parser.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub
    ''' <summary>
    ''' Field 1 is the label and fields 2–10 are integers. Field 11 is note text, fields 13–14 are
    ''' the range, 15–16 are byte limit and copy flag, and 17–18 are memos.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            ' ToTxtFlag is read only for rows with flag 1. For every other row it is forced to 0,
            ' whatever the text holds.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If
            ' Item 16 keeps its range as text, trimming only To. Every other item goes through
            ' CLng, which turns "0000000099999" into 99999 and throws on blank text.
            If intI = 16 Then
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))

            End If
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With

    End Sub

    '****************************************************************
    'Ｃｏｍｍａｎｄ項目定義変換処理
    '****************************************************************
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim ii As Integer

        ' Token i goes to gudtCommandData(i + 1), so element 0 is never set. Tokens after the
        ' fifth are ignored.
        For ii = 0 To strData.GetUpperBound(0)
            Select Case ii              '実行種別
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    '****************************************************************
    '変換　各項目間
    '****************************************************************
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Reads header names 1–30 from fields 1–30. Field 0 and anything after field 30 are
        ' skipped.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub

    'メニューより起動
    Public WriteOnly Property PobjCommDB() As clsCommDB.mclsCommDB
        Set(ByVal value As clsCommDB.mclsCommDB)
            ' Must be set before the form loads, because Load uses gobjCommDB at once, starting
            ' with mstrPATH.
            gobjCommDB = value
        End Set
    End Property


    Public WriteOnly Property PcnnMate() As Common.DbConnection
        Set(ByVal value As Common.DbConnection)
            ' Load replaces this value with the connection it opens itself.
            mcnnMate = value
        End Set
    End Property

    Public WriteOnly Property PblnAutoRun() As Boolean
        Set(ByVal value As Boolean)
            ' Both flags are set here. gblnAutoRun can also be set later from the command line,
            ' but gblnAutoRun_Out is set only here. That makes a menu-driven unattended run the
            ' only case that takes the store range from PintTenpo_S and PintTenpo_E.
            gblnAutoRun = value
            gblnAutoRun_Out = value
        End Set
    End Property
    Public WriteOnly Property PintRunDate() As Integer
        Set(ByVal value As Integer)
            ' 0 means the unattended date comes from gintAutoMode. Any other value is formatted as
            ' 0000/00/00 and used as the date.
            gintDate = value
        End Set
    End Property

    Public WriteOnly Property PintTenpo_S() As Integer
        Set(ByVal value As Integer)
            ' Used only when gblnAutoRun_Out is True; otherwise Sub実行処理 overwrites it from the
            ' text boxes.
            mintTenpo_S = value
        End Set
    End Property
    Public WriteOnly Property PintTenpo_E() As Integer
        Set(ByVal value As Integer)
            mintTenpo_E = value
        End Set
    End Property

    ''' <summary>
    ''' Steps: read the ranges and date from the child form, fill gdtbMain through SubBAIHEN_予約売価取得,
    ''' load every row into the gobjSyohn配列 arrays, then run update, delete and insert-select inside
    ''' one transaction. Commit and log happen only when all three return True.
    ''' </summary>
    Private Sub Sub実行処理()
        Dim Flag As Boolean = True

        Dim intI As Integer         'Byteはダメ
        Dim dtrow As DataRow

        With gFrmプリント範囲
            ' The work runs on the UI thread, so Refresh forces the status message to paint before
            ' the blocking queries start.
            .CntFP.mcntFPstrMsg = "データ取得中です。"
            .CntFP.cntsubFP_Disp(5)
            .CntFP.Refresh()

            '変数取得
            If gblnAutoRun_Out = True Then
            Else
                ' 店舗,部門指定
                mintTenpo_S = CInt(gFrmプリント範囲.txt店舗From.Text)
                ' Both ends go through CInt, so an empty or non-numeric box throws here. The range
                ' is passed to Fnc売変適用取得 unchanged.
                mintTenpo_E = CInt(gFrmプリント範囲.txt店舗To.Text)
            End If

            ' Read from the text boxes in every mode. An unattended run therefore uses whatever
            ' the child form holds in these boxes.
            mintCd_S = CInt(gFrmプリント範囲.txt委託From.Text)
            mintCd_E = CInt(gFrmプリント範囲.txt委託To.Text)

            ' Removing the slashes turns yyyy/MM/dd into an eight-digit yyyyMMdd integer.
            mintGetDate = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

            '対象データ抽出
            gdtbMain.Clear()        'データクリア
            ' The table is cleared first so rows from an earlier run in the same session are not
            ' counted again.
            Call SubBAIHEN_予約売価取得()

            '処理件数取得
            Dim Count As Integer = gdtbMain.Rows.Count

            ' With zero rows, only the "no target" line is logged. No transaction is started and
            ' the master is not touched.
            If Count = 0 Then
                '処理件数なし
                gobjCommDB.psbログ出力(gstrPGMID & ",予約売価変更処理（複税）対象なし " & ",対象店舗 : " & Format(mintTenpo_S, "0") & "-" & Format(mintTenpo_E, "0") & ",対象日付 : " & Format(mintGetDate, "0000/00/00") & ",対象コード : " & Format(mintCd_S, "0") & "-" & Format(mintCd_E, "0") & ",担当者 : " & Format(CLng(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "#0"))

            Else

                'データベース変更
                With gobjSyohn配列
                    ' The transaction is begun on the shared connection and handed to gobjSyohn配列,
                    ' so its update, delete and insert run inside it.
                    mtrnOracle = mcnnMate.BeginTransaction             'トランザクション開始
                    .SetCommTransaction(mtrnOracle)

                    ' All 151 flags are reset so that only the indexes set in the loop below are
                    ' True for this run.
                    For intI = 0 To 150
                        .mbln有効(intI) = False
                    Next

                    ' The arrays are cleared and resized to the row count, and gintMax records
                    ' that count before any slot is written.
                    Call .SubSyohn配列_Clear()              '初期化
                    Call .SubSyohn配列_ReDim(Count)             '再設定
                    .gintMax = Count

                    '処理件数取得
                    '件数終了
                    ' A row that cannot be converted rolls the transaction back before the error goes on.
                    Try
                        For intI = 0 To Count - 1
                            ' Each row of gdtbMain fills slot intI of every array. The column names
                            ' read here are the ones the fetch must return.
                            dtrow = gdtbMain.Rows(intI)

                            .mintKAISYA(intI) = gintIni会社
                            .mintTENPO(intI) = CInt(dtrow("TENPO"))
                            .mlngCD(intI) = CLng(dtrow("JAN"))          'JCODE13
                            .mintTNMTNO(intI) = gintIni端末
                            .mstrPGMID(intI) = gstrPGMID
                            ' Dates are stored as yyyyMMdd integers and the time as an HHmmss integer.
                            .mintHENDATE(intI) = CInt(Format(Now, "yyyyMMdd"))
                            .mintKOSDATE(intI) = CInt(Format(Now, "yyyyMMdd"))
                            .mintKOSTIME(intI) = CInt(Format(Now, "HHmmss"))

                            ' The flags cover the whole array, not one row, so setting them inside the
                            ' loop has the same effect as setting them once.
                            .mbln有効(33) = True
                            .mdecUKINS(intI) = CDec(dtrow("UKINS"))      '売単価（税込）
                            .mbln有効(34) = True
                            .mdecUKIN(intI) = CDec(dtrow("UKIN"))       '売単価(税抜）

                            ' Flag 35 is shared by all rows. It becomes True as soon as any row has a
                            ' non-zero value, while a row with 0 keeps whatever the clear and ReDim
                            ' left in its slot. DKIN and flag 36 below work the same way.
                            If CDec(dtrow("DKINS")) = 0 Then
                            Else
                                .mbln有効(35) = True
                                .mdecDKINS(intI) = CDec(dtrow("DKINS"))       '該当売変単価（税込）
                            End If

                            If CDec(dtrow("DKIN")) = 0 Then
                            Else
                                .mbln有効(36) = True
                                .mdecDKIN(intI) = CDec(dtrow("DKIN"))       '該当売変単価（税抜）
                            End If

                            .mbln有効(139) = True
                            .mintTAXNO(intI) = CInt(dtrow("TAXNO"))       '税種別
                            .mbln有効(140) = True
                            .mintTAXNO2(intI) = CInt(dtrow("TAXNO2"))       '参考税種別
                            .mbln有効(138) = True
                            .mintTAXNO_D(intI) = CInt(dtrow("TAXNO_D"))       '参考税種別

                            .mbln有効(141) = True
                            ' CInt rounds to a whole number, with halves going to the even neighbour,
                            ' before the value is stored in the decimal field. So 98.5 becomes 98 and
                            ' 99.5 becomes 100; the same applies to UKIN_K2.
                            .mdecUKINS_K2(intI) = CInt(dtrow("UKINS_K2"))       '基本売単価（税込）
                            .mbln有効(142) = True
                            .mdecUKIN_K2(intI) = CInt(dtrow("UKIN_K2"))       '基本売単価（税抜）

                        Next
                    Catch
                        mtrnOracle.Rollback()
                        Throw
                    End Try

                    ' The three steps run in order, and a later step runs only if the earlier one
                    ' returned True. Any False leaves Flag False.
                    If .FncSyohn_UpDate配列 = True Then
                        If .FncSSyohn_Delete配列 = True Then
                            Flag = .FncSSyohn_InsertSelect配列
                        Else
                            Flag = False
                        End If
                    Else
                        Flag = False
                    End If

                End With

                ' When Flag is False the transaction is rolled back, with no success log line.
                If Flag = True Then
                    mtrnOracle.Commit()
                    ' The operator comes from header slot 8, parsed with CLng. The update count is
                    ' the number of fetched rows.
                    gobjCommDB.psbログ出力(gstrPGMID & ",予約売価変更処理(複税） " & ",対象店舗 : " & Format(mintTenpo_S, "0") & "-" & Format(mintTenpo_E, "0") & ",対象日付 : " & Format(mintGetDate, "0000/00/00") & ",対象コード : " & Format(mintCd_S, "0") & "-" & Format(mintCd_E, "0") & ",担当者 : " & Format(CLng(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "0") & ",更新件数 : " & Format(Count, "0"))
                Else
                    mtrnOracle.Rollback()
                End If

            End If

            ' Count is the number of fetched rows, formatted with thousands separators, so 1234
            ' shows as 1,234.
            .CntFP.mcntFPstrMsg = "予約売価変更処理終了しました。対象は " & Format(Count, "#,##0") & " 件でした。"

            .CntFP.cntsubFP_Disp(5)
            .CntFP.Refresh()

        End With

    End Sub

    ''' <summary>
    ''' Sets the company and IsBAIHN_K, then lets Fnc売変適用取得 fill gdtbMain for the store range, the
    ''' date and the code range. Sub実行処理 reads columns TENPO, JAN, UKINS, UKIN, DKINS, DKIN, TAXNO,
    ''' TAXNO2, TAXNO_D, UKINS_K2 and UKIN_K2 from it.
    ''' </summary>
    Private Sub SubBAIHEN_予約売価取得()

        With gobjBaihen
            .mintKaisya = gintIni会社
            .IsBAIHN_K = True
            .Fnc売変適用取得(gdtbMain, mintTenpo_S, mintTenpo_E, mintGetDate, mintCd_S, mintCd_E)
        End With


    End Sub


    ''' <summary>
    ''' Raised by the child once it is shown. A manual run puts today in the date box and focuses
    ''' the store box. An unattended run fixes the date, runs the update and closes the child, which
    ''' ends ShowDialog in Shown.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲
            '日付の表示
            .txt日付From.Text = Format(Now, "yyyy/MM/dd")

            If gblnAutoRun = False Then         '自動実行のチェック
                .txt店舗From.Focus()
            Else
                '自動実行の場合
                gobjCommDB.mbln起動終了No_Log = False

                ' The date must be in txt日付From before Sub実行処理 runs, because that method reads the
                ' box.
                Call subAutoRun_Date_check()                '売単価・売変開始日の指定
                Call Sub実行処理()

                .mblnChk_Cancel = True

                gobjCommDB.mbln起動終了No_Log = True

                mblnFrmChg_Cancel = True
                ' The operator is copied back from the child before it closes, so subClose writes
                ' back the operator used in this run.
                glngIni担当者 = .glngIni担当者
                .Close()


            End If
        End With
    End Sub

    '自動実行処理
    Private Sub subAutoRun_Date_check()     '2015/05/28　追加・変更
        With gFrmプリント範囲
            ' When gintDate is 0 the date depends on the mode. Modes 0 and 2 use today and mode 1
            ' uses tomorrow. Mode 3 compares the time as an HHmm integer: 11:59 gives 1159, which
            ' is under 1200, so today; 12:00 gives 1200, so tomorrow. Any other mode keeps the
            ' today value set in ShownGo.
            If gintDate = 0 Then
                Select Case gintAutoMode
                    Case 0      '通常
                        .txt日付From.Text = Format(Now, "yyyy/MM/dd")

                    Case 1
                        .txt日付From.Text = Format(Now.AddDays(1), "yyyy/MM/dd")

                    Case 2      '特売
                        .txt日付From.Text = Format(Now, "yyyy/MM/dd")

                    Case 3
                        If CInt(Format(Now(), "HHmm")) < 1200 Then
                            .txt日付From.Text = Format(Now(), "yyyy/MM/dd")
                        Else
                            .txt日付From.Text = Format(Now.AddDays(1), "yyyy/MM/dd")
                        End If
                End Select
            Else
                '指定日付処理
                .txt日付From.Text = Format(gintDate, "0000/00/00")
            End If
        End With
    End Sub

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e
            Case 27
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        With gFrmプリント範囲

        End With
    End Sub
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        ' Like the other radio and check handlers, it returns at once while mblnFrmChg_Cancel is
        ' True. Otherwise it selects on the item number; every case body is empty.
        If mblnFrmChg_Cancel = True Then Exit Sub
        With gFrmプリント範囲
            Select Case e
                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
            End Select
        End With
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        If mblnFrmChg_Cancel = True Then Exit Sub
        With gFrmプリント範囲
            Select Case e
                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        If mblnFrmChg_Cancel = True Then Exit Sub
        Select Case e
            Case 4
            Case 5
            Case 1
            Case 2
            Case 3
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        If mblnFrmChg_Cancel = True Then Exit Sub

        Select Case e
            Case 4

            Case 5
            Case 1
            Case 2
            Case 3

        End Select

    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        If mblnFrmChg_Cancel = True Then Exit Sub
        Select Case e
            Case 4
            Case 5
            Case 1
            Case 2
            Case 3
        End Select
    End Sub

    ''' <summary>
    ''' Reads a yyyyMM month and a day code. Code 88 copies the month to the To box, shows the day
    ''' pickers and lets the child work out start and end days from the period settings. Any other
    ''' code sets the To date through subTxT日付To_Set and hides the pickers.
    ''' </summary>
    Private Sub Sub日付設定処理()

        Dim intDD As Integer
        Dim intDate As Integer

        With gFrmプリント範囲
            intDate = CInt(Replace(.txt年月From.Text, "/", ""))         'YYYYmm
            intDD = CInt(.txtレポートFrom.Text)

            If intDD = 88 Then              '毎日指定
                .txt年月To.Text = .txt年月From.Text
                .txt日付From.Visible = True
                .cbo日付From.Visible = True

                ' The week start, period start and closing day are given to gobj日付管理 before the
                ' child's date calculations run.
                gobj日付管理.mint週開始 = gintIni週開始曜日
                gobj日付管理.mint期首 = gint期首
                gobj日付管理.mint締日 = gint締日

                ' 日付指定から開始日-終了日を計算
                .subSYyyyMm_To_SDate()
                .subEYyyyMm_To_EDate()
            Else
                subTxT日付To_Set(intDD)
                .txt日付From.Visible = False
                .cbo日付From.Visible = False
            End If

        End With
    End Sub

    ''' <summary>
    ''' yyyyMM × 100 + 1 gives the first day of the month, which CDate parses so DaysInMonth can
    ''' find the last day. Code 99 gives yyyyMM × 100 + that last day, for example day 30 in a
    ''' 30-day month. Any other code is used as the day itself, so 15 gives yyyyMM15.
    ''' </summary>
    Private Sub subTxT日付To_Set(ByVal intDD As Integer)

        Dim dtDate As DateTime
        Dim intDate As Integer
        Dim intLastDD As Integer


        intDate = CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", ""))         'YYYYmm

        dtDate = CDate(Format(intDate * 100 + 1, "0000/00/00"))
        intLastDD = DateTime.DaysInMonth(dtDate.Year, dtDate.Month)

        With gFrmプリント範囲
            ' Codes other than 99 are not checked against the month length. A day past the end
            ' produces text that is not a real date.
            If intDD = 99 Then
                .txt日付To.Text = Format(intDate * 100 + intLastDD, "0000/00/00")
            Else
                .txt日付To.Text = Format(intDate * 100 + intDD, "0000/00/00")
            End If
        End With

    End Sub

    ''' <summary>
    ''' e is the function-key number. Before dispatch the progress bar and message are cleared, and
    ''' afterwards both cancel flags are reset for the next key.
    ''' </summary>
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)
        mblnFrmChg_Cancel = True

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 0
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                Case 17
                    ' F17 opens the settings dialog modally and redraws the function keys when it
                    ' closes.
                    Dim FrmHACYU_設定 As New FrmHACYU_設定
                    FrmHACYU_設定.ShowDialog()
                    FrmHACYU_設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case 1          '終了
                    ' F1 copies the operator back, closes the child, which returns ShowDialog in
                    ' Shown, and then closes this form.
                    mblnFrmChg_Cancel = True
                    glngIni担当者 = .glngIni担当者
                    .Close()

                    Me.Close()
                Case 3          '中止
                    mblnFrmChg_Cancel = True
                Case 12         '実行
                    ' F12 runs the update only when the precondition check returns True.
                    If Fnc実行条件チェック() = True Then
                        Call Sub実行処理()
                    End If
            End Select

            '---- ｷｬﾝｾﾙ制御 ----
            .mblnChk_Cancel = False

            ' Releases the suppression set at the top, so change events from the child are handled
            ' again.
            mblnFrmChg_Cancel = False
        End With

    End Sub

    ''' <summary>
    ''' Parses the date box with CInt, so an empty or malformed date throws here. Otherwise it
    ''' returns Flag.
    ''' </summary>
    Private Function Fnc実行条件チェック() As Boolean

        Dim Flag As Boolean = True
        Dim intDate As Integer

        intDate = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))


        Return Flag

    End Function

    ''' <summary>
    ''' XmlSerializer maps each public field to an element of the same name. Renaming a field stops
    ''' it being read from existing files, and an element missing from a file leaves its field
    ''' Nothing, which the optional-row checks rely on.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xml年月日５ As String

        Public Xml店舗１ As String
        Public Xmlテンダー As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

End Class
