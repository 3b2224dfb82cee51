using System;
using System.IO;
using App.Storage;
using Shareable.domain;
using Shareable.utils;

namespace Renvevik.Domain
{
    /// <summary>
    /// The application's stored data (log, registration, versions), reached through DialogService.GetDataContext().
    /// </summary>
    public class AppDataContext
    {
        public string GetDataFolder()
        {
            return Utilities.GetPubFolder(DialogService.GetAppDbName());
        }

        public void WriteLog(string message)
        {
            File.AppendAllText(this.GetDataFolder() + "log.txt", DateTime.Now.ToString("s") + " " + message + Environment.NewLine);
        }

        public void LoadRegistration(ref string[] regInfo) { throw new NotImplementedException(); }

        public string GetRegistrationKey() { throw new NotImplementedException(); }

        public AppReg GetAppReg() { throw new NotImplementedException(); }

        public void ResetRegistration() { throw new NotImplementedException(); }

        public void CheckSameVersion(out bool sameVersion) { throw new NotImplementedException(); }

        public void SetDbName(string applicationDBName) { throw new NotImplementedException(); }

        public void ClearDbName(string applicationDBName) { throw new NotImplementedException(); }

        public string FetchFromServer(string url) { throw new NotImplementedException(); }

        public void SetStoredDbName(string applicationDBName) { throw new NotImplementedException(); }

        public void RefreshRegistrationView() { throw new NotImplementedException(); }

        public bool HasStoredKey() { throw new NotImplementedException(); }

        public bool CheckForNewVersion(string applicationName, string applicationDBName, out string newVersion) { throw new NotImplementedException(); }

        public bool TryLoadRegInfo(out string[] regInfo) { throw new NotImplementedException(); }

        public void OpenRegistrationPage() { throw new NotImplementedException(); }
    }
}
