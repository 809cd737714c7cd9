' Stand-in for the maker's master look-up form (frmMASTER_GET): the program only hands it the connection.
Namespace frmMASTER_GET
    Public Class mfrmMASTER_GET
        Inherits Form
        Public mcnnMate As OracleConnection
    End Class
End Namespace
