' Stand-in for the maker's shared library clsCommDB: the module H1116MT imports, with the shared
' helpers of the stand-in classes. Written from what H1116MT calls.
Namespace clsCommDB

    Public Module CommExtensions
        '日付管理（範囲フォームも参照する）
        Public gobj日付管理 As New cls日付管理

        'SQL に値を @p0, @p1 … のパラメータとして渡すコマンド
        <Extension()>
        Public Function FncCommand(ByVal cnn As DbConnection, ByVal trn As DbTransaction, ByVal strSQL As String, ParamArray values() As Object) As DbCommand
            Dim cmd = cnn.CreateCommand()
            cmd.Transaction = trn
            cmd.CommandText = strSQL
            For i = 0 To values.Length - 1
                Dim prm = cmd.CreateParameter()
                prm.ParameterName = "p" & i
                prm.Value = values(i)
                cmd.Parameters.Add(prm)
            Next
            Return cmd
        End Function
    End Module

    '各テーブルクラスの共通部：接続、トランザクション、共通DB
    Public Class clsCommBase
        Public mobjcommDB As mclsCommDB
        Protected mcnn As DbConnection
        Protected mtrn As DbTransaction

        Public Sub SetCommConnection(ByVal cnn As DbConnection)
            mcnn = cnn
        End Sub

        Public Sub SetCommTransaction(ByVal trn As DbTransaction)
            mtrn = trn
        End Sub
    End Class

    Public Class cls日付管理
        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
    End Class

End Namespace
