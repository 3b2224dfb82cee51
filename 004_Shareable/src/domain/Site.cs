/*
 * Serializable record for a site with an id, a name, and creation and modification times. Each
 * m_-prefixed property forwards to the matching get/set method, and both reach the same private
 * field, so the two access styles are interchangeable.
 */
using System;

namespace Shareable.domain
{
    [Serializable]
    public class Site
    {
        /// <summary>
        /// Defaults until set are id 0, name null, and DateTime.MinValue for both dates; nothing
        /// here fills in the dates automatically, so callers must set them.
        /// </summary>
        private int id;
        private string name;
        private DateTime dateCreation;
        private DateTime dateModification;

        public int m_id
        {
            get { return getId(); }
            set { setId(value); }
        }

        public int getId()
        {
            return id;
        }

        /// <summary>
        /// The parameter shadows the field, so this.id is needed; without it the assignment would
        /// write the parameter to itself and the field would stay 0.
        /// </summary>
        public void setId(int id)
        {
            this.id = id;
        }

        public string m_name
        {
            get { return getName(); }
            set { setName(value); }
        }

        public string getName()
        {
            return name;
        }

        public void setName(string name)
        {
            this.name = name;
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

        public DateTime m_dateModification {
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
