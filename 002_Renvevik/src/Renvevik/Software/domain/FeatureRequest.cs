/*
 * Holds one feature request for a product and has almost the same shape as Bug: productId, contact
 * address, title and message, creator, creation time, application name, IP, reference string and a
 * hidden flag. It names its contact field email rather than emailAddress and has _isLocked in
 * place of _isSolved, so code that maps between the two cannot pair the fields by name alone. Each
 * property forwards to a getX/setX pair over one private field, [Serializable] serializes those
 * fields, and nothing is validated or set up beyond CLR defaults.
 */
using System;

namespace Renvevik.Software.domain
{
    [System.Serializable()]
    public class FeatureRequest
    {
        private int _id;
        /// <summary>
        /// Plain int with no check against any product; 0 when unset.
        /// </summary>
        private int _productId;
        /// <summary>
        /// This field is named email here but emailAddress on Bug, so keep the mismatch in mind
        /// when copying values between the two.
        /// </summary>
        private string _email;
        private string _title;
        private string _message;
        /// <summary>
        /// A copy of the username string, not a reference to a User.
        /// </summary>
        private string _createdByUsername;
        /// <summary>
        /// DateTime.MinValue if never assigned.
        /// </summary>
        private DateTime _createdDatetime;
        private string _applicationName;
        /// <summary>
        /// No format check on the address string.
        /// </summary>
        private string _ipAddress;
        /// <summary>
        /// No format or uniqueness rule is enforced for this value here.
        /// </summary>
        private string _referenceId;
        /// <summary>
        /// _isHidden and _isLocked are independent, and no combination of the two is blocked.
        /// </summary>
        private bool _isHidden;
        private bool _isLocked;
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
        public string email
        {
            get { return getEmail(); }
            set { setEmail(value); }
        }

        public string getEmail()
        {
            return _email;
        }

        public void setEmail(string email)
        {
            _email = email;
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
        /// <summary>
        /// Setting this changes only _isLocked; isHidden and every other field stay as they were.
        /// </summary>
        public bool isLocked
        {
            get { return getIsLocked(); }
            set { setIsLocked(value); }
        }

        public bool getIsLocked()
        {
            return _isLocked;
        }

        public void setIsLocked(bool isLocked)
        {
            _isLocked = isLocked;
        }
    }
}
