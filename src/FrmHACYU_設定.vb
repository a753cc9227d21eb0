''' <summary>
''' 端末設定: the settings read at start in a PropertyGrid; psb共通終了 saves them at exit.
''' </summary>
Public Class FrmHACYU_設定
    Inherits Form

    Public Sub New()
        Text = "設定"
        ClientSize = New Size(480, 520)
        StartPosition = FormStartPosition.CenterParent
        Dim btn閉じる As New Button With {.Text = "閉じる", .Dock = DockStyle.Bottom, .Height = 36}
        AddHandler btn閉じる.Click, Sub() Close()
        Controls.Add(New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = gobjCommDB.Xml初期設定})
        Controls.Add(btn閉じる)
    End Sub

End Class
