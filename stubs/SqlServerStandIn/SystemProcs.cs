// System procedures of the SQL Server stand-in: logins, users, roles and catalog look-ups.
namespace SqlServerStandIn;

sealed partial class Engine
{
    static object Arg(List<(string Name, object Value)> args, int pos, string name)
    {
        foreach (var a in args) if (a.Name != null && a.Name.Equals(name, StringComparison.OrdinalIgnoreCase)) return a.Value;
        return pos < args.Count && args[pos].Name == null ? args[pos].Value : DBNull.Value;
    }

    static string ArgS(List<(string Name, object Value)> args, int pos, string name) { var v = Arg(args, pos, name); return v is DBNull ? null : Convert.ToString(v); }

    bool IsAdmin() { var r = Query("select sysadmin from __logins where name=$n", ("$n", cur.Login)); return r.Count > 0 && Convert.ToInt32(r[0][0]) == 1; }

    bool SystemProc(string name, List<(string Name, object Value)> a, out int status)
    {
        status = 0;
        switch (name.ToLowerInvariant())
        {
            case "sp_addlogin":
            {
                var login = ArgS(a, 0, "@loginame");
                if (Query("select 1 from __logins where name=$n", ("$n", login)).Count > 0) throw new SqlError($"The login '{login}' already exists.", 15025);
                Exec("insert into __logins values ($n,$p,0,0)", ("$n", login), ("$p", ArgS(a, 1, "@passwd") ?? ""));
                return true;
            }
            case "sp_grantlogin":
            {
                var login = ArgS(a, 0, "@loginame");
                Exec("insert or ignore into __logins values ($n,'',0,1)", ("$n", login));
                return true;
            }
            case "sp_droplogin": case "sp_revokelogin":
            {
                var login = ArgS(a, 0, "@loginame");
                if (Query("select 1 from __logins where name=$n", ("$n", login)).Count == 0) throw new SqlError($"'{login}' is not a valid login or you do not have permission.", 15007);
                Exec("delete from __logins where name=$n", ("$n", login));
                return true;
            }
            case "sp_password":
            {
                var old = ArgS(a, 0, "@old"); var nw = ArgS(a, 1, "@new") ?? "";
                var r = Query("select password from __logins where name=$n and windows=0", ("$n", cur.Login));
                if (r.Count == 0) throw new SqlError($"'{cur.Login}' is not a valid login or you do not have permission.", 15007);
                if ((string)r[0][0] != old)
                    throw new SqlError("Old (current) password incorrect for user. The password was not changed.", 15211);
                Exec("update __logins set password=$p where name=$n", ("$p", nw), ("$n", cur.Login));
                return true;
            }
            case "sp_addsrvrolemember":
            {
                var login = ArgS(a, 0, "@loginame"); var role = ArgS(a, 1, "@rolename");
                if (!IsAdmin()) throw new SqlError("User does not have permission to perform this action.", 15247);
                if (string.Equals(role, "sysadmin", StringComparison.OrdinalIgnoreCase))
                    Exec("update __logins set sysadmin=1 where name=$n", ("$n", login));
                return true;
            }
            case "sp_grantdbaccess": case "sp_revokedbaccess": case "sp_adduser": case "sp_dropuser":
            case "sp_addrolemember": case "sp_droprolemember":
                return true;
            case "sp_pkeys":
            {
                var table = ArgS(a, 0, "@table_name");
                var rows = Query("select c.name, c.colid from __cols c inner join __objects o on o.id=c.objid where o.type='U' and o.name=$n and c.ispk=1 order by c.colid", ("$n", table));
                var res = new Result { CurCmd = 0xC1, Rows = new(), Columns = new() };
                foreach (var n in new[] { "TABLE_NAME", "COLUMN_NAME", "KEY_SEQ" }) res.Columns.Add(new Column { Name = n, Decl = n == "KEY_SEQ" ? "int" : "nvarchar" });
                int seq = 0;
                foreach (var r in rows) res.Rows.Add(new object[] { table, r[0], (long)++seq });
                res.Count = res.Rows.Count;
                cur.Output.Add(res);
                return true;
            }
        }
        return false;
    }
}
