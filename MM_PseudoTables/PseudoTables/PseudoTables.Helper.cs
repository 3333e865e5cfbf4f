/*
 * Holds the state that every `PseudoTables` call shares: the provider name put on each request and
 * the data helper that runs it. The constructor picks an Oracle or SQL Server helper from the
 * provider string and gives it the connection string. `Dispose(bool)` drops the helper.
 */
using System;
using System.Data;
using MM_DataRequest;

namespace MM_PseudoTables
{
    /// <summary>
    /// The helper part of PseudoTables: the constructor picks the data helper for the provider,
    /// as the other libraries do.
    /// </summary>
    public partial class PseudoTables
    {
        private object _Helper;
        private string _Provider;
        private bool disposedValue = false;

        public PseudoTables(string provider, string connection)
        {
            // The match is exact and case-sensitive. Any string other than "Oracle" or "SqlServer"
            // leaves both `_Provider` and `_Helper` null.
            switch (provider)
            {
                case "Oracle":
                    _Provider = "Oracle";
                    ElreRex.OracleDataHelper oracle = new ElreRex.OracleDataHelper();
                    oracle.ConnectionString = connection;
                    _Helper = oracle;
                    break;
                case "SqlServer":
                    _Provider = "SqlServer";
                    MM_Sql_DBConnection.SQLDataHelper sql = new MM_Sql_DBConnection.SQLDataHelper();
                    sql.ConnectionString = connection;
                    _Helper = sql;
                    break;
            }
        }

        protected virtual void Dispose(bool disposing)
        {
            // `disposedValue` becomes true on the first call whatever `disposing` is, so only a
            // first call made with `disposing` true clears `_Helper`.
            if (!disposedValue && disposing)
            {
                _Helper = null;
            }
            disposedValue = true;
        }
    }
}
