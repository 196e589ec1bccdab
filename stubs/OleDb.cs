// Stand-in for the Access OLE DB engine (Microsoft.ACE.OLEDB), which does not run here: the C# twin
// of stubs/OleDb.vb, with only what Proba calls. The connection string's Data Source names an
// SQLite file, opened through Mono.Data.Sqlite; Provider is ignored. The Access SQL that the
// callers write is translated before it runs.
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbConnection : IDisposable
    {
        internal SqliteConnection Sqlite;
        public string ConnectionString { get; set; }

        public void Open()
        {
            var Partes = new Common.DbConnectionStringBuilder { ConnectionString = ConnectionString };
            // Access fails on a missing file instead of creating an empty one.
            Sqlite = new SqliteConnection("Data Source=" + Partes["Data Source"] + ";FailIfMissing=True");
            Sqlite.Open();
        }

        public void Dispose()
        {
            if (Sqlite != null) Sqlite.Dispose();
        }
    }

    public class OleDbDataAdapter : IDisposable
    {
        private readonly SqliteDataAdapter Adaptador;
        public SqliteCommand SelectCommand { get { return Adaptador.SelectCommand; } }

        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection)
        {
            Adaptador = new SqliteDataAdapter(Traducir(selectCommandText), selectConnection.Sqlite);
        }

        public int Fill(DataSet dataSet)
        {
            // OLE DB binds "?" markers by position: unnamed SQLite parameters bind the same way.
            foreach (SqliteParameter Parametro in SelectCommand.Parameters)
                Parametro.ParameterName = null;
            return Adaptador.Fill(dataSet);
        }

        /// <summary>
        /// MID becomes SUBSTR, and VAL(x) becomes CAST(x AS REAL), whose numeric affinity makes
        /// VAL(x) = '2' compare as numbers. IIF is SQLite's as well.
        /// </summary>
        private static string Traducir(string Sql)
        {
            Sql = Regex.Replace(Sql, @"\bMID\(", "SUBSTR(", RegexOptions.IgnoreCase);
            return Regex.Replace(Sql, @"\bVAL\(((?>[^()]+|\((?<n>)|\)(?<-n>))*(?(n)(?!)))\)", "CAST($1 AS REAL)", RegexOptions.IgnoreCase);
        }

        public void Dispose()
        {
            Adaptador.Dispose();
        }
    }
}
