' Stand-in for the maker's shared master look-up form; H1116MT only hands it the connection.
Namespace clsCommDB

    Public Class FrmMs_Get
        Inherits Form
        Private mcnn As DbConnection

        Public Sub SetCommConnection(ByVal cnn As DbConnection)
            mcnn = cnn
        End Sub
    End Class

End Namespace
