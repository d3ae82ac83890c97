' NnsTextBox: テキストボックス (TextBox with no additions; the form only declares a field of it).
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
