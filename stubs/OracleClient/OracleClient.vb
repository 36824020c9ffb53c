' Stand-in for System.Data.OracleClient, the Oracle data provider: there is no Oracle server here, so
' every call is handed to PostgreSQL through Npgsql. Only the members this suite calls are present.
Imports Npgsql

Namespace System.Data.OracleClient

   ''' <summary>A connection; takes the Oracle-form string Data Source=host:port/database;User Id=…;Password=….</summary>
   Public Class OracleConnection
      Implements IDisposable

      Friend ReadOnly Inner As New NpgsqlConnection()
      Private mstrConnectionString As String = ""

      Public Sub New()
      End Sub

      Public Sub New(ByVal connectionString As String)
         Me.ConnectionString = connectionString
      End Sub

      Public Property ConnectionString() As String
         Get
            Return mstrConnectionString
         End Get
         Set(ByVal value As String)
            mstrConnectionString = value
            ' The Data Source value is parsed below as host[:port]/database for PostgreSQL,
            ' whereas System.Data.OracleClient hands it to the Oracle client, which can also
            ' resolve it as a TNS alias.
            Inner.ConnectionString = MapConnectionString(value)
         End Set
      End Property

      Public ReadOnly Property State() As Global.System.Data.ConnectionState
         Get
            Return Inner.State
         End Get
      End Property

      Public Sub Open()
         Inner.Open()
      End Sub

      Public Sub Close()
         Inner.Close()
      End Sub

      Public Sub Dispose() Implements IDisposable.Dispose
         Inner.Dispose()
      End Sub

      ''' <summary>Maps Data Source=host[:port]/database;User Id=u;Password=p to Npgsql's keywords.</summary>
      Friend Shared Function MapConnectionString(ByVal value As String) As String
         Dim builder As New NpgsqlConnectionStringBuilder()
         For Each strPart As String In Split(value, ";")
            Dim intPos As Integer = strPart.IndexOf("="c)
            ' Parts without "=" are skipped and keywords other than those below are dropped
            ' without error, whereas System.Data.OracleClient rejects an unsupported keyword with
            ' an ArgumentException.
            If intPos < 0 Then Continue For
            Dim strKey As String = strPart.Substring(0, intPos).Trim().ToUpperInvariant().Replace(" ", "")
            Dim strValue As String = strPart.Substring(intPos + 1).Trim()
            Select Case strKey
               Case "DATASOURCE"
                  Dim strHost As String = strValue
                  Dim intSlash As Integer = strHost.IndexOf("/"c)
                  If intSlash >= 0 Then
                     builder.Database = strHost.Substring(intSlash + 1)
                     strHost = strHost.Substring(0, intSlash)
                  End If
                  Dim intColon As Integer = strHost.IndexOf(":"c)
                  If intColon >= 0 Then
                     builder.Port = CInt(strHost.Substring(intColon + 1))
                     strHost = strHost.Substring(0, intColon)
                  End If
                  builder.Host = strHost
               Case "USERID", "UID"
                  builder.Username = strValue
               Case "PASSWORD", "PWD"
                  builder.Password = strValue
            End Select
         Next
         Return builder.ConnectionString
      End Function
   End Class

   ''' <summary>A command; parameters are written :name in the SQL, as Oracle takes them.</summary>
   Public Class OracleCommand
      Implements IDisposable

      Friend ReadOnly Inner As New NpgsqlCommand()
      Private mcnnConnection As OracleConnection
      Private ReadOnly mcolParameters As New OracleParameterCollection(Inner)

      Public Sub New()
      End Sub

      Public Sub New(ByVal commandText As String, ByVal connection As OracleConnection)
         Me.CommandText = commandText
         Me.Connection = connection
      End Sub

      Public Property CommandText() As String
         Get
            Return Inner.CommandText
         End Get
         Set(ByVal value As String)
            Inner.CommandText = value
         End Set
      End Property

      Public Property Connection() As OracleConnection
         Get
            Return mcnnConnection
         End Get
         Set(ByVal value As OracleConnection)
            mcnnConnection = value
            Inner.Connection = If(value Is Nothing, Nothing, value.Inner)
         End Set
      End Property

      Public ReadOnly Property Parameters() As OracleParameterCollection
         Get
            Return mcolParameters
         End Get
      End Property

      Public Function ExecuteNonQuery() As Integer
         Return Inner.ExecuteNonQuery()
      End Function

      Public Sub Dispose() Implements IDisposable.Dispose
         Inner.Dispose()
      End Sub
   End Class

   Public Class OracleParameterCollection
      Private ReadOnly mcmdInner As NpgsqlCommand

      Friend Sub New(ByVal command As NpgsqlCommand)
         mcmdInner = command
      End Sub

      ''' <summary>Adds a value under its name, with or without the leading colon.</summary>
      Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
         mcmdInner.Parameters.AddWithValue(parameterName.TrimStart(":"c), If(value Is Nothing, DBNull.Value, value))
      End Sub
   End Class

   Public Class OracleDataAdapter
      Implements IDisposable

      Private ReadOnly madpInner As NpgsqlDataAdapter

      Public Sub New(ByVal selectCommand As OracleCommand)
         madpInner = New NpgsqlDataAdapter(selectCommand.Inner)
      End Sub

      Public Function Fill(ByVal dataTable As Global.System.Data.DataTable) As Integer
         Return madpInner.Fill(dataTable)
      End Function

      Public Sub Dispose() Implements IDisposable.Dispose
         madpInner.Dispose()
      End Sub
   End Class

End Namespace
