using System;
using ralbefen;

namespace Shareable.exception
{
    public class ExceptionPermissionDenied : Exception
    {
        public ExceptionPermissionDenied() :
            this(al.lx("")) { }

        public ExceptionPermissionDenied(string message) :
            base(message) { }
    }
}
