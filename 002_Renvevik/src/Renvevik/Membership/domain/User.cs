/*
 * Holds one member account's data as plain fields, with no validation or behaviour of its own.
 * Each value can be reached two ways, a lowercase property and a getX/setX method pair, and the
 * property only forwards to the pair, so both always read and write the same private field.
 * Because the class is marked [Serializable], runtime serialization copies the underscore-prefixed
 * private fields, not the properties, so renaming a field changes the serialized form. Nothing is
 * set in a constructor, so unset values keep CLR defaults: null strings, zero numbers, false flags
 * and DateTime.MinValue dates.
 */
using System;

namespace Renvevik.Membership.domain
{
    [System.Serializable()]
    public class User
    {
        /// <summary>
        /// Stays 0 until setId or the id property assigns it, so a never-set id cannot be told
        /// apart from an explicit 0.
        /// </summary>
        private int _id;
        private string _username;
        /// <summary>
        /// Stored exactly as assigned; this class neither transforms nor checks the string, so any
        /// encoding must be applied by the caller before setting it.
        /// </summary>
        private string _password;
        private string _email;
        /// <summary>
        /// Both dates are DateTime.MinValue when never set, and each keeps whatever Kind the
        /// assigned value carried, since no conversion happens here.
        /// </summary>
        private DateTime _createdDate;
        private DateTime _lastLoginDate;
        /// <summary>
        /// No range check, so any float is kept as given, including negative values or NaN.
        /// </summary>
        private float _timeOffset;
        /// <summary>
        /// _isApproved, _isLocked, _isAdmin and _isBanned are independent, and no combination is
        /// blocked; for example, a user can be both approved and banned.
        /// </summary>
        private bool _isApproved;
        private bool _isLocked;
        /// <summary>
        /// A plain counter: nothing in this class increments, resets or bounds it, so negative
        /// values are accepted too.
        /// </summary>
        private int _numPasswordFailed;
        private bool _isAdmin;
        private string _title;
        /// <summary>
        /// A free string kept apart from _isAdmin; setting one does not update the other.
        /// </summary>
        private string _role;
        private bool _isBanned;
        private string _avatarUrl;
        private int _score;
        private string _firstName;
        private string _lastName;
        /// <summary>
        /// The property delegates to getId/setId rather than being an auto-property, so any logic
        /// added to those methods also runs for code that binds by property.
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
            _id = id;
        }
        public string username
        {
            get { return getUsername(); }
            set { setUsername(value); }
        }

        public string getUsername()
        {
            return _username;
        }

        public void setUsername(string username)
        {
            _username = username;
        }
        public string password
        {
            get { return getPassword(); }
            set { setPassword(value); }
        }

        public string getPassword()
        {
            return _password;
        }

        public void setPassword(string password)
        {
            _password = password;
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
        public DateTime createdDate
        {
            get { return getCreatedDate(); }
            set { setCreatedDate(value); }
        }

        public DateTime getCreatedDate()
        {
            return _createdDate;
        }

        public void setCreatedDate(DateTime createdDate)
        {
            _createdDate = createdDate;
        }
        public DateTime lastLoginDate
        {
            get { return getLastLoginDate(); }
            set { setLastLoginDate(value); }
        }

        public DateTime getLastLoginDate()
        {
            return _lastLoginDate;
        }

        public void setLastLoginDate(DateTime lastLoginDate)
        {
            _lastLoginDate = lastLoginDate;
        }
        public float timeOffset
        {
            get { return getTimeOffset(); }
            set { setTimeOffset(value); }
        }

        public float getTimeOffset()
        {
            return _timeOffset;
        }

        public void setTimeOffset(float timeOffset)
        {
            _timeOffset = timeOffset;
        }
        public bool isApproved
        {
            get { return getIsApproved(); }
            set { setIsApproved(value); }
        }

        public bool getIsApproved()
        {
            return _isApproved;
        }

        public void setIsApproved(bool isApproved)
        {
            _isApproved = isApproved;
        }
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
        public int numPasswordFailed
        {
            get { return getNumPasswordFailed(); }
            set { setNumPasswordFailed(value); }
        }

        public int getNumPasswordFailed()
        {
            return _numPasswordFailed;
        }

        public void setNumPasswordFailed(int numPasswordFailed)
        {
            _numPasswordFailed = numPasswordFailed;
        }
        public bool isAdmin
        {
            get { return getIsAdmin(); }
            set { setIsAdmin(value); }
        }

        public bool getIsAdmin()
        {
            return _isAdmin;
        }

        public void setIsAdmin(bool isAdmin)
        {
            _isAdmin = isAdmin;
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
        public string role
        {
            get { return getRole(); }
            set { setRole(value); }
        }

        public string getRole()
        {
            return _role;
        }

        public void setRole(string role)
        {
            _role = role;
        }
        public bool isBanned
        {
            get { return getIsBanned(); }
            set { setIsBanned(value); }
        }

        public bool getIsBanned()
        {
            return _isBanned;
        }

        public void setIsBanned(bool isBanned)
        {
            _isBanned = isBanned;
        }
        /// <summary>
        /// No URL format check; any string, empty or null, is kept.
        /// </summary>
        public string avatarUrl
        {
            get { return getAvatarUrl(); }
            set { setAvatarUrl(value); }
        }

        public string getAvatarUrl()
        {
            return _avatarUrl;
        }

        public void setAvatarUrl(string avatarUrl)
        {
            _avatarUrl = avatarUrl;
        }
        /// <summary>
        /// Any int is accepted, with no lower or upper bound.
        /// </summary>
        public int score
        {
            get { return getScore(); }
            set { setScore(value); }
        }

        public int getScore()
        {
            return _score;
        }

        public void setScore(int score)
        {
            _score = score;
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
    }
}
