using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using App.Storage;
using Mono.Data.Sqlite;
using Shareable;
using Shareable.domain;
using Shareable.services.ws;
using Shareable.sqlite;
using Shareable.utils;

namespace Renvevik.Domain
{
    /// <summary>
    /// The application's stored data, reached through DialogService.GetDataContext(): a SQLite database in its data folder
    /// holds the log (app_log), the registration entered and the licence service's answer to it (app_setting rows of type
    /// "registration") and the versions that have run (app_version). The services are at DialogService.SiteUrl.
    /// </summary>
    public class AppDataContext
    {
        private const string RegistrationType = "registration";
        private const string SettingType = "setting";
        private const string DbNameCode = "dbName";
        private static readonly string[] RegistrationFields = { "orderId", "serialKey" };

        private string dbName;

        /// <summary>
        /// The application whose data this is: the one set for this run, else the one stored, else the running one.
        /// </summary>
        private string DbName
        {
            get { return this.dbName ?? this.Read(DialogService.GetAppDbName(), SettingType, DbNameCode) ?? DialogService.GetAppDbName(); }
        }

        public string GetDataFolder()
        {
            return Utilities.GetPubFolder(this.DbName);
        }

        public void WriteLog(string message)
        {
            Log log = new Log();
            log.setApplicationName(this.DbName);
            log.setTitle(message.Split('\n')[0].Trim());
            log.setDescription(message);
            log.setLogType(Methods.getEnumDescription(LogErrorType.ERROR));
            log.setUserHostname(Environment.MachineName);
            log.setCreatedDate(DateTime.Now);
            new LogDaoSQLite(Connect(this.DbName), "sqlite").addLog(log);
        }

        public void LoadRegistration(ref string[] regInfo)
        {
            if (this.HasStoredKey())
            {
                regInfo = RegistrationFields.Select(field => this.Read(this.DbName, RegistrationType, field) ?? "").ToArray();
            }
        }

        public string GetRegistrationKey()
        {
            return this.Read(this.DbName, RegistrationType, "serialKey") ?? "";
        }

        public bool HasStoredKey()
        {
            return this.GetRegistrationKey() != "";
        }

        /// <summary>
        /// The registration entered and the licence service's last answer to it, or null when none is stored.
        /// </summary>
        public AppReg GetAppReg()
        {
            AppSetting[] stored = Stored(this.DbName, RegistrationType);
            if (stored.Length == 0)
            {
                return null;
            }
            Func<string, string> field = code => stored.Where(s => s.code == code).Select(s => s.value).FirstOrDefault() ?? "";
            AppReg appReg = new AppReg();
            appReg.orderId = field("orderId");
            appReg.serialKey = field("serialKey");
            appReg.code = field("code");
            appReg.message = field("message");
            DateTime checkDate;
            if (DateTime.TryParse(field("lastCheckDate"), out checkDate))
            {
                appReg.lastCheckDate = checkDate;
            }
            return appReg;
        }

        /// <summary>
        /// Stores the registration fields entered for the application.
        /// </summary>
        internal void SaveRegistration(string applicationDBName, Dictionary<string, string> fields)
        {
            foreach (KeyValuePair<string, string> field in fields)
            {
                Write(applicationDBName, RegistrationType, field.Key, field.Value);
            }
        }

        /// <summary>
        /// Gives the stored registration and whether the licence service accepts it; its answer is stored.
        /// </summary>
        public bool TryLoadRegInfo(out string[] regInfo)
        {
            regInfo = new string[0];
            this.LoadRegistration(ref regInfo);
            if (regInfo.Length == 0)
            {
                return false;
            }
            string message = "";
            bool accepted = false;
            try
            {
                accepted = HttpServiceUtility.RequestResult_ProtectedServices<bool>(false, ref message, "", 30, "license", "checkRegistration", new object[] { this.DbName, regInfo[0], regInfo[1] });
            }
            catch (Exception ex)
            {
                message = ex.Message;
            }
            Write(this.DbName, RegistrationType, "code", Methods.getEnumDescription(accepted ? WSStatusCode.OK : WSStatusCode.ERROR));
            Write(this.DbName, RegistrationType, "message", message);
            Write(this.DbName, RegistrationType, "lastCheckDate", DateTime.Now.ToString("o"));
            return accepted;
        }

        public void RefreshRegistrationView()
        {
            string[] regInfo;
            this.TryLoadRegInfo(out regInfo);
        }

        public void ResetRegistration()
        {
            int[] ids = Stored(this.DbName, RegistrationType).Select(s => s.id).ToArray();
            if (ids.Length > 0)
            {
                Settings(this.DbName).deleteAppSettingsByIds(ids);
            }
        }

