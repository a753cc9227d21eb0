' Stand-in for the maker's input box library NnsTextBox: the range form's input boxes.
Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
