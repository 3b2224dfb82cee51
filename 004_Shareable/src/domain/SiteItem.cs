/*
 * Serializable record for one key/text entry that belongs to a site through a site id, with its
 * own id and creation and modification times. Every m_-prefixed property forwards to its get/set
 * method pair, so both paths share one backing field. The link to the site is only the stored
 * integer. Nothing here checks that a site with that id exists or that the key is unique.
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
    [Serializable]
    public class SiteItem {
        private int id;
        /// <summary>
        /// Holds the owning site's id, which defaults to 0 until set; no reference to a Site object
        /// is kept.
        /// </summary>
        private int siteId;
        private string key;
        private string text;
        private DateTime dateCreation;
        private DateTime dateModification;

        public int m_id {
            get { return getId(); }
            set { setId(value); }
        }

        public int getId()
        {
            return id;
        }

        public void setId(int id)
        {
            this.id = id;
        }

        public int m_siteId
        {
            get { return getSiteId(); }
            set { setSiteId(value); }
        }

        public int getSiteId()
        {
            return siteId;
        }

        public void setSiteId(int siteId)
        {
            this.siteId = siteId;
        }

        public string m_key 
        {
            get { return getKey(); }
            set { setKey(value); }
        }

        public string getKey()
        {
            return key;
        }

        /// <summary>
        /// Key and text are stored as given, including null or empty strings, with no trimming or
        /// case change.
        /// </summary>
        public void setKey(string key)
        {
            this.key = key;
        }

        public string m_text
        {
            get { return getText(); }
            set { setText(value); }
        }

        public string getText()
        {
            return text;
        }

        public void setText(string text)
        {
            this.text = text;
        }

        public DateTime m_dateCreation
        {
            get { return getDateCreation(); }
            set { setDateCreation(value); }
        }

        public DateTime getDateCreation()
        {
            return dateCreation;
        }

        public void setDateCreation(DateTime dateCreation)
        {
            this.dateCreation = dateCreation;
        }

        public DateTime m_dateModification
        {
            get { return getDateModification(); }
            set { setDateModification(value); }
        }

        public DateTime getDateModification()
        {
            return dateModification;
        }

        public void setDateModification(DateTime dateModification)
        {
            this.dateModification = dateModification;
        }
    }
}
