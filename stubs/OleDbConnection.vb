' STAND-IN for the Jet/ACE OLE DB engine, a Windows DLL that can't be had here (Mono's own
' OleDbConnection throws NotImplementedException). It keeps the OleDb connection string, takes the
' file after "Data Source=" and runs the real SQL on it with SQLite: a .mdb here is an SQLite file.
' Compiled into Asistencia, where this type shadows System.Data's of the same name.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Inherits Common.DbConnection

        Private ReadOnly sqlite As New SqliteConnection()
        Private cadena As String

        Public Sub New(ByVal cadenaConexion As String)
            ConnectionString = cadenaConexion
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return cadena
            End Get
            Set(value As String)
                cadena = value
            End Set
        End Property

        ''' <summary>The file after "Data Source=", trimmed; empty when the string names none.</summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return ValorDeCadena("data source")
            End Get
        End Property

        ''' <summary>The string's Initial Catalog: a Jet file has no catalog, so empty for a .mdb.</summary>
        Public Overrides ReadOnly Property Database As String
            Get
                Return ValorDeCadena("initial catalog")
            End Get
        End Property

        ''' <summary>The value of a key of the connection string, trimmed; empty when the string names none.</summary>
        Private Function ValorDeCadena(ByVal clave As String) As String
            Return Text.RegularExpressions.Regex.Match(cadena, clave & "\s*=([^;]*)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value.Trim()
        End Function

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return sqlite.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return sqlite.State
            End Get
        End Property

        ''' <summary>A missing file raises, as Jet does, instead of SQLite creating an empty one.</summary>
        Public Overrides Sub Open()
            If Not IO.File.Exists(DataSource) Then Throw New IO.FileNotFoundException("No se encuentra la base de datos", DataSource)
            sqlite.ConnectionString = "Data Source=" & DataSource & ";Version=3"
            sqlite.Open()
        End Sub

        Public Overrides Sub Close()
            sqlite.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            sqlite.ChangeDatabase(databaseName)
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As Common.DbTransaction
            Return sqlite.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As Common.DbCommand
            Return sqlite.CreateCommand()
        End Function
    End Class
End Namespace
