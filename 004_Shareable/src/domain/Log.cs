/*
 * Holds one log entry as a plain serializable record: an id, an application name, a title and
 * description, a log type, user agent, IP and hostname strings, and a creation time. Every value
 * can be reached two ways, through a lower-case property or a get/set method pair. Each property
 * only forwards to its pair, so both paths read and write the same backing field. Nothing is
 * checked, trimmed or defaulted here, and whatever the caller sets is kept as given.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace Shareable.domain
{
    /// <summary>
    /// Marked serializable so that serializers which require the attribute, such as
    /// BinaryFormatter, can copy all the private fields below; renaming or retyping a field changes
    /// the serialized shape.
    /// </summary>
    [Serializable]
    public class Log
    {
        /// <summary>
        /// Backing fields start at the language defaults until a setter runs: 0 for the id, null
        /// for every string and DateTime.MinValue for the creation time.
        /// </summary>
        private int _id;
        private string _applicationName;
        private string _title;
        private string _description;
        private string _logType;
        private string _userAgent;
        private string _userIp;
        private string _userHostname;
        private DateTime _createdDate;

        /// <summary>
        /// Forwards to getId/setId rather than to the field, so any logic placed in those methods
        /// also applies to property access.
        /// </summary>
        public int id
        {
            get { return getId(); }
            set { setId(value); }
        }

        public int getId()
        {
            return _id;
        }

        public void setId(int id)
        {
            this._id = id;
        }

        public string applicationName
        {
            get { return getApplicationName(); }
            set { setApplicationName(value); }
        }

        public string getApplicationName()
        {
            return _applicationName;
        }

        public void setApplicationName(string applicationName)
        {
            this._applicationName = applicationName;
        }

        public string title
        {
            get { return getTitle(); }
            set { setTitle(value); }
        }

        public string getTitle()
        {
            return _title;
        }

        public void setTitle(string title)
        {
            this._title = title;
        }

        public string description {
            get { return getDescription(); }
            set { setDescription(value); }
        }

        public string getDescription()
        {
            return _description;
        }

        public void setDescription(string description)
        {
            this._description = description;
        }

        public string logType {
            get { return getLogType(); }
            set { setLogType(value); }
        }

        public string getLogType()
        {
            return _logType;
        }

        public void setLogType(string logType)
        {
            this._logType = logType;
        }

        public string userAgent {
            get { return getUserAgent(); }
            set { setUserAgent(value); }
        }

        public string getUserAgent()
        {
            return _userAgent;
        }

        public void setUserAgent(string userAgent)
        {
            this._userAgent = userAgent;
        }

        public string userIp
        {
            get { return getUserIp(); }
            set { setUserIp(value); }
        }

        public string getUserIp()
        {
            return _userIp;
        }

        public void setUserIp(string userIp)
        {
            this._userIp = userIp;
        }

        public string userHostname
        {
            get { return getUserHostname(); }
            set { setUserHostname(value); }
        }

        public string getUserHostname()
        {
            return _userHostname;
        }

        public void setUserHostname(string userHostname)
        {
            this._userHostname = userHostname;
        }

        /// <summary>
        /// Stored as given, with no time-zone conversion; the Kind of the DateTime passed in is
        /// kept unchanged.
        /// </summary>
        public DateTime createdDate {
            get { return getCreatedDate(); }
            set { setCreatedDate(value); }
        }

        public DateTime getCreatedDate()
        {
            return _createdDate;
        }

        public void setCreatedDate(DateTime createdDate)
        {
            this._createdDate = createdDate;
        }
    }
}
