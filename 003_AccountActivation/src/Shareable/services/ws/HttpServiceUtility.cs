using System;
using System.IO;
using System.Net;
using System.Xml.Serialization;
using App.Storage;
using Shareable.domain;

namespace Shareable.services.ws
{
    /// <summary>
    /// Calls the protected web services: posts a WSRequest as XML and reads the WSResponse the server answers with.
    /// </summary>
    public static class HttpServiceUtility
    {
        /// <summary>
        /// Sends serviceName.methodName(args) to serviceUrl (relative to DialogService.SiteUrl) and gives its result;
        /// on an error answer, gives defaultValue and puts the server's message in message.
        /// </summary>
        public static T RequestResult_ProtectedServices<T>(T defaultValue, ref string message, string serviceUrl, int timeoutSeconds, string serviceName, string methodName, object[] args)
        {
            WSRequest request = new WSRequest();
            request.serviceName = serviceName;
            request.methodName = methodName;
            request.args = args;
            HttpWebRequest http = (HttpWebRequest)WebRequest.Create(new Uri(new Uri(DialogService.SiteUrl), serviceUrl));
            http.Method = "POST";
            http.ContentType = "text/xml; charset=utf-8";
            http.Timeout = timeoutSeconds * 1000;
            using (Stream body = http.GetRequestStream())
            {
                new XmlSerializer(typeof(WSRequest)).Serialize(body, request);
            }
            WSResponse response = ReadResponse(http, typeof(T));
            if (response.getStatusCode() != WSStatusCode.OK)
            {
                message = response.getErrorMessage();
                return defaultValue;
            }
            object result = response.getResult();
            if (result == null)
            {
                return defaultValue;
            }
            return result is T ? (T)result : (T)Convert.ChangeType(result, typeof(T));
        }

        private static WSResponse ReadResponse(HttpWebRequest http, Type resultType)
        {
            HttpWebResponse answer;
            try
            {
                answer = (HttpWebResponse)http.GetResponse();
            }
            catch (WebException ex) when (ex.Response != null)
            {
                answer = (HttpWebResponse)ex.Response;
            }
            using (answer)
            using (Stream body = answer.GetResponseStream())
            {
                return (WSResponse)new XmlSerializer(typeof(WSResponse), new[] { resultType }).Deserialize(body);
            }
        }
    }
}
