using System;

namespace Shareable.services
{
    public static class LicenseFiles
    {
        public static void HandleProStartup(bool isPro) { throw new NotImplementedException(); }
    }
}
