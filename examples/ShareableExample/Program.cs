/*
 * Builds a new SQLite file in the temp folder from Shareable.schema.sql, found beside the program.
 * It then uses SiteService to save a site, add two texts and print them back, and finally pages
 * five letters. The schema runs on its own connection, which is closed before SiteService is made.
 */
using System;
using System.IO;
using Mono.Data.Sqlite;
using Shareable.domain;
using Shareable.service;

// Part 004 example: an SQLite site database with texts, read back, and a paged list.
class Program
{
    static void Main()
    {
        string file = Path.Combine(Path.GetTempPath(), "shareable-example.db");
        // File.Delete does nothing when the file is missing, so each run starts from an empty
        // database.
        File.Delete(file);
        string connectionString = "Data Source=" + file;
        using (var connection = new SqliteConnection(connectionString))
        {
            connection.Open();
            new SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Shareable.schema.sql")), connection).ExecuteNonQuery();
        }

        var service = new SiteService(connectionString, "sqlite");
        var site = new Site();
        site.setName("example");
        // The returned id is the key the texts below are added under and read back by.
        int siteId = service.saveSite(site, true);
        service.addSiteItem(siteId, "greeting", "Hello from the site texts");
        service.addSiteItem(siteId, "footer", "Goodbye");
        foreach (var text in service.getMapBySiteId(siteId, true))
            Console.WriteLine("site " + siteId + ": " + text.Key + " = " + text.Value);

        var paging = new CMPaging<string>(new[] { "a", "b", "c", "d", "e" }, 2, 2);
        Console.WriteLine("page " + paging.getCurrentPage() + " of " + paging.getNumPages()
            + ": items " + paging.getNumStart() + " to " + paging.getNumEnd());
    }
}
