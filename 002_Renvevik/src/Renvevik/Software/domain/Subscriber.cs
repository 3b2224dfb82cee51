/*
 * Holds one subscription entry: an email address and a first and last name, tied to a product by
 * productId and applicationName. Three independent flags (hidden, requested for removal and
 * verified) record its state, and the class enforces no order among them, so a subscriber can, for
 * example, be unverified yet flagged for removal. Properties forward to getX/setX pairs over
 * private fields, [Serializable] serializes those fields, and unset members keep CLR defaults.
 */
using System;

namespace Renvevik.Software.domain
{
    [System.Serializable()]
    public class Subscriber
    {
        private int _id;
        /// <summary>
        /// productId and applicationName are stored separately, and nothing here keeps them
        /// consistent with each other.
        /// </summary>
        private int _productId;
        private string _applicationName;
        /// <summary>
        /// No format check or normalisation is applied, so casing and whitespace are stored exactly
        /// as given.
        /// </summary>
        private string _email;
        private bool _isHidden;
        private string _firstName;
        private string _lastName;
        /// <summary>
        /// Only a flag: setting it to true removes nothing by itself.
        /// </summary>
        private bool _isRequestedForRemoval;
        /// <summary>
        /// Defaults to false, so a newly constructed Subscriber is unverified until this is set.
        /// </summary>
        private bool _isVerified;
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
        public string firstName
        {
            get { return getFirstName(); }
            set { setFirstName(value); }
        }

        public string getFirstName()
        {
            return _firstName;
        }

        public void setFirstName(string firstName)
        {
            _firstName = firstName;
        }
        public string lastName
        {
            get { return getLastName(); }
            set { setLastName(value); }
        }

        public string getLastName()
        {
            return _lastName;
        }

        public void setLastName(string lastName)
        {
            _lastName = lastName;
        }
        public bool isRequestedForRemoval
        {
            get { return getIsRequestedForRemoval(); }
            set { setIsRequestedForRemoval(value); }
        }

        public bool getIsRequestedForRemoval()
        {
            return _isRequestedForRemoval;
        }

        public void setIsRequestedForRemoval(bool isRequestedForRemoval)
        {
            _isRequestedForRemoval = isRequestedForRemoval;
        }
        public bool isVerified
        {
            get { return getIsVerified(); }
            set { setIsVerified(value); }
        }

        public bool getIsVerified()
        {
            return _isVerified;
        }

        public void setIsVerified(bool isVerified)
        {
            _isVerified = isVerified;
        }

    }
}
