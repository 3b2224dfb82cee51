/*
 * Holds one bug report linked to a product by productId, with reporter details, text, two status
 * flags and a reference string. As in the other domain classes, each lowercase property forwards
 * to a getX/setX pair over one private field, so both paths stay in step, and [Serializable] makes
 * runtime serialization copy those private fields. The class does no validation and holds no
 * references: productId is only an int, and comments point back to a bug through BugComment's
 * bugId rather than being stored here. A fresh Bug has id 0, productId 0, null strings, both flags
 * false and DateTime.MinValue as its creation time.
 */
using System;

namespace Renvevik.Software.domain
{
    [System.Serializable()]
    public class Bug
    {
        private int _id;
        /// <summary>
        /// Plain int with no check, so the default 0 looks the same as an explicit 0.
        /// </summary>
        private int _productId;
        private string _emailAddress;
        private string _title;
        private string _message;
        /// <summary>
        /// Holds a copy of the name string rather than a User reference, so later changes to a User
        /// object do not reach it.
        /// </summary>
        private string _createdByUsername;
        /// <summary>
        /// DateTime.MinValue until assigned; the assigned Kind is kept unchanged.
        /// </summary>
        private DateTime _createdDatetime;
        /// <summary>
        /// _isSolved and _isHidden are independent, so a bug can be solved and hidden, either one,
        /// or neither.
        /// </summary>
        private bool _isSolved;
        private string _applicationName;
        /// <summary>
        /// Plain string with no format check, so IPv4, IPv6 or any other text passes through
        /// unchanged.
        /// </summary>
        private string _ipAddress;
        /// <summary>
        /// A string, unlike the int id, and nothing here enforces its format or uniqueness.
        /// </summary>
        private string _referenceId;
        private bool _isHidden;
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
        public int productId
        {
            get { return getProductId(); }
            set { setProductId(value); }
        }

        public int getProductId()
        {
            return _productId;
        }

        public void setProductId(int productId)
        {
            _productId = productId;
        }
        public string emailAddress
        {
            get { return getEmailAddress(); }
            set { setEmailAddress(value); }
        }

        public string getEmailAddress()
        {
            return _emailAddress;
        }

        public void setEmailAddress(string emailAddress)
        {
            _emailAddress = emailAddress;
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
            _title = title;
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
        public bool isSolved
        {
            get { return getIsSolved(); }
            set { setIsSolved(value); }
        }

        public bool getIsSolved()
        {
            return _isSolved;
        }

        public void setIsSolved(bool isSolved)
        {
            _isSolved = isSolved;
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
            _applicationName = applicationName;
        }
        public string ipAddress
        {
            get { return getIpAddress(); }
            set { setIpAddress(value); }
        }

        public string getIpAddress()
        {
            return _ipAddress;
        }

        public void setIpAddress(string ipAddress)
        {
            _ipAddress = ipAddress;
        }
        public string referenceId
        {
            get { return getReferenceId(); }
            set { setReferenceId(value); }
        }

        public string getReferenceId()
        {
            return _referenceId;
        }

        public void setReferenceId(string referenceId)
        {
            _referenceId = referenceId;
        }
        public bool isHidden
        {
            get { return getIsHidden(); }
            set { setIsHidden(value); }
        }

        public bool getIsHidden()
        {
            return _isHidden;
        }

        public void setIsHidden(bool isHidden)
        {
            _isHidden = isHidden;
        }
    }
}
