using System.ComponentModel;

namespace Shareable.domain
{
    /// <summary>
    /// Values match HTTP status codes, while Description holds the short text form.
    /// </summary>
    public enum WSStatusCode
    {
        [Description("error")]
        ERROR = 500,
        [Description("ok")]
        OK = 200
    }

}
