' Stand-in for the maker's text box control (NnsTextBox): a plain TextBox.
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
