using App.Storage;

namespace Shareable.services
{
    public static class LicenseFiles
    {
        /// <summary>
        /// A professional build has its stored registration checked again with the licence service.
        /// </summary>
        public static void HandleProStartup(bool isPro)
        {
            if (isPro)
            {
                DialogService.GetDataContext().RefreshRegistrationView();
            }
        }
    }
}
