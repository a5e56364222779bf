/*
 * Opens SQLite connections and runs queries into a DataTable through a data adapter. The caller
 * owns and must dispose the returned open connection. Query errors become a null result plus a
 * message.
 */
using System;
using System.Data;
using Mono.Data.Sqlite;

namespace WindowsComputer
{
    /// <summary>
    /// SQLite 数据库访问
    /// </summary>
    public static class SQLiteClass
    {
        /// <summary>
        /// 按连接字符串打开数据库连接
        /// </summary>
        public static SqliteConnection GetSQLiteConnection(string connStr)
        {
            SqliteConnection conn = new SqliteConnection(connStr);
            // The connection is opened before it is returned, so a failure to open throws here
            // rather than later in ExecuteSQL.
            conn.Open();
            return conn;
        }

        /// <summary>
        /// 执行查询，返回结果表；出错时返回 null，errInfo 为错误信息
        /// </summary>
        public static DataTable ExecuteSQL(string sql, SqliteConnection conn, ref string errInfo)
        {
            try
            {
                DataTable dt = new DataTable();
                using (SqliteDataAdapter adapter = new SqliteDataAdapter(sql, conn))
                {
                    adapter.Fill(dt);
                }
                return dt;
            }
            catch (Exception ex)
            {
                // errInfo is assigned only on failure; a successful call leaves it as the caller
                // passed it.
                errInfo = ex.Message;
                return null;
            }
        }
    }
}
