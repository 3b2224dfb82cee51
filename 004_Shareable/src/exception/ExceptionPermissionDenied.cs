/*
 * Exception subclass whose two constructors both pass a message to the base Exception.
 */
using System;

namespace Shareable.exception
{
    public class ExceptionPermissionDenied : Exception
    {
        /// <summary>
        /// Chains to the string constructor with a decoded default message.
        /// </summary>
        public ExceptionPermissionDenied() :
            this(StringDecoder.Decode("")) { }

        public ExceptionPermissionDenied(string message) :
            base(message) { }
    }
}
