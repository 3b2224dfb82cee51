/*
 * Base of the DAOs, which builds SQL text from table and column names and runs it on a new SQLite
 * connection opened and closed for each call. Values are bound as numbered parameters @p0, @p1… in
 * the order given. Queries are read whole into a DataTable and handed back as its rows.
 * initConnection must run first because it is the only place the connection string is set. A
 * subclass then calls the protected helpers, which all go through query or execute, except
 * addSQLRecord, which keeps its own connection open to read the new id.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;
using Shareable.domain;

namespace Shareable.dao
{
    /// <summary>
    /// Base of the DAOs: runs their SQL on the database named by the connection string and type
    /// (Enums.DatabaseType; SQLITE is served, through Mono.Data.Sqlite).
    /// </summary>
    public abstract class AbstractDao
    {
        /// <summary>
        /// Set only by initConnection, and used by openConnection for each call.
        /// </summary>
        private string connectionString;

        protected void initConnection(string connectionString, string connectionType)
        {
            Enums.DatabaseType type;
            // Enum.TryParse ignores case, so "sqlite" and "SQLITE" both pass; any other name, or
            // an unknown one, throws before the string is stored.
            if (!Enum.TryParse(connectionType, true, out type) || type != Enums.DatabaseType.SQLITE)
            {
                throw new NotSupportedException("Database type not supported: " + connectionType);
            }
            this.connectionString = connectionString;
        }

        private SqliteConnection openConnection()
        {
            var connection = new SqliteConnection(connectionString);
            connection.Open();
            return connection;
        }

        private static SqliteCommand createCommand(SqliteConnection connection, string sql, IEnumerable<object> values)
        {
            var command = new SqliteCommand(sql, connection);
            int i = 0;
            foreach (var value in values)
            {
                // The name follows the position, so the first value is @p0; null becomes
                // DBNull.Value so that it is written as SQL NULL.
                command.Parameters.AddWithValue("@p" + i++, value ?? DBNull.Value);
            }
            return command;
        }

        private static string assignments(IEnumerable<string> columns)
        {
            // Pairs each column with the parameter at its position: ["name", "age"] gives "name =
            // @p0, age = @p1". This matches the values bound by createCommand because a
            // dictionary's Keys and Values enumerate in the same order.
            return String.Join(", ", columns.Select((column, i) => column + " = @p" + i));
        }

        private int execute(string sql, IEnumerable<object> values)
        {
            using (var connection = openConnection())
            using (var command = createCommand(connection, sql, values))
            {
                return command.ExecuteNonQuery();
            }
        }

        private DataRow[] query(string sql, IEnumerable<object> values)
        {
            var table = new DataTable();
            using (var connection = openConnection())
            using (var command = createCommand(connection, sql, values))
            using (var adapter = new SqliteDataAdapter(command))
            {
                // Fill loads every row before the connection closes, so the rows stay readable
                // after the method returns.
                adapter.Fill(table);
            }
            return table.Select();
        }

        private static string inList(string colParameters)
        {
            // Wraps the list in exactly one pair of brackets whether or not it had them: "1,2,3"
            // and " (1,2,3) " both give "(1,2,3)".
            return "(" + colParameters.Trim().TrimStart('(').TrimEnd(')') + ")";
        }

        protected DataRow[] getRowsBySqlString(string sql, params object[] values)
        {
            return query(sql, values);
        }

        protected int executeSQL(string sql, params object[] values)
        {
            return execute(sql, values);
        }

        /// <summary>
        /// Inserts one row and returns its id; an "id" of 0 is left to the database to assign.
        /// </summary>
        protected int addSQLRecord(string tableName, Dictionary<string, object> values)
        {
            // The id entry, with or without backquotes, is dropped only when its value is the int
            // 0, so that the database picks the row id; a long 0 or the text "0" is kept and
            // inserted.
            var row = values.Where(v => !(v.Key.Trim('`') == "id" && Equals(v.Value, 0))).ToList();
            string sql = "insert into " + tableName + " (" + String.Join(", ", row.Select(v => v.Key))
                + ") values (" + String.Join(", ", row.Select((v, i) => "@p" + i)) + ")";
            using (var connection = openConnection())
            {
                using (var command = createCommand(connection, sql, row.Select(v => v.Value)))
                {
                    command.ExecuteNonQuery();
                }
                // last_insert_rowid belongs to the connection, so it is read on the same
                // connection as the insert, before that connection closes.
                using (var command = new SqliteCommand("select last_insert_rowid()", connection))
                {
                    return Convert.ToInt32(command.ExecuteScalar());
                }
            }
        }

        protected void addSQLRecords(string tableName, Dictionary<string, object>[] rows)
        {
            // Each row is inserted with its own connection; if one fails, the loop stops and the
            // rows already inserted stay.
            foreach (var values in rows)
            {
                addSQLRecord(tableName, values);
            }
        }

        /// <summary>
        /// Takes "update table where ..." and sets the given values on the rows it names.
        /// </summary>
        protected void updateSqlRecordBySqlString(string sql, Dictionary<string, object> values)
        {
            // Group 1 is the table name and group 2 is everything after it; Singleline lets that
            // part span lines. Example: "update site where id = 3" with the key name gives "update
            // site set name = @p0 where id = 3".
            Match match = Regex.Match(sql, @"^\s*update\s+(\S+)\s+(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (!match.Success)
            {
                throw new ArgumentException("Not an update statement: " + sql);
            }
            execute("update " + match.Groups[1].Value + " set " + assignments(values.Keys) + " " + match.Groups[2].Value, values.Values);
        }

        protected DataRow[] getAllRowsByTableName(string tableName)
        {
            return getRowsBySqlString("select * from " + tableName);
        }

        protected DataRow getRowByPK(string pkColumn, string tableName, int pkValue)
        {
            // FirstOrDefault gives null when no row has that key.
            return query("select * from " + tableName + " where " + pkColumn + " = @p0", new object[] { pkValue }).FirstOrDefault();
        }

        protected void updateRecordByPK(string pkColumn, string tableName, int pkValue, Dictionary<string, object> values)
        {
            // The key's parameter comes after the values: with two values the where clause uses
            // @p2, and pkValue is bound last.
            execute("update " + tableName + " set " + assignments(values.Keys) + " where " + pkColumn + " = @p" + values.Count,
                values.Values.Concat(new object[] { pkValue }));
        }

        protected DataRow[] getRowsByColNameAndParameters(string column, string tableName, string colParameters, string orderBy)
        {
            // orderBy is appended straight after the closing bracket, so it needs its own leading
            // space, or it can be empty.
            return getRowsBySqlString("select * from " + tableName + " where " + column + " in " + inList(colParameters) + orderBy);
        }

        protected int deleteRowsByColNameAndParameters(string column, string tableName, string colParameters)
        {
            // Gives the number of rows deleted.
            return executeSQL("delete from " + tableName + " where " + column + " in " + inList(colParameters));
        }

        protected DataRow[] getRowsByColumnName(string column, string tableName, object value)
        {
            return query("select * from " + tableName + " where " + column + " = @p0", new object[] { value });
        }

        protected void deleteAllRowsByTableName(string tableName)
        {
            executeSQL("delete from " + tableName);
        }
    }
}
