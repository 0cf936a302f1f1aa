// Stand-in for SQL-DMO, SQL Server's COM management objects, which can't be had here.
// Only the types and members the program uses; the work is done against the server through
// SqlClient: tables and columns come from sysobjects/syscolumns, the primary key from sp_pkeys,
// procedures are created and altered with their own text.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Data.SqlClient;
using System.IO;

namespace SQLDMO
{
    public class SQLServer
    {
        internal string ConnectionString;

        public void Connect(object ServerName, object Login, object Password)
        {
            // Connect only opens a test connection, closes it again and keeps its connection
            // string, so each later call opens a connection of its own; SQL-DMO keeps its
            // connection open until DisConnect.
            var b = new SqlConnectionStringBuilder { DataSource = Convert.ToString(ServerName), UserID = Convert.ToString(Login), Password = Convert.ToString(Password), Pooling = false };
            using (var cn = new SqlConnection(b.ConnectionString)) cn.Open();
            ConnectionString = b.ConnectionString;
        }

        public Databases Databases { get { return new Databases(this); } }

        /// <summary>The subfolders of a path on the server's machine; a directory service is not here.</summary>
        public StringCollection EnumDirectories(string PathName)
        {
            var res = new StringCollection();
            if (Directory.Exists(PathName))
                foreach (var d in Directory.GetDirectories(PathName)) res.Add(Path.GetFileName(d));
            return res;
        }
    }

    public class SQLServerClass : SQLServer { }

    public class Databases
    {
        private readonly SQLServer svr;
        internal Databases(SQLServer svr) { this.svr = svr; }

        public Database Item(object Index)
        {
            var b = new SqlConnectionStringBuilder(svr.ConnectionString) { InitialCatalog = Convert.ToString(Index) };
            return new Database2(b.ConnectionString);
        }
    }

    public class Database
    {
        internal readonly string ConnectionString;
        internal Database(string cs) { ConnectionString = cs; }

        public Tables Tables { get { return new Tables(this); } }
        public StoredProcedures StoredProcedures { get { return new StoredProcedures(this); } }

        internal DataTable Query(string sql, params SqlParameter[] ps)
        {
            using (var cn = new SqlConnection(ConnectionString))
            using (var cmd = new SqlCommand(sql, cn))
            {
                cmd.Parameters.AddRange(ps);
                var dt = new DataTable();
                new SqlDataAdapter(cmd).Fill(dt);
                return dt;
            }
        }

        internal void Execute(string sql)
        {
            using (var cn = new SqlConnection(ConnectionString))
            using (var cmd = new SqlCommand(sql, cn))
            {
                cn.Open();
                cmd.ExecuteNonQuery();
            }
        }
    }

    public class Database2 : Database
    {
        internal Database2(string cs) : base(cs) { }
    }

    public class Tables : IEnumerable
    {
        private readonly Database db;
        internal Tables(Database db) { this.db = db; }

        public Table this[object Index]
        {
            get
            {
                var dt = db.Query("select name from sysobjects where type='U' and name=@name", new SqlParameter("@name", Convert.ToString(Index)));
                if (dt.Rows.Count == 0) throw new ArgumentException("The table " + Index + " does not exist in the database.");
                return new Table(db, (string)dt.Rows[0]["name"]);
            }
        }

        public IEnumerator GetEnumerator()
        {
            var list = new List<Table>();
            foreach (DataRow r in db.Query("select name from sysobjects where type='U' order by name").Rows)
                list.Add(new Table(db, (string)r["name"]));
            return list.GetEnumerator();
        }
    }

    public class Table
    {
        private readonly Database db;
        internal Table(Database db, string name) { this.db = db; Name = name; }

        public string Name { get; private set; }
        /// <summary>
        /// SystemObject is fixed at false in this stub, whereas SQL-DMO reports true for a
        /// system-defined table.
        /// </summary>
        public bool SystemObject { get { return false; } }

        /// <summary>Nothing when the table has no primary key.</summary>
        public object PrimaryKey
        {
            get
            {
                var keys = KeyColumns();
                return keys.Count == 0 ? null : string.Join(",", keys);
            }
        }

        internal List<string> KeyColumns()
        {
            var keys = new List<string>();
            var dt = db.Query("exec sp_pkeys @table_name", new SqlParameter("@table_name", Name));
            foreach (DataRow r in dt.Rows) keys.Add(((string)r["COLUMN_NAME"]).ToLowerInvariant());
            return keys;
        }

        public IEnumerable Columns
        {
            get
            {
                var keys = KeyColumns();
                var list = new List<Column>();
                var dt = db.Query("select c.name, t.name as type, c.length, c.prec, c.scale, c.isnullable, c.colstat from syscolumns c inner join systypes t on c.xtype=t.xtype where c.id=object_id(@name) order by c.colid", new SqlParameter("@name", Name));
                foreach (DataRow r in dt.Rows)
                {
                    var name = (string)r["name"];
                    list.Add(new Column
                    {
                        Name = name,
                        PhysicalDatatype = (string)r["type"],
                        Length = Convert.ToInt32(r["length"]),
                        NumericPrecision = Convert.ToInt32(r["prec"]),
                        NumericScale = Convert.ToInt32(r["scale"]),
                        AllowNulls = Convert.ToInt32(r["isnullable"]) == 1,
                        Identity = (Convert.ToInt32(r["colstat"]) & 1) == 1,
                        InPrimaryKey = keys.Contains(name.ToLowerInvariant())
                    });
                }
                return list;
            }
        }
    }

    public class Column
    {
        public string Name { get; internal set; }
        public bool InPrimaryKey { get; internal set; }
        public bool Identity { get; internal set; }
        public bool AllowNulls { get; internal set; }
        public string PhysicalDatatype { get; internal set; }
        public int NumericPrecision { get; internal set; }
        public int NumericScale { get; internal set; }
        public int Length { get; internal set; }
    }

    public class StoredProcedures : IEnumerable
    {
        private readonly Database db;
        internal StoredProcedures(Database db) { this.db = db; }

        private List<StoredProcedure> Load(string filter, params SqlParameter[] ps)
        {
            var list = new List<StoredProcedure>();
            foreach (DataRow r in db.Query("select o.name, c.text from sysobjects o inner join syscomments c on c.id=o.id where o.type='P'" + filter + " order by o.name", ps).Rows)
                list.Add(new StoredProcedure2 { db = db, Name = (string)r["name"], Text = (string)r["text"] });
            return list;
        }

        public StoredProcedure Item(object Index)
        {
            var found = Load(" and o.name=@name", new SqlParameter("@name", Convert.ToString(Index)));
            if (found.Count == 0) throw new ArgumentException("The stored procedure " + Index + " does not exist in the database.");
            return found[0];
        }

        public void Add(StoredProcedure Object)
        {
            db.Execute(Object.Text);
            Object.db = db;
        }

        public IEnumerator GetEnumerator() { return Load("").GetEnumerator(); }
    }

    public class StoredProcedure
    {
        internal Database db;
        public string Name { get; set; }
        public string Text { get; set; }

        /// <summary>Replaces the procedure with the given creation text; a text the server refuses leaves the old one.</summary>
        public void Alter(string NewText)
        {
            db.Execute("ALTER" + NewText.Substring("CREATE".Length));
            Text = NewText;
        }
    }

    public class StoredProcedure2 : StoredProcedure { }
}
