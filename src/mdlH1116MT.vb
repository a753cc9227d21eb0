''' <summary>
''' 予約売価変更（複税）: the globals that mFrmH1116MT uses, and the start.
''' </summary>
Public Module mdlH1116MT

    Public gstrPGMID As String = "H1116MT"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String

    '共通クラス
    Public gobjCommDB As New mclsCommDB
    ''' <summary>
    ''' Created once, when the module is first used. A second start in the same process gets fresh
    ''' objects only if they are assigned again, as Harness.Start does before each run.
    ''' </summary>
    Public gobjSystm As New clsSYSTM
    Public gobjSname As New clsSNAME
    Public gobjBaihen As New clsBAIHEN
    Public gobjSyohn配列 As New clsSyohn配列
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrmプリント範囲 As New Frmプリント範囲

    '画面定義
    Public gudtCommandData(5) As udtCommandData
    ''' <summary>
    ''' Items run from 1 to 27. The range form loops 1 To 27 over this array and its text boxes, so
    ''' it never reads index 0.
    ''' </summary>
    Public gudt項目Data(27) As udt項目Data
    ''' <summary>
    ''' The range form builds group n only when n is below the array length and that entry's flag is
    ''' 1. This array has length 3, so it allows check groups 1 and 2; the radio array has length 4,
    ''' so it allows groups 1 to 3.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data

    '端末設定
    Public gintIni会社, gintIni店舗, gintIni端末, gintInt複数起動, gintIniCSV_READ_Last, gintIniCSV_WRITE_Last As Integer
    Public gintIni端末Level, gintIni担当Level, gintIniメンテMode, gintIniSuperPassWord, gintIniPrintNo, gintIni検索, gintIni処理店舗, gintIni週開始曜日 As Integer
    Public gstrIni名称, gstrIni端末名称, gstrIniオラクル, gstrIniCSV_READ_PATH, gstrIniCSV_READ_PATHLast, gstrIniCSV_WRITE_PATH, gstrIniCSV_WRITE_PATHLast As String
    Public gstrIniEXCEL_PATH, gstrIniPDF_PATH, gstrIniLOG_PATH, gstrIniLOG, gstrIniプリンター As String
    Public glngIni担当者 As Long
    Public gblnIni実行chk As Boolean

    '実行条件
    Public gblnAutoRun, gblnAutoRun_Out As Boolean
    Public gintAutoMode, gintDate, gint期首, gint締日, gintSIDENGYO, gintInType, gintSTART_Date, gintSTART_Time As Integer

    Public gdtbMain As New DataTable
    Public mcnnMate As DbConnection
    Public mtrnOracle As DbTransaction
    Public mblnFrmChg_Cancel As Boolean

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightGreen, gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightSkyBlue, gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki, gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise, gcolFＣＳＶ As Color = Color.Black

    Public Sub Main()
        Application.EnableVisualStyles()
        ' ShowDialog runs its own message loop, so Main returns only after the main form has
        ' closed.
        Dim frm As New mFrmH1116MT
        frm.ShowDialog()
    End Sub

End Module
