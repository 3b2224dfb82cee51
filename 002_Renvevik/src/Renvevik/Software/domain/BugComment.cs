/*
 * Holds one comment on a bug, linked only by the int bugId, which nothing here checks against any
 * Bug. Each property forwards to a getX/setX pair over one private field, [Serializable] lets
 * runtime serialization copy those fields, and unset members keep CLR defaults.
 */
using System;

namespace Renvevik.Software.domain
{
    [System.Serializable()]
    public class BugComment
    {
        private int _id;
        /// <summary>
        /// Defaults to 0 when unset, which cannot be told apart from an explicit 0.
        /// </summary>
        private int _bugId;
        private string _message;
        /// <summary>
        /// A copy of a username string, not a link to a User object.
        /// </summary>
        private string _createdByUsername;
        /// <summary>
        /// DateTime.MinValue until assigned.
        /// </summary>
        private DateTime _createdDatetime;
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
            _id = id;
        }
        public int bugId
        {
            get { return getBugId(); }
            set { setBugId(value); }
        }

        public int getBugId()
        {
            return _bugId;
        }

        public void setBugId(int bugId)
        {
            _bugId = bugId;
        }
        public string message
        {
            get { return getMessage(); }
            set { setMessage(value); }
        }

        public string getMessage()
        {
            return _message;
        }

        public void setMessage(string message)
        {
            _message = message;
        }
        public string createdByUsername
        {
            get { return getCreatedByUsername(); }
            set { setCreatedByUsername(value); }
        }

        public string getCreatedByUsername()
        {
            return _createdByUsername;
        }

        public void setCreatedByUsername(string createdByUsername)
        {
            _createdByUsername = createdByUsername;
        }
        public DateTime createdDatetime
        {
            get { return getCreatedDatetime(); }
            set { setCreatedDatetime(value); }
        }

        public DateTime getCreatedDatetime()
        {
            return _createdDatetime;
        }

        public void setCreatedDatetime(DateTime createdDatetime)
        {
            _createdDatetime = createdDatetime;
        }
    }
}
