/*
 * Maps rows of the app_log table to Log objects and back, and builds SQL strings for reading and
 * deleting by id, application name, log type or keyword before passing them to the inherited
 * helpers. Every read goes through query, which turns each DataRow from getRowsBySqlString into a
 * Log with toLog, and queryOne builds on query for single lookups. Writes first turn a Log into a
 * column-to-value dictionary with toDictionary. The constructor passes its arguments to
 * initConnection, so an instance is connected before any method is called.
 */
using System.Collections.Generic;
using System;
using System.Data;
using System.Linq;
using Shareable;
using Shareable.dao;
using Shareable.domain;

namespace Shareable.sqlite
{
  internal class LogDaoSQLite : AbstractDao
  {
    private const string TableName = "app_log";
    
    /// <summary>
    /// Keys are app_log column names. The Log title goes into the "name" column, which is the same
    /// column toLog reads it back from.
    /// </summary>
    private Dictionary<string, object> toDictionary(Log log)
    {
      return new Dictionary<string, object>
      {
        {"id", log.getId()},
        {"application_name", log.getApplicationName()},
        {"name", log.getTitle()},
        {"description", log.getDescription()},
        {"log_type", log.getLogType()},
        {"user_agent", log.getUserAgent()},
        {"user_ip", log.getUserIp()},
        {"user_hostname", log.getUserHostname()},
        {"created_date", log.getCreatedDate()},
      };
    }

    /// <summary>
    /// Convert.ToString turns a DBNull text column into an empty string, but Convert.ToInt32 and
    /// Convert.ToDateTime throw on DBNull, so id and created_date must hold values.
    /// </summary>
    private Log toLog(DataRow row)
    {
      Log log = new Log();
      
      log.setId(Convert.ToInt32(row["id"]));
      
      log.setTitle(Convert.ToString(row["name"]));
      
      log.setApplicationName(Convert.ToString(row["application_name"]));
      
      log.setLogType(Convert.ToString(row["log_type"]));
      
      log.setDescription(Convert.ToString(row["description"]));

      log.setUserHostname(Convert.ToString(row["user_hostname"]));
      
      log.setUserIp(Convert.ToString(row["user_ip"]));
      
      log.setUserAgent(Convert.ToString(row["user_agent"]));
      
      log.setCreatedDate(Convert.ToDateTime(row["created_date"]));

      return log;
    }

    public Log[] getLogs()
    {
      var sqlString = "SELECT * FROM app_log";

      return query(sqlString);
    }

    public Log getLog(int id)
    {
      // Because id is an int, concatenating it can only add digits and an optional minus sign to
      // the statement.
      var sqlString = "SELECT * FROM app_log WHERE id = " + id;

      return queryOne(sqlString);
    }
    
    public Log[] getLogs(int[] ids)
    {
      var idString = String.Join(",", Methods.convertToStringArray(ids));
      
      var sqlString = "SELECT * FROM app_log WHERE id IN (" + idString + ")";

      return query(sqlString);
    }
    
    public void removeLogs(int[] ids)
    {
      var idString = String.Join(",", Methods.convertToStringArray(ids));
      
      var sqlString = "DELETE FROM app_log WHERE id IN (" + idString + ")";

      executeSQL(sqlString);
    }

    public Log[] getLogsByApplicationNames(string[] applicationNames)
    {
      // Each name is put in single quotes, and any quotes inside it are doubled, which is the SQL
      // escape for a string literal. A null name becomes ''. For example, ["O'Brien", null] yields
      // 'O''Brien',''.
      var appNameString = String.Join(",", applicationNames.Select(name => "'" + (name ?? "").Replace("'", "''") + "'"));
      
      var sqlString = "SELECT * FROM app_log WHERE application_name IN (" + appNameString + ")";
      
      return query(sqlString);
    }
    
