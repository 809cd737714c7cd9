' Stand-in for System.Data.OracleClient (Oracle's client cannot be had here).
' OracleConnection hands every call on to a MySqlConnector connection to MariaDB and switches the
' session to Oracle mode, so the program's Oracle SQL runs as it is.
Imports System.Data.Common
Imports MySqlConnector

Namespace System.Data.OracleClient

    Public NotInheritable Class OracleConnection
        Inherits DbConnection

        Private ReadOnly mcnn As New MySqlConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mcnn.ConnectionString
            End Get
            Set(value As String)
                mcnn.ConnectionString = value
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return mcnn.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return mcnn.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return mcnn.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return mcnn.State
            End Get
        End Property

        Public Overrides Sub Open()
            mcnn.Open()
            ' Unlike System.Data.OracleClient, which talks to an Oracle server itself, Open also
            ' switches the MariaDB session to Oracle mode. If that statement throws, Open throws
            ' with the inner connection already open.
            Using cmd As New MySqlCommand("SET sql_mode=ORACLE", mcnn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Overrides Sub Close()
            mcnn.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            mcnn.ChangeDatabase(databaseName)
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return New OracleTransaction(Me, mcnn.BeginTransaction(isolationLevel))
        End Function

        ''' <summary>A command on the MariaDB connection; parameters are named @name.</summary>
        Protected Overrides Function CreateDbCommand() As DbCommand
            ' This returns a MySqlCommand, where System.Data.OracleClient returns an OracleCommand
            ' that binds :name parameters.
            Return mcnn.CreateCommand()
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then mcnn.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public NotInheritable Class OracleTransaction
        Inherits DbTransaction

        Private ReadOnly mcnn As OracleConnection
        Private ReadOnly mtrn As DbTransaction

        Friend Sub New(ByVal cnn As OracleConnection, ByVal trn As DbTransaction)
            mcnn = cnn
            mtrn = trn
        End Sub

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return mtrn.IsolationLevel
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return mcnn
            End Get
        End Property

        Public Overrides Sub Commit()
            mtrn.Commit()
        End Sub

        Public Overrides Sub Rollback()
            mtrn.Rollback()
        End Sub
    End Class

End Namespace
