// Stand-in for Microsoft.ApplicationBlocks.Data.SqlHelper, an outside library that no package
// registry serves. Only the members the program calls, doing the real work through SqlClient.
using System.Data;
using System.Data.SqlClient;

namespace Microsoft.ApplicationBlocks.Data
{
    public sealed class SqlHelper
    {
        private SqlHelper() { }

        private static SqlCommand Prepare(SqlConnection cnn, CommandType commandType, string commandText, SqlParameter[] commandParameters)
        {
            var cmd = new SqlCommand(commandText, cnn) { CommandType = commandType };
            if (commandParameters != null)
                foreach (var p in commandParameters)
                    if (p != null) cmd.Parameters.Add(p);
            return cmd;
        }

        public static int ExecuteNonQuery(string connectionString, CommandType commandType, string commandText, params SqlParameter[] commandParameters)
        {
            using (var cnn = new SqlConnection(connectionString))
            using (var cmd = Prepare(cnn, commandType, commandText, commandParameters))
            {
                cnn.Open();
                int n = cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
                return n;
            }
        }

        public static object ExecuteScalar(string connectionString, CommandType commandType, string commandText, params SqlParameter[] commandParameters)
        {
            using (var cnn = new SqlConnection(connectionString))
            using (var cmd = Prepare(cnn, commandType, commandText, commandParameters))
            {
                cnn.Open();
                object o = cmd.ExecuteScalar();
                cmd.Parameters.Clear();
                return o;
            }
        }

        public static DataSet ExecuteDataset(string connectionString, CommandType commandType, string commandText, params SqlParameter[] commandParameters)
        {
            using (var cnn = new SqlConnection(connectionString))
            using (var cmd = Prepare(cnn, commandType, commandText, commandParameters))
            {
                var ds = new DataSet();
                new SqlDataAdapter(cmd).Fill(ds);
                cmd.Parameters.Clear();
                return ds;
            }
        }
    }
}
