/*
 * Serializable record for a message sent from one user id to another, with an optional parent id,
 * a creation time and four per-side flags. The lower-case properties forward to the get/set method
 * pairs, so both paths read and write the same fields. Sender and recipient each have their own
 * trash and hidden flags, so one side can change how it files a message without altering the other
 * side's state.
 */
using System;

namespace Shareable.domain
{
    [Serializable]
    public class UserMessage
    {
        /// <summary>
        /// Defaults until set are 0 for all ids, null for the message, DateTime.MinValue for the
        /// created date and false for every flag; a parentId left at its default of 0 cannot be
        /// told apart here from an explicit 0.
        /// </summary>
        private int _id;
        private int _fromUserId;
        private int _toUserId;
        private string _message;
        /// <summary>
        /// Parent id is a plain int, not a reference, so no check is made that it names an existing
        /// message or differs from this message's own id.
        /// </summary>
        private int _parentId;
        private DateTime _createdDate;
        /// <summary>
        /// The four flags are independent booleans. Nothing here stops a message from being both
        /// trashed and hidden for the same side, or resets one flag when another changes.
        /// </summary>
        private bool _isFromUserTrash;
        private bool _isFromUserHidden;
        private bool _isToUserTrash;
        private bool _isToUserHidden;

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

        /// <summary>
        /// From and to user ids are separate fields, and setting both to the same value is
        /// accepted.
        /// </summary>
        public int fromUserId {
            get { return getFromUserId(); }
            set { setFromUserId(value); }
        }

        public int getFromUserId()
        {
            return _fromUserId;
        }

        public void setFromUserId(int fromUserId)
        {
            this._fromUserId = fromUserId;
        }

        public int toUserId {
            get { return getToUserId(); }
            set { setToUserId(value); }
        }

        public int getToUserId()
        {
            return _toUserId;
        }

        public void setToUserId(int toUserId)
        {
            this._toUserId = toUserId;
        }

        public string message {
            get { return getMessage(); }
            set { setMessage(value); }
        }

        public string getMessage()
        {
            return _message;
        }

        public void setMessage(string message)
        {
            this._message = message;
        }

        public int parentId {
            get { return getParentId(); }
            set { setParentId(value); }
        }

        public int getParentId()
        {
            return _parentId;
        }

        public void setParentId(int parentId)
        {
            this._parentId = parentId;
        }

        public DateTime createdDate {
            get { return getCreatedDate(); }
            set { setCreatedDate(value);  }
        }

        public DateTime getCreatedDate()
        {
            return _createdDate;
        }

        public void setCreatedDate(DateTime createdDate)
        {
            this._createdDate = createdDate;
        }

        public bool isFromUserTrash {
            get { return getIsFromUserTrash(); }
            set { setIsFromUserTrash(value); }
        }

        public bool getIsFromUserTrash()
        {
            return _isFromUserTrash;
        }

        public void setIsFromUserTrash(bool isFromUserTrash)
        {
            this._isFromUserTrash = isFromUserTrash;
        }

        public bool isFromUserHidden {
            get { return getIsFromUserHidden(); }
            set { setIsFromUserHidden(value); }
        }

        public bool getIsFromUserHidden()
        {
            return _isFromUserHidden;
        }

        public void setIsFromUserHidden(bool isFromUserHidden)
        {
            this._isFromUserHidden = isFromUserHidden;
        }

        public bool isToUserTrash {
            get { return getIsToUserTrash(); }
            set { setIsToUserTrash(value); }
        }

        public bool getIsToUserTrash()
        {
            return _isToUserTrash;
        }

        public void setIsToUserTrash(bool isToUserTrash)
        {
            this._isToUserTrash = isToUserTrash;
        }

        public bool isToUserHidden {
            get { return getIsToUserHidden(); }
            set { setIsToUserHidden(value); }
        }

        public bool getIsToUserHidden()
        {
            return _isToUserHidden;
        }

        public void setIsToUserHidden(bool isToUserHidden)
        {
            this._isToUserHidden = isToUserHidden;
        }
    }
}
