using System;

namespace Shareable.services.ws
{
    public static class HttpServiceUtility
    {
        public static T RequestResult_ProtectedServices<T>(T defaultValue, ref string message, string serviceKey, int timeoutSeconds, string serviceName, string methodName, object[] args) { throw new NotImplementedException(); }
    }
}
