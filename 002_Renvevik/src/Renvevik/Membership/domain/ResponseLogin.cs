/*
 * Serializable login result: a User reference (null until set) plus three independent boolean
 * flags.
 */
namespace Renvevik.Membership.domain
{
    [System.Serializable()]
    public class ResponseLogin
    {
        public User user { get; set; }

        public bool success { get; set; }

        public bool noUsernameFound { get; set; }

        public bool activationRequired { get; set; }
    }
}
