/*
 * xUnit tests that run the site service, the ban and log data access classes against a new SQLite
 * database file per test, plus one check that an unsupported database type is refused. Each test
 * builds its database through createDatabase and passes only the connection string on, so the code
 * under test opens its own connections.
 */
using System;
using System.IO;
using Mono.Data.Sqlite;
using Shareable.domain;
using Shareable.service;
using Xunit;

namespace Shareable.Tests
{
    public class SiteServiceTests
    {
        private static SiteService createService()
        {
            return new SiteService(createDatabase(), "sqlite");
        }

        private static string createDatabase()
        {
            // A GUID file name in the temp folder keeps every test on its own empty database, so
            // rows never leak between tests.
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".db");
            string connectionString = "Data Source=" + file;
            using (var connection = new SqliteConnection(connectionString))
            {
                connection.Open();
                // The schema script is read from the test output directory, so it must be copied
                // there at build time.
                new SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Shareable.schema.sql")), connection).ExecuteNonQuery();
            }
            return connectionString;
        }

        [Fact]
        public void SitesAndTextsAreStoredReadCopiedAndDeleted()
        {
            var service = createService();
            var site = new Site();
            site.setName("main");
            int first = service.saveSite(site, true);
            int second = service.saveSite(new Site(), true);
            Assert.NotEqual(first, second);

            service.addSiteItem(first, "title", "Welcome");
            var footer = service.addSiteItem(first, "footer", "Bye");
            service.addSiteItem(second, "title", "Old");
            Assert.Equal("Welcome", service.getTextBySiteIdAndKey(first, "title"));
            // Only first's title and footer count; the title stored under second stays out of
            // first's map.
            Assert.Equal(2, service.getMapBySiteId(first, false).Count);

            footer.setText("See you");
            service.saveSiteItem(footer, false);
            Assert.Equal("See you", service.getSiteItem(footer.getId()).getText());

            // Copying without overwrite is expected to keep second's existing "Old" title and add
            // only the missing footer.
            service.copySiteItems(first, second, false);
            service.reloadSiteId(second);
            Assert.Equal("Old", service.getTextBySiteIdAndKey(second, "title"));
            Assert.Equal("See you", service.getTextBySiteIdAndKey(second, "footer"));
            // With overwrite set, the copy should return true and replace second's title with
            // "Welcome".
            Assert.True(service.copySiteItems(first, second, true));
            Assert.Equal("Welcome", service.getSiteItemBySiteIdAndKey(second, "title").getText());

            site.setId(first);
            site.setName("renamed");
            service.saveSite(site, false);
            Assert.Equal("renamed", service.getSite(first).getName());

            service.deleteSiteItemBySiteIdAndKey(second, "title");
            // Only the footer copied from first remains after the title is deleted.
            Assert.Single(service.getSiteItemsBySiteId(second));
            service.deleteSite(second);
            Assert.Single(service.getAllSites());
            service.deleteAllSites();
            Assert.Empty(service.getSites(new[] { first }));
        }

        [Fact]
        public void AStoredBanIsUpdated()
        {
            var dao = new AppSettingDao(createDatabase(), "sqlite");
            var ban = new Ban();
            ban.setUsername("mira");
            ban.setMessage("spam");
            ban.setExpiredDate(DateTime.Today);
            // The id returned by addBan is stored on the object so updateBan targets that row.
            ban.setId(dao.addBan(ban));
            ban.setMessage("flood");
            Assert.True(dao.updateBan(ban));
            Assert.Equal("flood", dao.getBanById(ban.getId()).getMessage());
        }

        [Fact]
        public void LogsAreStoredAndRead()
        {
            var logs = new Shareable.sqlite.LogDaoSQLite(createDatabase(), "sqlite");
            var log = new Log();
            log.setTitle("started");
            log.setCreatedDate(DateTime.Today);
            int id = logs.addLog(log);
            Assert.Equal("started", logs.getLog(id).getTitle());
        }

        [Fact]
        public void AnUnservedDatabaseTypeIsRefused()
        {
            Assert.Throws<NotSupportedException>(() => new SiteService("Data Source=x.db", "mysql"));
        }
    }
}
