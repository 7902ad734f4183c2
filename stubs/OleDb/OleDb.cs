// Stand-in for System.Data.OleDb, which throws NotImplementedException under Mono. It hands the
// work on to Mono.Data.Sqlite: "Data Source=" of the OLE DB connection string names the SQLite
// file, as for the print library's ADODB stand-in. Only the members that the program calls are
// here; compiled into the program, its types win over Mono's (warning CS0436).
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbConnection : DbConnection
    {
        internal readonly SqliteConnection Db = new SqliteConnection();
        private string stringa;

        public OleDbConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public override string ConnectionString
        {
            get { return stringa; }
            set
            {
                stringa = value;
                var oleDb = new DbConnectionStringBuilder { ConnectionString = value };
                // Only Data Source is kept, and the Provider named is ignored; the real
                // OleDbConnection hands the work to that provider.
                Db.ConnectionString = new SqliteConnectionStringBuilder { DataSource = (string)oleDb["Data Source"], FailIfMissing = true }.ConnectionString;
            }
        }

        public override string Database => Db.Database;
        public override string DataSource => Db.DataSource;
        public override string ServerVersion => Db.ServerVersion;
        public override ConnectionState State => Db.State;
        public override void ChangeDatabase(string databaseName) => Db.ChangeDatabase(databaseName);
        public override void Close() => Db.Close();
        public override void Open() => Db.Open();
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) => Db.BeginTransaction(isolationLevel);
        protected override DbCommand CreateDbCommand() => new OleDbCommand(null, this);
    }

    public class OleDbCommand : DbCommand
    {
        private readonly SqliteCommand comando = new SqliteCommand();
        private OleDbConnection connessione;

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            CommandText = cmdText;
            DbConnection = connection;
        }

        // Values for the "?" of the text, in their order.
        public new SqliteParameterCollection Parameters => comando.Parameters;

        public override string CommandText { get => comando.CommandText; set => comando.CommandText = value; }
        public override int CommandTimeout { get => comando.CommandTimeout; set => comando.CommandTimeout = value; }
        public override CommandType CommandType { get => comando.CommandType; set => comando.CommandType = value; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get => comando.UpdatedRowSource; set => comando.UpdatedRowSource = value; }
        protected override DbParameterCollection DbParameterCollection => comando.Parameters;
        protected override DbTransaction DbTransaction { get => comando.Transaction; set => comando.Transaction = (SqliteTransaction)value; }

        protected override DbConnection DbConnection
        {
            get { return connessione; }
            set
            {
                connessione = (OleDbConnection)value;
                comando.Connection = connessione?.Db;
            }
        }

        public override void Cancel() => comando.Cancel();
        public override int ExecuteNonQuery() => comando.ExecuteNonQuery();
        public override object ExecuteScalar() => comando.ExecuteScalar();
        public override void Prepare() => comando.Prepare();
        protected override DbParameter CreateDbParameter() => comando.CreateParameter();
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => comando.ExecuteReader(behavior);
    }

    public class OleDbDataAdapter : DbDataAdapter
    {
        public new OleDbCommand SelectCommand
        {
            get { return (OleDbCommand)base.SelectCommand; }
            set { base.SelectCommand = value; }
        }
    }
}
