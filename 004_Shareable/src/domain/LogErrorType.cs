using System.ComponentModel;

namespace Shareable.domain
{
    /// <summary>
    /// Each Description is the text recorded for the event, so "404" and "500" are strings here,
    /// not numbers.
    /// </summary>
    public enum LogErrorType
    {
        [Description("error")]
        ERROR,
      
        [Description("information")]
        INFORMATION,

        [Description("app_started")]
        APPLICATION_STARTED,

        [Description("app_ended")]
        APPLICATION_ENDED,

        [Description("404")]
        NOT_FOUND_404,

        [Description("500")]
        CRITICAL,

        [Description("login")]
        LOGIN
    }
}
