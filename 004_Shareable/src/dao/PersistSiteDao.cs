/*
 * Stores and loads site items and sites in two database tables, using SQL helpers inherited from
 * AbstractDao. Each entity is turned into a dictionary of backtick-quoted column names and values
 * for inserts and updates. Rows that come back are mapped field by field into new SiteItem or Site
 * objects through the Visual Basic Conversions routines. The constructor must open the connection
 * before any read or write, and every query goes through the inherited helpers.
 */
using System;
using Shareable.domain;
using System.Collections.Generic;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;


namespace Shareable.dao
{
    /// <summary>
    /// Site items belong to a site through their siteId column, but the two tables are handled by
    /// separate methods and no method here joins them or deletes in cascade.
    /// </summary>
    class PersistSiteDao : AbstractDao
    {
        private const String tableNameSafe = "tblsiteitem";

        private const String siteTableNameSafe = "tblsite";

        /// <summary>
        /// Hands both strings to initConnection, so the connection type chosen here applies to
        /// every later query on this instance.
        /// </summary>
        public PersistSiteDao(String connectionString, String connectionType)
        {

            initConnection(connectionString, connectionType);
        }

        /// <summary>
        /// Column names are wrapped in backticks so that names such as key and text can be used as
        /// identifiers. The id is included too, so inserts and updates write the entity's own id
        /// value.
        /// </summary>
        Dictionary<String, object> valuesForSqlInsertSiteItem(SiteItem siteItem)
        {
            var values = new Dictionary<String, object>();
            values.Add("`" + "id" + "`", siteItem.getId());
            values.Add("`" + "siteId" + "`", siteItem.getSiteId());
            values.Add("`" + "key" + "`", siteItem.getKey());
            values.Add("`" + "text" + "`", siteItem.getText());
            values.Add("`" + "dateCreation" + "`", siteItem.getDateCreation());
            values.Add("`" + "dateModification" + "`", siteItem.getDateModification());
            return values;

        }

        /// <summary>
        /// Reads columns by name, so the result set must contain id, siteId, key, text,
        /// dateCreation and dateModification.
        /// </summary>
        SiteItem dataRowToSiteItem(DataRow row)
        {
            var siteItem = new SiteItem();
            siteItem.setId(Conversions.ToInteger(row["id"]));
            siteItem.setSiteId(Conversions.ToInteger(row["siteId"]));
            siteItem.setKey(Conversions.ToString(row["key"]));
            siteItem.setText(Conversions.ToString(row["text"]));
            siteItem.setDateCreation(Conversions.ToDate(row["dateCreation"]));
            siteItem.setDateModification(Conversions.ToDate(row["dateModification"]));
            return siteItem;

        }
        /// <summary>
        /// Reads every row of the site item table, with no filter or ordering.
        /// </summary>
        public SiteItem[] readSiteItems()
        {
            String sqlString = "select * from " + tableNameSafe;
            return readSiteItems(sqlString);
        }




        /// <summary>
        /// Shared by all site item reads. The optional values are passed on with the query, and
        /// rows are mapped in the order they are returned.
        /// </summary>
        private SiteItem[] readSiteItems(string sqlString, params object[] values)
        {

            DataRow[] rows = getRowsBySqlString(sqlString, values);
            List<SiteItem> siteItems = new List<SiteItem>() { };
            int index = 0;
            DataRow row;

            while (index < rows.Length)
            {
                row = rows[index];
                siteItems.Add(dataRowToSiteItem(row));
                index += 1;

            }
            return siteItems.ToArray();
        }


        public void deleteSiteItem(int siteId, string key)
        {
            String query = "delete  from `tblsiteitem`" + " where " + "`siteId`" + " = @p0 and " + "`key`" + " = @p1";
            executeSQL(query, siteId, key);

        }

