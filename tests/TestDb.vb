Imports System.Data.OracleClient

' Xunit would run classes side by side; they share one database, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The database stand-in that stubs/oracle/start.sh starts, for the tests' own rows.</summary>
Public Module TestDb
   Public Const ConnectionString As String = "Data Source=localhost:5432/mt2145;User Id=mt2145;Password=mt2145"

   Public Function Open() As OracleConnection
      Dim cnn As New OracleConnection(ConnectionString)
      cnn.Open()
      Return cnn
   End Function

   ''' <summary>Runs each statement on a connection of its own.</summary>
   Public Sub Exec(ParamArray statements() As String)
      Using cnn As OracleConnection = Open()
         For Each strSql As String In statements
            Using cmd As New OracleCommand(strSql, cnn)
               cmd.ExecuteNonQuery()
            End Using
         Next
      End Using
   End Sub
End Module
