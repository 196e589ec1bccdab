' Stand-in for the Access OLE DB engine (Microsoft.ACE.OLEDB), which does not run here.
' The connection string's Data Source names an SQLite file, opened through Mono.Data.Sqlite;
' Provider is ignored. The Access SQL that the callers write is translated before it runs.
Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend Sqlite As Mono.Data.Sqlite.SqliteConnection
        Public Property ConnectionString As String

        Public Sub Open()
            Dim Partes As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            ' Access fails on a missing file instead of creating an empty one.
            Sqlite = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & CStr(Partes("Data Source")) & ";FailIfMissing=True")
            Sqlite.Open()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private Conexion As OleDbConnection
        Private Adaptador As Mono.Data.Sqlite.SqliteDataAdapter
        Public Property SelectCommand As New Mono.Data.Sqlite.SqliteCommand

        Public Sub New()
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand.CommandText = selectCommandText
            Conexion = selectConnection
        End Sub

        Public Function Fill(dataSet As DataSet) As Integer
            Return Preparar().Fill(dataSet)
        End Function

        Public Function Fill(dataTable As DataTable) As Integer
            Return Preparar().Fill(dataTable)
        End Function

        Private Function Preparar() As Mono.Data.Sqlite.SqliteDataAdapter
            SelectCommand.Connection = Conexion.Sqlite
            SelectCommand.CommandText = Traducir(SelectCommand.CommandText)
            ' OLE DB binds "?" markers by position: unnamed SQLite parameters bind the same way.
            For Each Parametro As Mono.Data.Sqlite.SqliteParameter In SelectCommand.Parameters
                Parametro.ParameterName = Nothing
            Next
            Adaptador = New Mono.Data.Sqlite.SqliteDataAdapter(SelectCommand)
            Return Adaptador
        End Function

        ''' <summary>
        ''' #MM/dd/yyyy#, read month first as Access reads it, becomes 'yyyy-MM-dd', MID becomes
        ''' SUBSTR, and VAL(x) becomes CAST(x AS REAL), whose numeric affinity makes VAL(x) = '2'
        ''' compare as numbers.
        ''' </summary>
        Private Shared Function Traducir(Sql As String) As String
            Sql = Text.RegularExpressions.Regex.Replace(Sql, "#(\d{1,2})/(\d{1,2})/(\d{4})#",
                Function(m) String.Format("'{0}-{1:00}-{2:00}'", m.Groups(3).Value, CInt(m.Groups(1).Value), CInt(m.Groups(2).Value)))
            Sql = Text.RegularExpressions.Regex.Replace(Sql, "\bMID\(", "SUBSTR(", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return Text.RegularExpressions.Regex.Replace(Sql, "\bVAL\(((?>[^()]+|\((?<n>)|\)(?<-n>))*(?(n)(?!)))\)", "CAST($1 AS REAL)",
                Text.RegularExpressions.RegexOptions.IgnoreCase)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Adaptador IsNot Nothing Then Adaptador.Dispose()
        End Sub
    End Class
End Namespace
