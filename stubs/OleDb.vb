' Stand-in for the OLE DB providers that FrmMain names, for Linux, where Mono's System.Data.OleDb
' is not implemented: only what FrmMain calls, handed on to System.Data.Odbc over unixODBC.
' Microsoft.Jet.OLEDB.4.0 goes to the SQLite3 ODBC driver (the stand-in for the Access file is an
' SQLite database), sqloledb goes to the MariaDB ODBC driver (MariaDB stands in for SQL Server).
' The .vbproj compiles it in only where the OS isn't Windows.
Imports System.Data.Common
Imports System.Data.Odbc

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection

        Public Property ConnectionString As String = ""
        Friend Odbc As OdbcConnection

        Public Sub Open()

            Dim Settings As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim Target As New OdbcConnectionStringBuilder()
            If Settings("Provider").ToString() = "Microsoft.Jet.OLEDB.4.0" Then
                ' NoCreat makes a missing file fail here, as it does with Jet. The Jet database
                ' password is not used.
                Target.Driver = "SQLite3"
                Target("Database") = Settings("Data Source")
                Target("NoCreat") = "1"
            Else
                Target.Driver = "MariaDB Unicode"
                Target("Server") = Settings("Data Source")
                Target("Database") = Settings("Initial Catalog")
                If Settings.ContainsKey("Integrated Security") Then
                    ' The running user's account over the local socket, checked by MariaDB's
                    ' unix_socket authentication: the local counterpart of Windows authentication.
                    Target("Uid") = Environment.UserName
                    Target("Socket") = "/run/mysqld/mysqld.sock"
                Else
                    Target("Uid") = Settings("User Id")
                    Target("Pwd") = Settings("Password")
                End If
            End If

            Odbc = New OdbcConnection(Target.ConnectionString)
            Odbc.Open()

        End Sub

        Public Sub Close()
            Odbc.Close()
        End Sub

    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New(SelectCommandText As String, Connection As OleDbConnection)
            SelectCommand = New OdbcCommand(SelectCommandText, Connection.Odbc)
        End Sub

    End Class

End Namespace
