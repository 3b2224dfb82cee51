/*
 * Serializable result wrapper holding a status code with its text, a message, an item object, the
 * item's type name and a result type. All properties except resultType have private setters, so
 * outside code changes them only through the set methods.
 */
using System;

namespace Shareable.domain
{
    [Serializable]
    public class WSResult
    {
        private WSStatusCode _statusCode;

        public string status { get; private set; }

        public string resultType {
            get; set;
        }

        public string getStatus()
        {
            return status;
        }

        /// <summary>
        /// Stores the code and, from it, the status text returned by Methods.getEnumDescription, so
        /// status and statusCode stay in step as long as this is the only way the status is set.
        /// </summary>
        public void setStatus(WSStatusCode code)
        {
            _statusCode = code;
            status = Methods.getEnumDescription(code);
        }

        public int statusCode {
            get { return (int)_statusCode; }

            private set {
            }
        }

        public string message { get; private set; }

        public string getMessage()
        {
            return message;
        }

        public void setMessage(string message)
        {
            this.message = message;
        }

        public object getItem()
        {
            return item;
        }

        public object item { get; private set; }

        public void setItem(object item)
        {
            this.item = item;
        }

        public string itemTypeName { get; private set; }

        public void setItemTypeName(string itemTypeName) {
            this.itemTypeName = itemTypeName;
        }

        public string getItemTypeName(string itemTypeName)
        {
            return this.itemTypeName;
        }
    }
}
