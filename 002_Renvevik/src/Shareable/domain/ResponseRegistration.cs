/*
 * Serializable registration result: five independent boolean flags and a userId, which stay false
 * or zero until set.
 */
using System;

namespace Shareable.domain
{
    [System.Serializable()]
    public class ResponseRegistration
    {
        public bool success { get; set; }

        public bool isExisted { get; set; }

        public bool invalidUsername { get; set; }

        public bool invalidEmail { get; set; }

        public int userId { get; set; }

        public bool isEmailExisted { get; set; }
    }
}
