/*
 * Holds one ban as a plain record: an id, an IP address, a username, a message and an expiry date.
 * Each private field is reachable both through a lowercase property and through a get/set method
 * pair that the property calls, so both routes share one value. Nothing here compares the expiry
 * with the current time or validates the address.
 */
using System;

namespace Shareable.domain {
    /// <summary>
    /// A ban
    /// </summary>
    [Serializable()]
    public class Ban {

        private int _id;
        private string _ipAddress;
        private string _username;
        private string _message;
        /// <summary>
        /// If never set, this stays at default(DateTime), which is DateTime.MinValue, so an unset
        /// expiry looks like a date in the far past.
        /// </summary>
        private DateTime _expiredDate;


        /// <summary>
        /// Unique ID
        /// </summary>
        public int id {
            get {
                return this.getId();
            }
            set {
                this.setId(value);
            }
        }
        public int getId() {
            return this._id;
        }
        public void setId(int id) {
            this._id = id;
        }
        /// <summary>
        /// Banned IP Address
        /// </summary>
        public string ipAddress {
            get {
                return this.getIpAddress();
            }
            set {
                this.setIpAddress(value);
            }
        }
        public string getIpAddress() {
            return this._ipAddress;
        }
        public void setIpAddress(string ipAddress) {
            this._ipAddress = ipAddress;
        }

        /// <summary>
        /// The username and the IP address are stored independently, so either may be null while
        /// the other is set.
        /// </summary>
        public string username {
            get {
                return this.getUsername();
            }
            set {
                this.setUsername(value);
            }
        }
        public string getUsername() {
            return this._username;
        }
        public void setUsername(string username) {
            this._username = username;
        }
        public string message {
            get {
                return this.getMessage();
            }
            set {
                this.setMessage(value);
            }
        }
        public string getMessage() {
            return this._message;
        }
        public void setMessage(string message) {
            this._message = message;
        }
        public DateTime expiredDate {
            get {
                return this.getExpiredDate();
            }
            set {
                this.setExpiredDate(value);
            }
        }
        public DateTime getExpiredDate() {
            return this._expiredDate;
        }

        public void setExpiredDate(DateTime expiredDate) {
            this._expiredDate = expiredDate;
        }
    }
}
