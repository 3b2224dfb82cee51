/*
 * Serializable reply that carries a status code, a result object, a result type string and an
 * error message. The status is held as a WSStatusCode but is also exposed as an int through the
 * statusCode property, and getResultString reads the result back as a string.
 */
using System;

namespace Shareable.domain
{
    [Serializable]
    public class WSResponse
    {
        private WSStatusCode _statusCode;
        private object _result;
        private string _errorMessage;
        private string _resultType;

        /// <summary>
        /// Only the result type gets a starting value, the empty string; result and error message
        /// start null, and the status starts at the enum's zero value.
        /// </summary>
        public WSResponse() {
            this._resultType = "";
        }

        public string resultType {
            get { return getResultType(); }
            set { setResultType(value); }
        }

        public void setResultType(string resultType)
        {
            this._resultType = resultType;
        }

        public string getResultType()
        {
            return _resultType;
        }

        public void setStatusCode(WSStatusCode statusCode)
        {
            this._statusCode = statusCode;
        }

        public WSStatusCode getStatusCode()
        {
            return _statusCode;
        }

        /// <summary>
        /// Casts between int and the enum in both directions; C# enum casts do not check
        /// membership, so any int is stored as given.
        /// </summary>
        public int statusCode {
            get { return (int) _statusCode; }
            set { _statusCode = (WSStatusCode) value; }
        }

        public object result {
            get { return getResult(); }
            set { setResult(value); }
        }

        public void setResult(object result)
        {
            this._result = result;
        }

        public object getResult()
        {
            return _result;
        }

        /// <summary>
        /// A direct cast that returns null when the result is null and throws InvalidCastException
        /// when it holds a non-string value such as a boxed int.
        /// </summary>
        public string getResultString()
        {
            return (string) getResult();
        }

        public string errorMessage {
            get { return getErrorMessage(); }
            set { this._errorMessage = value; }
        }

        public string getErrorMessage()
        {
            return _errorMessage;
        }

        public void setErrorMessage(string message)
        {
            this._errorMessage = message;
        }
    }
}