        /// <summary>
        /// Uses the same placeholder binding as the matching delete.
        /// </summary>
        public SiteItem readSiteItem(int siteId, string key)
        {
            String sqlString = "select * from " + tableNameSafe + " where " + "`siteId`" + " = @p0 and " + "`key`" + " = @p1";
            SiteItem[] siteItems = readSiteItems(sqlString, siteId, key);
            SiteItem siteItem = null;
            // Returns null when no row matches and also when more than one does, so a duplicate
            // siteId and key pair reads as not found.
            bool found = siteItems.Length == 1;
            if (found)
            {
                siteItem = siteItems[0];
            }
            return siteItem;
        }
        /// <summary>
        /// The integer id is written straight into the SQL text, and the null-unless-exactly-one
        /// rule applies here as well.
        /// </summary>
        public SiteItem readSiteItem(int siteItemId)
        {
            String sqlString = "select * from " + tableNameSafe + " where " + "`id`" + " =" + siteItemId.ToString();
            SiteItem[] siteItems = readSiteItems(sqlString);
            SiteItem siteItem = null;
            bool found = siteItems.Length == 1;
            if (found)
            {
                siteItem = siteItems[0];
            }
            return siteItem;
        }

        /// <summary>
        /// Builds one IN list from all ids. If the ids convert to "3" and "7", the query ends in
        /// "where id in (3,7)".
        /// </summary>
        public SiteItem[] readSiteItems(int[] siteItemIds)
        {
            String ids = String.Join(",", Methods.convertToStringArray(siteItemIds));
            String sqlString = "select * from " + tableNameSafe + " where " + "id" + " in (" +ids+ ")";
            return readSiteItems(sqlString);
        }

        /// <summary>
        /// Same IN-list pattern as the id lookup, but it matches on siteId, so it returns all items
        /// of the given sites.
        /// </summary>
        public SiteItem[] readSiteItemsBySiteIds(int[] siteIds)
        {
            String ids = String.Join(",", Methods.convertToStringArray(siteIds));
            String sqlString = "select * from " + tableNameSafe + " where " + "siteId" + " in (" +ids+ ")";
            return readSiteItems(sqlString);

        }

          public void deleteSiteItem(int  siteItemId)
        {
           String query ="delete  from `tblsiteitem`" +" where " + "`id`" + " =" + siteItemId.ToString();
                executeSQL(query);

        }

          /// <summary>
          /// Deletes every row whose id is in the list, in a single statement.
          /// </summary>
          public void deleteSiteItems(int[]  siteItemIds)
        {
            string ids = String.Join(",", Methods.convertToStringArray(siteItemIds));
            string sqlString = "delete  from " + tableNameSafe + " where " + "id" + " in (" +ids+ ")";
            executeSQL(sqlString);
        }

        /// <summary>
        /// Has no where clause, so it empties the whole site item table.
        /// </summary>
        public void deleteSiteItems()
        {
           String query ="delete  from `tblsiteitem`";
                executeSQL(query);

        }

        /// <summary>
        /// The where clause is built here, and the columns to set come from the same dictionary
        /// used for inserts, which also includes id.
        /// </summary>
        public void updateSiteItem(SiteItem siteItem)
        {
            String  sqlString = "update " + tableNameSafe + " where " + "`id`" + " =" + siteItem.getId().ToString();
            updateSqlRecordBySqlString(sqlString, valuesForSqlInsertSiteItem(siteItem));
        }

        /// <summary>
        /// Returns whatever integer addSQLRecord gives back for the inserted row.
        /// </summary>
        public int addSiteItem(SiteItem siteItem)
        {
            return addSQLRecord(tableNameSafe, valuesForSqlInsertSiteItem(siteItem));
        }

        /// <summary>
        /// Builds one value dictionary per item in input order and inserts them all in one
        /// addSQLRecords call. The array it returns is always empty.
        /// </summary>
        public int[] addSiteItems(SiteItem[] siteItems)
        {
            List<Dictionary<String, object>> values = new List<Dictionary<String, object>>() { };
            for (int i = 0; i < siteItems.Length; i++)
            {
                SiteItem siteItem = siteItems[i];
                values.Add(valuesForSqlInsertSiteItem(siteItem));
            }
            addSQLRecords(tableNameSafe, values.ToArray());
            return new int[0];

        }
        /// <summary>
        /// Same backtick quoting as the site item mapping, with only id, name and the two dates.
        /// </summary>
        Dictionary<String, object> valuesForSqlInsertSite(Site site)
        {
            var values = new Dictionary<String, object>();
            values.Add("`" + "id" + "`", site.getId());
            values.Add("`" + "name" + "`", site.getName());
            values.Add("`" + "dateCreation" + "`", site.getDateCreation());
            values.Add("`" + "dateModification" + "`", site.getDateModification());
            return values;

        }

