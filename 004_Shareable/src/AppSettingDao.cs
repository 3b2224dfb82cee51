/*
 * Provides data access for three tables (app settings, app versions and bans) on top of
 * AbstractDao. Each read builds a SQL string or hands a table, column and value list to an
 * inherited helper, then turns the resulting DataRows into AppSetting, AppVersion or Ban objects.
 * Each write turns an object into a column-name-to-value dictionary that is passed to the
 * inherited insert or update helpers. String values are put into statements only after their
 * apostrophes are doubled, and single-record lookups return null unless exactly one row comes
 * back. Ban writes and some AppVersion writes report failure as false instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Shareable.dao;
using Shareable.domain;

namespace Shareable
{

    /// <summary>
    /// One class serves all three tables; the three private convertToDictionary overloads are
    /// chosen by the static type of their argument (AppSetting, AppVersion or Ban).
    /// </summary>
    class AppSettingDao : AbstractDao
    {
        /// <summary>
        /// Most AppSetting queries use this name, but createTableAppSetting and searchAppSettings
        /// spell app_setting literally, and getAppSettingByKey takes its table from the caller, so
        /// changing this constant does not affect those three.
        /// </summary>
        private const string TABLE_NAME = "app_setting";
        /// <summary>
        /// Table behind every AppVersion method.
        /// </summary>
        private const string TABLE_NAME_APP_VERSION = "app_version";
        /// <summary>
        /// Table behind every Ban method.
        /// </summary>
        private const string TABLE_NAME_BAN = "app_ban";

        /// <summary>
        /// Passes the connection string and connection type straight to the inherited
        /// initConnection through initAppSettingDao.
        /// </summary>
        public AppSettingDao(string connectionString, string connectionType)
        {
            initAppSettingDao(connectionString, connectionType);
        }

        private void initAppSettingDao(string connectionString, string connectionType)
        {
            this.initConnection(connectionString, connectionType);
        }

        /// <summary>
        /// Doubles each apostrophe, the standard way to embed a quote inside a SQL string literal:
        /// O'Brien becomes O''Brien, which the statement then wraps as 'O''Brien'. A null value
        /// stays null.
        /// </summary>
        private static string escapeSqlValue(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Applies escapeSqlValue to every element and returns a new array. A null array gives
        /// null, and String.Join then throws ArgumentNullException in the callers.
        /// </summary>
        private static string[] escapeSqlValues(string[] values)
        {
            return values == null ? null : Array.ConvertAll<string, string>(values, escapeSqlValue);
        }

        /// <summary>
        /// Reads from the table named by dbName, which goes into the statement as given; only key
        /// is escaped and quoted.
        /// </summary>
        public AppSetting getAppSettingByKey(string dbName, string key)
        {
            string sqlString = "select * from " + dbName + " where key = '" + escapeSqlValue(key) + "'";
            AppSetting[] appSettings = this.getAppSettingsBySQLString(sqlString);
            // Zero matches and several matches both leave the result null, so callers cannot tell
            // "missing" from "ambiguous".
            bool isValid = appSettings.Length == 1;

            AppSetting appSetting = null;

            if (isValid)
            {
                appSetting = appSettings[0];
            }

            return appSetting;
        }

        /// <summary>
        /// The keys must match the app_setting column names because the inherited insert and update
        /// helpers receive them as columns; the id is included as well.
        /// </summary>
        private Dictionary<string, object> convertToDictionary(AppSetting appSetting)
        {
            Dictionary<string, object> colNameAndParameters = new Dictionary<string, object>();
            colNameAndParameters.Add("id", appSetting.getId());
            colNameAndParameters.Add("application_name", appSetting.getApplicationName());
            colNameAndParameters.Add("code", appSetting.getCode());
            colNameAndParameters.Add("value", appSetting.getValue());
            colNameAndParameters.Add("type", appSetting.getType());
            colNameAndParameters.Add("page", appSetting.getPage());
            colNameAndParameters.Add("control_name", appSetting.getControlName());
            colNameAndParameters.Add("property_name", appSetting.getPropertyName());

            return colNameAndParameters;
        }

        /// <summary>
        /// Reads the same eight columns by name. A missing column makes the DataRow indexer throw
        /// ArgumentException, and a DBNull id makes Convert.ToInt32 throw InvalidCastException,
        /// while DBNull text columns become empty strings.
        /// </summary>
        private AppSetting convertToAppSetting(DataRow row)
        {
            AppSetting appSetting = new AppSetting();
            appSetting.setId(Convert.ToInt32(row["id"]));
            appSetting.setApplicationName(Convert.ToString(row["application_name"]));
            appSetting.setCode(Convert.ToString(row["code"]));
            appSetting.setValue(Convert.ToString(row["value"]));
            appSetting.setType(Convert.ToString(row["type"]));
            appSetting.setPage(Convert.ToString(row["page"]));
            appSetting.setControlName(Convert.ToString(row["control_name"]));
            appSetting.setPropertyName(Convert.ToString(row["property_name"]));

            return appSetting;
        }

        public AppSetting[] getAllAppSettings()
        {
            string sqlString = "select * from " + TABLE_NAME;
            return getAppSettingsBySQLString(sqlString);
        }

        public AppSetting getAppSettingById(int id)
        {
            // The id is an int, so it is appended unquoted and needs no escaping.
            string sqlString = "select * from " + TABLE_NAME + " where id = " + id;
            return this.getAppSettingBySQLString(sqlString);
        }

        public AppSetting[] getAppSettingsByIds(int[] ids)
        {
            // The ids are converted to strings by Methods.convertToStringArray and joined with ",
            // " to form the IN list. An empty array leaves the list empty.
            string colParameters = String.Join(", ", Methods.convertToStringArray(ids));
            string sqlString = "select * from " + TABLE_NAME + " where id in ( " + colParameters + " )";
            return getAppSettingsBySQLString(sqlString);
        }

        /// <summary>
        /// Nothing is returned and no exception is caught here, unlike the Ban delete methods.
        /// </summary>
        public void deleteAppSettingsByIds(int[] ids)
        {
            string colParameters = String.Join(", ", Methods.convertToStringArray(ids));
            string sqlString = "delete from " + TABLE_NAME + " where id in ( " + colParameters + " )";
            executeSQL(sqlString);
        }

        public AppSetting[] getAppSettingsByApplicationNames(string[] applicationNames)
        {
            // Joining with "', '" and wrapping the result in quotes builds a quoted IN list: {"a",
            // "b"} gives "a', 'b", and the statement gets ( 'a', 'b' ). An empty array gives ( ''
            // ), which matches only empty names.
            string colParameters = String.Join("', '", escapeSqlValues(applicationNames));
            string sqlString = "select * from " + TABLE_NAME + " where application_name in ( '" + colParameters + "' )";
            return getAppSettingsBySQLString(sqlString);
        }

        public void deleteAppSettingsByApplicationNames(string[] applicationNames)
        {
            // Same quoted IN list as the select above; every matching row is removed in a single
            // statement.
            string colParameters = String.Join("', '", escapeSqlValues(applicationNames));
            string sqlString = "delete from " + TABLE_NAME + " where application_name in ( '" + colParameters + "' )";
            executeSQL(sqlString);
        }

        public AppSetting[] getAppSettingsByCodes(string[] codes)
        {
            // Same quoting scheme as the application-name lookup, applied to the code column.
            string colParameters = String.Join("', '", escapeSqlValues(codes));
            string sqlString = "select * from " + TABLE_NAME + " where code in ( '" + colParameters + "' )";
            return getAppSettingsBySQLString(sqlString);
        }

        public void deleteAppSettingsByCodes(string[] codes)
        {
            string colParameters = String.Join("', '", escapeSqlValues(codes));
            string sqlString = "delete from " + TABLE_NAME + " where code in ( '" + colParameters + "' )";
            executeSQL(sqlString);
        }

        /// <summary>
        /// Shared by getAppSettingById. It runs the query through the list reader and keeps a
        /// result only when exactly one row matches.
        /// </summary>
        private AppSetting getAppSettingBySQLString(string sqlString)
        {
            AppSetting appSetting = null;
            AppSetting[] vals = this.getAppSettingsBySQLString(sqlString);
            bool isValid = vals.Length == 1;
            if (isValid)
            {
                appSetting = vals[0];
            }
            return appSetting;
        }

        /// <summary>
        /// Converts every returned row in order, so an empty result gives an empty array rather
        /// than null.
        /// </summary>
        private AppSetting[] getAppSettingsBySQLString(string sqlString)
        {
            DataRow[] rows = getRowsBySqlString(sqlString);
            List<AppSetting> appSettings = new List<AppSetting>();
            for (int i = 0; i < rows.Length; i++)
            {
                DataRow row = rows[i];
                appSettings.Add(convertToAppSetting(row));
            }
            return appSettings.ToArray();
        }

        /// <summary>
        /// The "if not exists" clause lets this run repeatedly without error. Every column is NOT
        /// NULL, so inserting a setting with any null field is rejected by the database.
        /// </summary>
        public void createTableAppSetting()
        {
            string sqlString = "create table if not exists app_setting ("
           + "  id integer PRIMARY KEY NOT NULL,"
           + "  application_name varchar(45) NOT NULL,"
           + "  code varchar(45) NOT NULL  ,"
           + "  value varchar(255) NOT NULL  ,"
           + "  type varchar(45) NOT NULL  ,"
           + "  page varchar(45) NOT NULL  ,"
           + "  control_name varchar(45) NOT NULL  ,"
           + "  property_name varchar(45) NOT NULL"
           + ")";
            executeSQL(sqlString);
        }

        /// <summary>
        /// The statement holds only the table and the id condition; the column values travel
        /// separately as the dictionary handed to the inherited updateSqlRecordBySqlString.
        /// </summary>
        public void updateAppSetting(AppSetting appSetting)
        {
            string sqlString = "update " + TABLE_NAME + " WHERE id = " + appSetting.getId();
            updateSqlRecordBySqlString(sqlString, convertToDictionary(appSetting));
        }

        public int addAppSetting(AppSetting appSetting)
        {
            // Returns whatever addSQLRecord returns for the inserted row.
            return this.addSQLRecord(TABLE_NAME, convertToDictionary(appSetting));
        }

        /// <summary>
        /// Builds one dictionary per setting, in input order, and passes them all to addSQLRecords
        /// in a single call.
        /// </summary>
        public int[] addAppSettings(AppSetting[] appSettings)
        {
            List<Dictionary<string, object>> rows = new List<Dictionary<string, object>>();

            for (int i = 0; i < appSettings.Length; i++)
            {
                AppSetting appSetting = appSettings[i];
                rows.Add(convertToDictionary(appSetting));
            }

            addSQLRecords(TABLE_NAME, rows.ToArray());
            return new int[0];
        }

        public AppSetting[] searchAppSettings(string keywords)
        {
            // Spaces become "% %", so "foo bar" becomes foo% %bar, and the final pattern %foo%
            // %bar% matches text containing foo, later a space, and later bar. A null keyword
            // makes Replace throw NullReferenceException.
            keywords = escapeSqlValue(keywords).Replace(" ", "% %");

            // Each 'keywords' placeholder is a SQL string literal joined to % wildcards with ||,
            // so every column, including the numeric id, is matched as text.
            string sqlString = "SELECT * FROM app_setting"
                                        + "  WHERE "
                                        + " id LIKE "
                                        + "  ('%'||'keywords'||'%')"
                                        + "  OR application_name LIKE "
                                        + "  ('%'||'keywords'||'%')"
                                        + "  OR code LIKE "
                                        + "  ('%'||'keywords'||'%')"
                                        + "  OR value LIKE "
                                        + "  ('%'||'keywords'||'%')"
                                        + "  OR type LIKE "
                                        + "  ('%'||'keywords'||'%')"
                                        + "  OR page LIKE "
                                        + "  ('%'||'keywords'||'%')"
                                        + "  OR control_name LIKE "
                                        + "  ('%'||'keywords'||'%')"
                                        + "  OR property_name LIKE "
                                        + "  ('%'||'keywords'||'%')";

            // String.Replace swaps every placeholder occurrence for the escaped term in a single
            // pass, so each of the eight LIKE tests uses the same pattern.
            sqlString = sqlString.Replace("keywords", keywords);
            return getAppSettingsBySQLString(sqlString);
        }
        /// <summary>
        /// Dictionary keys are the app_version column names used by the inherited insert and update
        /// helpers.
        /// </summary>
        private Dictionary<string, object> convertToDictionary(AppVersion appVersion)
        {
            Dictionary<string, object> colNameAndParameters = new Dictionary<string, object>();
            colNameAndParameters.Add("id", appVersion.getId());
            colNameAndParameters.Add("application_name", appVersion.getApplicationName());
            colNameAndParameters.Add("db_version_id", appVersion.getDbVersionId());
            colNameAndParameters.Add("name", appVersion.getName());
            colNameAndParameters.Add("md5", appVersion.getMd5());
            colNameAndParameters.Add("path_release", appVersion.getPathRelease());
            colNameAndParameters.Add("path_dev", appVersion.getPathDev());
            colNameAndParameters.Add("hidden", appVersion.getHidden());

            return colNameAndParameters;
        }

        /// <summary>
        /// Each column is read only if the result table has it, so a query returning a subset of
        /// columns still maps; absent fields keep whatever a new AppVersion holds. The values are
        /// converted with Methods.convertToType to int, string, float or Boolean.
        /// </summary>
        private AppVersion convertToAppVersion(DataRow row)
        {
            DataColumnCollection cols = row.Table.Columns;
            bool existsId = cols.Contains("id");
            bool existsApplicationName = cols.Contains("application_name");
            bool existsDbVersionId = cols.Contains("db_version_id");
            bool existsName = cols.Contains("name");
            bool existsMd5 = cols.Contains("md5");
            bool existsPathRelease = cols.Contains("path_release");
            bool existsPathDev = cols.Contains("path_dev");
            bool existsHidden = cols.Contains("hidden");

            AppVersion appVersion = new AppVersion();
            if (existsId)
            {
                appVersion.setId(Methods.convertToType<int>(row["id"]));
            }
            if (existsApplicationName)
            {
                appVersion.setApplicationName(Methods.convertToType<string>(row["application_name"]));
            }
            if (existsDbVersionId)
            {
                appVersion.setDbVersionId(Methods.convertToType<float>(row["db_version_id"]));
            }
            if (existsName)
            {
                appVersion.setName(Methods.convertToType<string>(row["name"]));
            }
            if (existsMd5)
            {
                appVersion.setMd5(Methods.convertToType<string>(row["md5"]));
            }
            if (existsPathRelease)
            {
                appVersion.setPathRelease(Methods.convertToType<string>(row["path_release"]));
            }
            if (existsPathDev)
            {
                appVersion.setPathDev(Methods.convertToType<string>(row["path_dev"]));
            }
            if (existsHidden)
            {
                appVersion.setHidden(Methods.convertToType<Boolean>(row["hidden"]));
            }

            return appVersion;
        }

        public AppVersion[] getAllAppVersions()
        {
            // Hands the table name to the inherited getAllRowsByTableName and maps every returned
            // row.
            return toAppVersions(getAllRowsByTableName(TABLE_NAME_APP_VERSION));
        }

        public AppVersion getAppVersionById(int id)
        {
            // Maps whatever row getRowByPK returns for this id; no null check is done here.
            return convertToAppVersion(getRowByPK("id", TABLE_NAME_APP_VERSION, id));
        }

        /// <summary>
        /// Any exception thrown by the inherited update is swallowed and reported as false; true
        /// means the call did not throw.
        /// </summary>
        public Boolean updateAppVersion(AppVersion appVersion)
        {
            Boolean result = true;
            try
            {
                updateRecordByPK("id", TABLE_NAME_APP_VERSION, appVersion.getId(), convertToDictionary(appVersion));
            }
            catch
            {
                result = false;
            }
            return result;
        }

        public AppVersion[] getAppVersionsByIds(int[] ids)
        {
            // The joined id list is passed bare, without parentheses, together with an " order by
            // order_no asc" suffix for the inherited helper.
            string colParameters = String.Join(", ", Methods.convertToStringArray(ids));
            // This result is ordered by order_no, unlike the AppSetting and Ban id lookups, which
            // add no ordering.
            return toAppVersions(getRowsByColNameAndParameters("id", TABLE_NAME_APP_VERSION, colParameters, " order by order_no asc"));
        }

        /// <summary>
        /// Returns the count given back by deleteRowsByColNameAndParameters.
        /// </summary>
        public int deleteAppVersionsByIds(int[] ids)
        {
            string colParameters = String.Join(", ", Methods.convertToStringArray(ids));
            return deleteRowsByColNameAndParameters("id", TABLE_NAME_APP_VERSION, colParameters);
        }

        public AppVersion[] getAppVersionsByApplicationNames(string[] applicationNames)
        {
            // Unlike the id variant, this list is wrapped in parentheses and quotes before it is
            // passed on: {"x", "y"} becomes ( 'x', 'y' ).
            string colParameters = "( '" + String.Join("', '", escapeSqlValues(applicationNames)) + "' )";
            return toAppVersions(getRowsByColNameAndParameters("application_name", TABLE_NAME_APP_VERSION, colParameters, " order by order_no asc"));
        }

        public int deleteAppVersionsByApplicationNames(string[] applicationNames)
        {
            // Builds the same parenthesised, quoted list as the lookup above before deleting.
            string colParameters = "( '" + String.Join("', '", escapeSqlValues(applicationNames)) + "' )";
            return deleteRowsByColNameAndParameters("application_name", TABLE_NAME_APP_VERSION, colParameters);
        }

        public AppVersion[] getAppVersionsByHidden(Boolean hidden)
        {
            // The Boolean is passed as a typed value to getRowsByColumnName instead of being put
            // into SQL text.
            return toAppVersions(getRowsByColumnName("hidden", TABLE_NAME_APP_VERSION, hidden));
        }

        /// <summary>
        /// Single-row counterpart of toAppVersions(string): it returns null unless exactly one row
        /// matches.
        /// </summary>
        private AppVersion toAppVersion(string sqlString)
        {
            AppVersion appVersion = null;
            AppVersion[] vals = toAppVersions(sqlString);
            bool isValid = vals.Length == 1;
            if (isValid)
            {
                appVersion = vals[0];
            }
            return appVersion;
        }

        /// <summary>
        /// Keeps the row order and returns an empty array for no rows.
        /// </summary>
        private AppVersion[] toAppVersions(DataRow[] rows)
        {
            List<AppVersion> appVersions = new List<AppVersion>();
            for (int i = 0; i < rows.Length; i++)
            {
                DataRow row = rows[i];
                appVersions.Add(convertToAppVersion(row));
            }
            return appVersions.ToArray();
        }

        /// <summary>
        /// Runs raw SQL and reuses the DataRow overload for the mapping.
        /// </summary>
        private AppVersion[] toAppVersions(string sqlString)
        {
            return toAppVersions(getRowsBySqlString(sqlString));
        }

        /// <summary>
        /// Reports failure as false by catching any exception from the inherited delete.
        /// </summary>
        public Boolean deleteAllAppVersions()
        {

            try
            {
                deleteAllRowsByTableName(TABLE_NAME_APP_VERSION);
            }
            catch
            {
                return false;
            }
            return true;
        }

        public int addAppVersion(AppVersion appVersion)
        {
            // Returns the value from addSQLRecord.
            return this.addSQLRecord(TABLE_NAME_APP_VERSION, convertToDictionary(appVersion));
        }

        /// <summary>
        /// Inserts every version in a single addSQLRecords call, one dictionary per version in
        /// input order.
        /// </summary>
        public int[] addAppVersions(AppVersion[] appVersions)
        {
            List<Dictionary<string, object>> rows = new List<Dictionary<string, object>>();

            for (int i = 0; i < appVersions.Length; i++)
            {
                AppVersion appVersion = appVersions[i];
                rows.Add(convertToDictionary(appVersion));
            }

            addSQLRecords(TABLE_NAME_APP_VERSION, rows.ToArray());
            return new int[0];
        }

        public AppVersion[] searchAppVersions(string keywords)
        {
            // Uses the same escaping and space-to-"% %" rewrite as searchAppSettings; a null
            // keyword throws here too.
            keywords = escapeSqlValue(keywords).Replace(" ", "% %");

            // The float db_version_id and Boolean hidden columns are matched with LIKE as well, so
            // they are compared as text.
            string sqlString = "SELECT * FROM " + TABLE_NAME_APP_VERSION
                                          + "  WHERE "
                                          + " id LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR application_name LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR db_version_id LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR name LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR md5 LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR path_release LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR path_dev LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR hidden LIKE "
                                          + "  ('%'||'keywords'||'%')";

            // Fills all eight placeholders with the same pattern before running the query.
            sqlString = sqlString.Replace("keywords", keywords);
            return toAppVersions(sqlString);
        }
        /// <summary>
        /// Dictionary keys are the app_ban column names; expired_date is stored as returned by
        /// getExpiredDate.
        /// </summary>
        private Dictionary<string, object> convertToDictionary(Ban ban)
        {
            Dictionary<string, object> colNameAndParameters = new Dictionary<string, object>();
            colNameAndParameters.Add("id", ban.getId());
            colNameAndParameters.Add("username", ban.getUsername());
            colNameAndParameters.Add("ip_address", ban.getIpAddress());
            colNameAndParameters.Add("message", ban.getMessage());
            colNameAndParameters.Add("expired_date", ban.getExpiredDate());

            return colNameAndParameters;
        }

        /// <summary>
        /// The id and text columns are read with Convert, just as convertToAppSetting does, so
        /// every column must be present in the row.
        /// </summary>
        private Ban convertToBan(DataRow row)
        {
            Ban ban = new Ban();
            ban.setId(Convert.ToInt32(row["id"]));
            ban.setUsername(Convert.ToString(row["username"]));
            ban.setIpAddress(Convert.ToString(row["ip_address"]));
            ban.setMessage(Convert.ToString(row["message"]));
            // The stored number is treated as DateTime ticks (100-nanosecond units since
            // 0001-01-01), so 0 maps to DateTime.MinValue.
            ban.setExpiredDate(new DateTime(Methods.convertToLong(row["expired_date"])));

            return ban;
        }

        public Ban[] getAllBans()
        {
            string sqlString = "select * from " + TABLE_NAME_BAN;
            return getBansBySQLString(sqlString);
        }

        public Ban getBanById(int id)
        {
            string sqlString = "select * from " + TABLE_NAME_BAN + " where id = " + id;
            return this.getBanBySQLString(sqlString);
        }

        public Ban[] getBansByIds(int[] ids)
        {
            string colParameters = String.Join(", ", Methods.convertToStringArray(ids));
            string sqlString = "select * from " + TABLE_NAME_BAN + " where id in ( " + colParameters + " )";
            return getBansBySQLString(sqlString);
        }

        /// <summary>
        /// The try also covers building the list, so an exception from Methods.convertToStringArray
        /// or the delete itself gives false.
        /// </summary>
        public Boolean deleteBansByIds(int[] ids)
        {
            string colParameters, sqlString;
            try
            {
                colParameters = String.Join(", ", Methods.convertToStringArray(ids));
                sqlString = "delete from " + TABLE_NAME_BAN + " where id in ( " + colParameters + " )";
                executeSQL(sqlString);
            }
            catch
            {
                return false;
            }
            return true;
        }

        public Ban[] getBansByIpAddresss(string[] ipAddresss)
        {
            // Same quoted IN-list scheme as the AppSetting string lookups, applied to ip_address.
            string colParameters = String.Join("', '", escapeSqlValues(ipAddresss));
            string sqlString = "select * from " + TABLE_NAME_BAN + " where ip_address in ( '" + colParameters + "' )";
            return getBansBySQLString(sqlString);
        }

        /// <summary>
        /// A null array makes String.Join throw inside the try, so it returns false instead of
        /// throwing.
        /// </summary>
        public Boolean deleteBansByIpAddresss(string[] ipAddresss)
        {
            string colParameters, sqlString;
            try
            {
                colParameters = String.Join("', '", escapeSqlValues(ipAddresss));
                sqlString = "delete from " + TABLE_NAME_BAN + " where ip_address in ( '" + colParameters + "' )";
                executeSQL(sqlString);
            }
            catch
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The usernames are escaped and quoted into an IN list on the username column.
        /// </summary>
        public Ban[] getBansByUsernames(string[] usernames)
        {
            string colParameters = String.Join("', '", escapeSqlValues(usernames));
            string sqlString = "select * from " + TABLE_NAME_BAN + " where username in ( '" + colParameters + "' )";
            return getBansBySQLString(sqlString);
        }

        /// <summary>
        /// Any failure while building or running the delete gives false.
        /// </summary>
        public Boolean deleteBansByUsernames(string[] usernames)
        {
            string colParameters, sqlString;
            try
            {
                colParameters = String.Join("', '", escapeSqlValues(usernames));
                sqlString = "delete from " + TABLE_NAME_BAN + " where username in ( '" + colParameters + "' )";
                executeSQL(sqlString);
            }
            catch
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Used by getBanById; it gives null for zero or several matching rows.
        /// </summary>
        private Ban getBanBySQLString(string sqlString)
        {
            Ban ban = null;
            Ban[] vals = this.getBansBySQLString(sqlString);
            bool isValid = vals.Length == 1;
            if (isValid)
            {
                ban = vals[0];
            }
            return ban;
        }

        /// <summary>
        /// Maps each row with convertToBan, so a row with an unparseable expired_date makes the
        /// whole call throw.
        /// </summary>
        private Ban[] getBansBySQLString(string sqlString)
        {
            DataRow[] rows = getRowsBySqlString(sqlString);
            List<Ban> bans = new List<Ban>();
            for (int i = 0; i < rows.Length; i++)
            {
                DataRow row = rows[i];
                bans.Add(convertToBan(row));
            }
            return bans.ToArray();
        }

        /// <summary>
        /// Deletes every row of app_ban; any exception is turned into false.
        /// </summary>
        public Boolean deleteAllBans()
        {
            string sqlString;
            try
            {
                sqlString = "delete from " + TABLE_NAME_BAN;
                executeSQL(sqlString);
            }
            catch
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// As with updateAppSetting, the statement carries only the table and the id condition, and
        /// the values go to updateSqlRecordBySqlString as a dictionary.
        /// </summary>
        public Boolean updateBan(Ban ban)
        {
            string sqlString;
            Boolean result = true;
            try
            {
                sqlString = "update " + TABLE_NAME_BAN + " where id = " + ban.getId().ToString();
                updateSqlRecordBySqlString(sqlString, convertToDictionary(ban));
            }
            catch
            {
                result = false;
            }
            return result;
        }

        public int addBan(Ban ban)
        {
            return this.addSQLRecord(TABLE_NAME_BAN, convertToDictionary(ban));
        }

        /// <summary>
        /// One dictionary per ban is passed, in input order, to a single addSQLRecords call.
        /// </summary>
        public int[] addBans(Ban[] bans)
        {
            List<Dictionary<string, object>> rows = new List<Dictionary<string, object>>();

            for (int i = 0; i < bans.Length; i++)
            {
                Ban ban = bans[i];
                rows.Add(convertToDictionary(ban));
            }

            addSQLRecords(TABLE_NAME_BAN, rows.ToArray());
            return new int[0];
        }

        public Ban[] searchBans(string keywords)
        {
            // A null keyword makes Replace throw before any query runs.
            keywords = escapeSqlValue(keywords).Replace(" ", "% %");

            // The five columns, including id and expired_date, are each compared with LIKE against
            // the same wrapped pattern.
            string sqlString = "SELECT * FROM " + TABLE_NAME_BAN
                                          + "  WHERE "
                                          + " id LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR username LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR ip_address LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR message LIKE "
                                          + "  ('%'||'keywords'||'%')"
                                          + "  OR expired_date LIKE "
                                          + "  ('%'||'keywords'||'%')";

            sqlString = sqlString.Replace("keywords", keywords);
            return getBansBySQLString(sqlString);
        }
    }
}
