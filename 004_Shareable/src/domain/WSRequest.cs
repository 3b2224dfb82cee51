/*
 * Serializable description of a call: a service name, a method name and the arguments to pass.
 * Each is exposed both as a property and as get/set methods that share one field.
 */
using System;

namespace Shareable.domain
{
    [Serializable]
    public class WSRequest
    {
        private string _serviceName;
        private string _methodName;
        private object[] _args;

        public string serviceName {
            get { return getServiceName(); }
            set { setServiceName(value); }
        }

        public string getServiceName()
        {
            return _serviceName;
        }

        public void setServiceName(string serviceName)
        {
            this._serviceName = serviceName;
        }

        public string methodName {
            get { return getMethodName(); }
            set { setMethodName(value); }
        }

        public string getMethodName()
        {
            return _methodName;
        }

        public void setMethodName(string methodName)
        {
            this._methodName = methodName;
        }

        public object[] args {
            get { return getArgs(); }
            set { setArgs(value); }
		}

        /// <summary>
        /// Stores the array reference itself, so later changes the caller makes to the array's
        /// elements are seen through getArgs; a null array is kept as null.
        /// </summary>
        public void setArgs(object[] args)
        {
            this._args = args;
        }

        public object[] getArgs()
        {
            return _args;
        }
    }
}