        /// <summary>
        /// Expects id, name, dateCreation and dateModification columns in the row.
        /// </summary>
        Site dataRowToSite(DataRow row)
        {
            var site = new Site();
            site.setId(Conversions.ToInteger(row["id"]));
            site.setName(Conversions.ToString(row["name"]));
            site.setDateCreation(Conversions.ToDate(row["dateCreation"]));
            site.setDateModification(Conversions.ToDate(row["dateModification"]));
            return site;

        }
        public Site[] readSites()
        {
            String sqlString = "select * from " + siteTableNameSafe;
            return readSites(sqlString);
        }




        /// <summary>
        /// Unlike the site item version, it takes no parameter values, so every site query is built
        /// entirely as text.
        /// </summary>
        private Site[] readSites(string sqlString)
        {

            DataRow[] rows = getRowsBySqlString(sqlString);
            List<Site> sites = new List<Site>() { };
            int index = 0;
            DataRow row;

            while (index < rows.Length)
            {
                row = rows[index];
                sites.Add(dataRowToSite(row));
                index += 1;

            }
            return sites.ToArray();
        }


        /// <summary>
        /// Returns null unless exactly one site row has that id.
        /// </summary>
        public Site readSite(int siteId)
        {
            String sqlString = "select * from " + siteTableNameSafe + " where " + "`id`" + " =" + siteId.ToString();
            Site[] sites = readSites(sqlString);
            Site site = null;
            bool found = sites.Length == 1;
            if (found)
            {
                site = sites[0];
            }
            return site;
        }

        /// <summary>
        /// Site version of the IN-list lookup.
        /// </summary>
        public Site[] readSites(int[] siteIds)
        {
            String ids = String.Join(",", Methods.convertToStringArray(siteIds));
            String sqlString = "select * from " + siteTableNameSafe + " where " + "id" + " in (" +ids+ ")";
            return readSites(sqlString);

        }

          /// <summary>
          /// Removes only the site row. Items in the site item table that point to it are left in
          /// place.
          /// </summary>
          public void deleteSite(int  siteId)
        {
           String query ="delete  from `tblsite`" +" where " + "`id`" + " =" + siteId.ToString();
                executeSQL(query);

        }

          public void deleteSites(int[]  siteIds)
        {
            string ids = String.Join(",", Methods.convertToStringArray(siteIds));
            string sqlString = "delete  from " + siteTableNameSafe + " where " + "id" + " in (" +ids+ ")";
            executeSQL(sqlString);
        }

        /// <summary>
        /// Has no where clause, so it empties the whole site table.
        /// </summary>
        public void deleteSites()
        {
           String query ="delete  from `tblsite`";
                executeSQL(query);

        }

        /// <summary>
        /// Builds the where clause here and lets updateSqlRecordBySqlString apply the site's column
        /// values.
        /// </summary>
        public void updateSite(Site site)
        {
            String  sqlString = "update " + siteTableNameSafe + " where " + "`id`" + " =" + site.getId().ToString();
            updateSqlRecordBySqlString(sqlString, valuesForSqlInsertSite(site));
        }

        /// <summary>
        /// Returns the integer that addSQLRecord produces for the new site.
        /// </summary>
        public int addSite(Site site)
        {
            return addSQLRecord(siteTableNameSafe, valuesForSqlInsertSite(site));
        }

        /// <summary>
        /// Inserts all sites in one call. Like addSiteItems, it returns an empty array whatever the
        /// input.
        /// </summary>
        public int[] addSites(Site[] sites)
        {
            List<Dictionary<String, object>> values = new List<Dictionary<String, object>>() { };
            for (int i = 0; i < sites.Length; i++)
            {
                Site site = sites[i];
                values.Add(valuesForSqlInsertSite(site));
            }
            addSQLRecords(siteTableNameSafe, values.ToArray());
            return new int[0];

        }
    }


}
