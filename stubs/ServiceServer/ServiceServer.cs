// Stand-in for the maker's licence, sign-in and web-service server, which cannot be had (part 003's protocol).
// A small HTTP server on this machine, started by a test or example: it reads each posted WSRequest (XML) and
// answers with a WSResponse of status WSStatusCode.ERROR. Licence, activation and sign-in requests are refused;
// any other service call or page has no service here. It never answers with success.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Xml.Serialization;
using Shareable.domain;

namespace Stubs
{
    public sealed class ServiceServer : IDisposable
    {
        private static readonly string[] RefusedServices = { "license", "membership" };
        private readonly HttpListener listener = new HttpListener();

        /// <summary>
        /// Starts listening on a free port of this machine.
        /// </summary>
        public ServiceServer()
        {
            this.Url = FreeUrl();
            this.listener.Prefixes.Add(this.Url);
            this.listener.Start();
            new Thread(this.Serve) { IsBackground = true }.Start();
        }

        /// <summary>
        /// The address to set as the services' address (DialogService.SiteUrl).
        /// </summary>
        public string Url { get; private set; }

        /// <summary>
        /// An http address on a free port of this machine.
        /// </summary>
        public static string FreeUrl()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return "http://localhost:" + port + "/";
        }

        public void Dispose()
        {
            this.listener.Close();
        }

        private void Serve()
        {
            while (true)
            {
                HttpListenerContext context;
                try
                {
                    context = this.listener.GetContext();
                }
                catch (Exception)
                {
                    return; // closed
                }
                WSResponse response = new WSResponse();
                response.setStatusCode(WSStatusCode.ERROR);
                response.setErrorMessage(Refusal(context.Request));
                context.Response.StatusCode = response.statusCode;
                context.Response.ContentType = "text/xml; charset=utf-8";
                using (Stream body = context.Response.OutputStream)
                {
                    new XmlSerializer(typeof(WSResponse)).Serialize(body, response);
                }
            }
        }

        private static string Refusal(HttpListenerRequest http)
        {
            if (http.HttpMethod != "POST")
            {
                return "No page " + http.Url.AbsolutePath + " on this server.";
            }
            WSRequest request;
            try
            {
                request = (WSRequest)new XmlSerializer(typeof(WSRequest)).Deserialize(http.InputStream);
            }
            catch (InvalidOperationException)
            {
                return "Unreadable request.";
            }
            string call = request.serviceName + "." + request.methodName;
            if (Array.IndexOf(RefusedServices, request.serviceName) >= 0)
            {
                return call + " refused: this server registers no licence and signs in no user.";
            }
            return "No service " + call + " on this server.";
        }
    }
}
