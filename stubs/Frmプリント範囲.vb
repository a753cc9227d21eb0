' Stand-in for the maker's shared range form (Frmプリント範囲) with its header panel CntHP and
' function panel CntFP: lays itself out from the host's screen definition, raises the host's
' events and maps the function keys. Written from what H1116MT calls.
Namespace clsCommDB

    Public Class Frmプリント範囲
        Inherits Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public gobjCommDB As mclsCommDB
        Public mstr画面定義_File As String
        Public gudtCommandData() As udtCommandData
        Public gudt項目Data() As udt項目Data
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public Fkey(24) As Boolean
        Public glngIni担当者 As Long
        Public mblnChk_Cancel As Boolean

        Public CntHP As New CntHeaderPanel
        Public WithEvents CntFP As New CntFunctionPanel
        '項目 1–27 の From / To
        Public mtxtFrom(27), mtxtTo(27) As NnsTextBox.NnsTextBox
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt委託From, txt委託To, txtレポートFrom As NnsTextBox.NnsTextBox
        Public cbo日付From As New ComboBox With {.Visible = False}
        Private mcnn As DbConnection

        Public Sub New()
            ClientSize = New Size(1024, 700)
            StartPosition = FormStartPosition.CenterScreen
            KeyPreview = True
            For i = 1 To 27
                mtxtFrom(i) = New NnsTextBox.NnsTextBox With {.Tag = i}
                mtxtTo(i) = New NnsTextBox.NnsTextBox With {.Tag = i}
                For Each txt In {mtxtFrom(i), mtxtTo(i)}
                    AddHandler txt.Enter, AddressOf sub項目_Enter
                    AddHandler txt.Leave, AddressOf sub項目_Leave
                    AddHandler txt.TextChanged, AddressOf sub項目_TextChanged
                    Controls.Add(txt)
                Next
            Next
            txt店舗From = mtxtFrom(1) : txt店舗To = mtxtTo(1)
            txt年月From = mtxtFrom(2) : txt年月To = mtxtTo(2)
            txt日付From = mtxtFrom(3) : txt日付To = mtxtTo(3)
            txt委託From = mtxtFrom(13) : txt委託To = mtxtTo(13)
            txtレポートFrom = mtxtFrom(14)
            Controls.AddRange({cbo日付From, CntHP, CntFP})
        End Sub

        Public Sub SetCommConnection(ByVal cnn As DbConnection)
            mcnn = cnn
        End Sub

        '画面定義から項目とグループを配置
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            glngIni担当者 = CLng(Val(CntHP.mcntHP_NAME(8)))
            For i = 1 To 27
                Dim udt = gudt項目Data(i)
                mtxtFrom(i).Visible = udt.mintFlag = 1
                mtxtTo(i).Visible = udt.mintFlag = 1 AndAlso udt.mintToTxtFlag = 1
                If udt.mintFlag <> 1 Then Continue For
                Dim intWidth = udt.mintNnsMaxByte * 9 + 12
                Controls.Add(New Label With {.Text = Trim(udt.mstrName), .Location = New Point(udt.mintPosX - 170, udt.mintPosY + 3), .Size = New Size(160, 20), .TextAlign = ContentAlignment.MiddleRight})
                mtxtFrom(i).SetBounds(udt.mintPosX, udt.mintPosY, intWidth, 22)
                mtxtTo(i).SetBounds(udt.mintPosX + intWidth + 30, udt.mintPosY, intWidth, 22)
                mtxtFrom(i).MaxLength = udt.mintNnsMaxByte
                mtxtTo(i).MaxLength = udt.mintNnsMaxByte
                mtxtFrom(i).Text = If(i = 16, udt.mstrInitFrom, CStr(udt.mlngInitFrom))
                mtxtTo(i).Text = If(i = 16, udt.mstrInitTo, CStr(udt.mlngInitTo))
                Controls.Add(New Label With {.Text = Trim(udt.mstrNoteContents), .Location = New Point(udt.mintPosX + intWidth * 2 + 70, udt.mintPosY + 3), .AutoSize = True})
                If udt.mintToTxtFlag = 1 Then Controls.Add(New Label With {.Text = "～", .Location = New Point(udt.mintPosX + intWidth + 6, udt.mintPosY + 3), .AutoSize = True})
            Next
            subグループ作成(gudtチェックボックス項目Data, 1, False, Sub(n) RaiseEvent Frmプリント範囲_Chk1Chg(n))
            subグループ作成(gudtチェックボックス項目Data, 2, False, Sub(n) RaiseEvent Frmプリント範囲_Chk2chg(n))
            subグループ作成(gudtラジオボックス項目Data, 1, True, Sub(n) RaiseEvent Frmプリント範囲_Rbn1Chg(n))
            subグループ作成(gudtラジオボックス項目Data, 2, True, Sub(n) RaiseEvent Frmプリント範囲_Rbn2Chg(n))
            subグループ作成(gudtラジオボックス項目Data, 3, True, Sub(n) RaiseEvent Frmプリント範囲_Rbn3Chg(n))
            MyBase.OnLoad(e)
        End Sub

        'フラグ 1 のグループに、フラグの立ったボックスを作る
        Private Sub subグループ作成(ByVal udt() As udtボックス項目Data, ByVal intI As Integer, ByVal blnRadio As Boolean, ByVal subChg As Action(Of Integer))
            If udt Is Nothing OrElse udt.Length <= intI OrElse udt(intI).mintFlag <> 1 Then Return
            Dim obj As Object = udt(intI)
            Dim fnc = Function(strName As String) GetType(udtボックス項目Data).GetField(strName).GetValue(obj)
            Dim gbx As New GroupBox With {.Text = Trim(udt(intI).mstrGbxNm), .Location = New Point(udt(intI).mintLocationX, udt(intI).mintLocationY), .Size = New Size(udt(intI).mintSizeWidth, udt(intI).mintSizeHeight)}
            For n = 1 To 8
                If Not CBool(fnc("mblnchkNm" & n & "Flag")) Then Continue For
                Dim intNo = n
                Dim btn As ButtonBase
                If blnRadio Then
                    Dim rbn As New RadioButton
                    AddHandler rbn.CheckedChanged, Sub() subChg(intNo)
                    btn = rbn
                Else
                    Dim chk As New CheckBox
                    AddHandler chk.CheckedChanged, Sub() subChg(intNo)
                    btn = chk
                End If
                btn.Text = CStr(fnc("mstrchkNm" & n))
                btn.Location = New Point(CInt(fnc("mintchkNm" & n & "_X")), CInt(fnc("mintchkNm" & n & "_Y")))
                btn.AutoSize = True
                gbx.Controls.Add(btn)
            Next
            Controls.Add(gbx)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        Private Sub sub項目_Enter(ByVal sender As Object, ByVal e As EventArgs)
            Dim i = CInt(CType(sender, Control).Tag)
            CntFP.mcntFPstrMsg = Trim(gudt項目Data(i).mstrMemo1)
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_TxtIn(i)
        End Sub

        Private Sub sub項目_Leave(ByVal sender As Object, ByVal e As EventArgs)
            If Not mblnChk_Cancel Then RaiseEvent Frmプリント範囲_Lost(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub sub項目_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
        End Sub

        'F1–F12 はキー 1–12、Shift+F1–F12 は 13–24
        Public Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F12 Then Return
            e.Handled = True
            subKey(e.KeyCode - Keys.F1 + If(e.Shift, 13, 1))
        End Sub

        Private Sub CntFP_FuncClick(ByVal n As Integer) Handles CntFP.FuncClick
            subKey(n)
        End Sub

        Private Sub subKey(ByVal n As Integer)
            If Not Fkey(n) Then Return
            If n = 13 Then
                Dim str = InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000"))
                If IsNumeric(str) Then
                    glngIni担当者 = CLng(str)
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                End If
            End If
            RaiseEvent Frmプリント範囲_Out(n)
        End Sub

        Public Sub subFkey_Function()
            For n = 1 To 24
                CntFP.mbtnF(n).Enabled = Fkey(n)
            Next
        End Sub

        '年月の期間の開始日・終了日（締日 0 は月末締め）
        Public Sub subSYyyyMm_To_SDate()
            txt日付From.Text = Format(Fnc締日(txt年月From.Text, -1).AddDays(1), "yyyy/MM/dd")
        End Sub

        Public Sub subEYyyyMm_To_EDate()
            txt日付To.Text = Format(Fnc締日(txt年月To.Text, 0), "yyyy/MM/dd")
        End Sub

        Private Function Fnc締日(ByVal strYM As String, ByVal intAdd As Integer) As Date
            Dim intYM = CInt(Replace(strYM, "/", ""))
            Dim dt = New Date(intYM \ 100, intYM Mod 100, 1).AddMonths(intAdd)
            Dim intLast = Date.DaysInMonth(dt.Year, dt.Month)
            Dim intSime = gobj日付管理.mint締日
            Return dt.AddDays(If(intSime = 0 OrElse intSime > intLast, intLast, intSime) - 1)
        End Function
    End Class

    'ヘッダー：0 タイトル、1 プログラム、2 バージョン、3–8 店舗・端末・担当者、11 プリンター
    Public Class CntHeaderPanel
        Inherits FlowLayoutPanel
        Public mcntHP_NAME(11) As String
        Private ReadOnly mlblName(11) As Label

        Public Sub New()
            Dock = DockStyle.Top
            Height = 70
            BackColor = Color.Navy
            For i = 0 To 11
                mlblName(i) = New Label With {.AutoSize = True, .ForeColor = Color.White, .Margin = New Padding(8, 4, 8, 4)}
                Controls.Add(mlblName(i))
            Next
            mlblName(0).Font = New Font(Font.FontFamily, 16, FontStyle.Bold)
            SetFlowBreak(mlblName(0), True)
        End Sub

        Public Sub mcntHP_Init()
            ReDim mcntHP_NAME(11)
        End Sub

        Public Sub mcntHP_Disp()
            For i = 0 To 11
                mlblName(i).Text = mcntHP_NAME(i)
            Next
        End Sub
    End Class

    'ファンクションキー 1–24 のボタン、メッセージ行、プログレスバー
    Public Class CntFunctionPanel
        Inherits Panel
        Public Event FuncClick(ByVal n As Integer)
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24), mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24), mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        Public mcntFPintPbar(1) As Integer
        Public mbtnF(24) As Button
        Private ReadOnly mlblMsg As New Label With {.Location = New Point(4, 4), .Size = New Size(700, 22)}
        Private ReadOnly mpbrBar As New ProgressBar With {.Location = New Point(712, 4), .Size = New Size(300, 22)}

        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 116
            Controls.AddRange({mlblMsg, mpbrBar})
            For n = 1 To 24
                mbtnF(n) = New Button With {.Tag = n, .Visible = False, .Size = New Size(80, 40), .Location = New Point(4 + ((n - 1) Mod 12) * 84, 30 + ((n - 1) \ 12) * 42)}
                AddHandler mbtnF(n).Click, Sub(s, e) RaiseEvent FuncClick(CInt(CType(s, Control).Tag))
                Controls.Add(mbtnF(n))
            Next
        End Sub

        Public Sub mcntFP_Init()
            ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24), mcntFPintPbar(1)
            mcntFPstrMsg = ""
        End Sub

        '1 キー、5 メッセージ、6 プログレスバー
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Select Case intNo
                Case 1
                    For n = 1 To 24
                        mbtnF(n).Visible = mcntFPintF_FUNC(0) AndAlso mcntFPintF_FUNC(n)
                        mbtnF(n).Text = mcntFPstrL_NAME(n) & vbCrLf & mcntFPstrB_NAME(n)
                        mbtnF(n).BackColor = mcntFPcolBColor(n)
                        mbtnF(n).ForeColor = mcntFPcolFColor(n)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpbrBar.Maximum = mcntFPintPbar(1)
                    mpbrBar.Value = Math.Min(mcntFPintPbar(0), mcntFPintPbar(1))
            End Select
        End Sub
    End Class

End Namespace