    public void removeLogsByApplicationNames(string[] applicationNames)
    {
      // Uses the same quoting as getLogsByApplicationNames, so this deletes exactly the rows that
      // the lookup would return.
      var appNameString = String.Join(",", applicationNames.Select(name => "'" + (name ?? "").Replace("'", "''") + "'"));

      var sqlString =
        "DELETE FROM app_log WHERE application_name IN (" + appNameString + ")";
      
      executeSQL(sqlString);
    }
    
    public Log[] getLogsByLogTypes(string[] logTypes)
    {
      // Quotes each log type the same way as application names, and a null type becomes the empty
      // literal.
      var typeString = String.Join(",", logTypes.Select(type => "'" + (type ?? "").Replace("'", "''") + "'"));
      
      var sqlString = "SELECT * FROM app_log WHERE log_type IN (" + typeString + ")";
      
      return query(sqlString);
    }
    
    public void removeLogsByLogTypes(string[] logTypes)
    {
      var typeString = String.Join(",", logTypes.Select(type => "'" + (type ?? "").Replace("'", "''") + "'"));

      var sqlString =
        "DELETE FROM app_log WHERE log_type IN (" + typeString + ")";
      
      executeSQL(sqlString);
    }

    /// <summary>
    /// Returns null both when nothing matches and when more than one row matches. Only a single
    /// match yields a Log.
    /// </summary>
    private Log queryOne(string sqlString)
    {
      Log log = null;

      var results = query(sqlString);
      
      if (results.Length == 1)
      {
        log = results[0];
      } 
      
      return log;
    }

    /// <summary>
    /// Keeps the order in which getRowsBySqlString returns the rows.
    /// </summary>
    private Log[] query(string sqlString)
    {
      var rows = getRowsBySqlString(sqlString);

      var list = new List<Log>();

      foreach (var row in rows)
      {
        list.Add(toLog(row));
      }

      return list.ToArray();
    }

    public void removeAllLogs()
    {
      string sqlString = "DELETE FROM app_log";

      executeSQL(sqlString);
    }
    
    public void updateLog(Log log)
    {
      var sqlString = "UPDATE app_log WHERE id = " + log.getId();
      
      updateSqlRecordBySqlString(sqlString, this.toDictionary(log));
    }

    public int addLog(Log log)
    {
      return addSQLRecord(TableName, this.toDictionary(log));
    }

    /// <summary>
    /// Converts the logs in array order and hands all the dictionaries to addSQLRecords in one
    /// call.
    /// </summary>
    public int[] addLogs(Log[] logs)
    {
      var list = new List<Dictionary<string, object>>();
      
      foreach (var log in logs)
      {
        list.Add(this.toDictionary(log));
      }
      
      addSQLRecords(TableName, list.ToArray());
      
      return new int[0];
    }

    /// <summary>
    /// Every column is compared against the same '%...%' pattern, so a row matches if any column
    /// contains the keywords as a substring.
    /// </summary>
    public Log[] searchLogs(string keywords)
    {
      var sqlString =
        "SELECT * FROM app_log WHERE" +
        " `id` LIKE '%searchString%' OR" +
        " `name` LIKE '%searchString%' OR" +
        " `application_name` LIKE '%searchString%' OR" +
        " `log_type` LIKE '%searchString%' OR" +
        " `description` LIKE '%searchString%' OR" +
        " `user_hostname` LIKE '%searchString%' OR" +
        " `user_ip` LIKE '%searchString%' OR" +
        " `user_agent` LIKE '%searchString%' OR" +
        " `created_date` LIKE '%searchString%'";
      // The quotes are doubled before the placeholder is replaced, so each of the nine substituted
      // copies is already escaped. For example, it's becomes '%it''s%'.
      keywords = keywords.Replace("'", "''");
      sqlString = sqlString.Replace("searchString", keywords);

      return query(sqlString);
    }
    
    public LogDaoSQLite(string connectionString, string connectionType) {
      this.initConnection(connectionString, connectionType);
    }
  }
}