        /// <summary>
        /// Tells whether the running version is the one that ran last; if not, it is recorded as the last one.
        /// </summary>
        public void CheckSameVersion(out bool sameVersion)
        {
            AppSettingDao dao = Settings(this.DbName);
            AppVersion last = dao.getAppVersionsByApplicationNames(new[] { this.DbName }).OrderBy(v => v.id).LastOrDefault();
            sameVersion = last != null && last.name == Application.ProductVersion;
            if (!sameVersion)
            {
                AppVersion current = new AppVersion();
                current.applicationName = this.DbName;
                current.name = Application.ProductVersion;
                current.pathRelease = Application.ExecutablePath;
                dao.addAppVersion(current);
            }
        }

        /// <summary>
        /// Asks the version service for the application's newest version; true when it is newer than the running one.
        /// </summary>
        public bool CheckForNewVersion(string applicationName, string applicationDBName, out string newVersion)
        {
            string message = "";
            newVersion = "";
            try
            {
                newVersion = HttpServiceUtility.RequestResult_ProtectedServices<string>("", ref message, "", 30, "version", "getLatestVersion", new object[] { applicationName, applicationDBName });
            }
            catch (WebException ex)
            {
                message = ex.Message;
            }
            if (message != "")
            {
                this.WriteLog(message);
            }
            Version latest, running;
            return Version.TryParse(newVersion, out latest) && Version.TryParse(Application.ProductVersion, out running) && latest > running;
        }

        /// <summary>
        /// The text at url (relative to DialogService.SiteUrl), or "" when the server gives none; the error is logged.
        /// </summary>
        public string FetchFromServer(string url)
        {
            using (WebClient client = new WebClient())
            {
                try
                {
                    return client.DownloadString(new Uri(new Uri(DialogService.SiteUrl), url));
                }
                catch (WebException ex)
                {
                    this.WriteLog(ex.Message);
                    return "";
                }
            }
        }

        public void OpenRegistrationPage()
        {
            Helper.OpenUrl(new Uri(new Uri(DialogService.SiteUrl), "register/" + this.DbName).ToString());
        }

        /// <summary>
        /// Works on that application's data for this run.
        /// </summary>
        public void SetDbName(string applicationDBName)
        {
            this.dbName = applicationDBName;
        }

        /// <summary>
        /// Works on that application's data from now on, in later runs too.
        /// </summary>
        public void SetStoredDbName(string applicationDBName)
        {
            Write(DialogService.GetAppDbName(), SettingType, DbNameCode, applicationDBName);
            this.dbName = applicationDBName;
        }

        /// <summary>
        /// Forgets that application as the one set or stored: the running application's data is used again.
        /// </summary>
        public void ClearDbName(string applicationDBName)
        {
            if (this.dbName == applicationDBName)
            {
                this.dbName = null;
            }
            if (this.Read(DialogService.GetAppDbName(), SettingType, DbNameCode) == applicationDBName)
            {
                Write(DialogService.GetAppDbName(), SettingType, DbNameCode, null);
            }
        }

        private string Read(string applicationDBName, string type, string code)
        {
            return Stored(applicationDBName, type).Where(s => s.code == code).Select(s => s.value).FirstOrDefault();
        }

        /// <summary>
        /// Replaces the stored value of the code (removes it when value is null).
        /// </summary>
        private static void Write(string applicationDBName, string type, string code, string value)
        {
            AppSettingDao dao = Settings(applicationDBName);
            int[] ids = Stored(applicationDBName, type).Where(s => s.code == code).Select(s => s.id).ToArray();
            if (ids.Length > 0)
            {
                dao.deleteAppSettingsByIds(ids);
            }
            if (value != null)
            {
                dao.addAppSetting(new AppSetting { applicationName = applicationDBName, code = code, value = value, type = type, page = "", controlName = "", propertyName = "" });
            }
        }

        private static AppSetting[] Stored(string applicationDBName, string type)
        {
            return Settings(applicationDBName).getAppSettingsByApplicationNames(new[] { applicationDBName }).Where(s => s.type == type).ToArray();
        }

        private static AppSettingDao Settings(string applicationDBName)
        {
            return new AppSettingDao(Connect(applicationDBName), "sqlite");
        }

        /// <summary>
        /// The connection string of the application's database, made with part 004's tables when it is new.
        /// </summary>
        private static string Connect(string applicationDBName)
        {
            string file = Utilities.GetPubFolder(applicationDBName) + "data.db";
            string connectionString = "Data Source=" + file;
            if (!File.Exists(file))
            {
                string schema = Path.Combine(Path.GetDirectoryName(new Uri(typeof(AppSetting).Assembly.CodeBase).LocalPath), "Shareable.schema.sql");
                using (SqliteConnection connection = new SqliteConnection(connectionString))
                using (SqliteCommand command = new SqliteCommand(File.ReadAllText(schema), connection))
                {
                    connection.Open();
                    command.ExecuteNonQuery();
                }
                new AppSettingDao(connectionString, "sqlite").createTableAppSetting();
            }
            return connectionString;
        }
    }
}
