/*
 * Keeps a single shared AppService reference: setAppService replaces it and getAppService returns
 * it, null until first set.
 */
namespace Shareable
{
    internal static class AppServiceRegistry {
        private static Shareable.service.AppService current;
        public static void setAppService(Shareable.service.AppService appService) {
            current = appService;
        }
        public static Shareable.service.AppService getAppService() {
            return current;
        }
    }
}
