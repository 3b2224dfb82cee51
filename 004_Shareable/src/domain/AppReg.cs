using System;

namespace Shareable.domain {
    /// <summary>
    /// Registration state of an application serial number
    /// </summary>
    [Serializable()]
    public class AppReg {

        /// <summary>
        /// Unique Identifier for the serial
        /// </summary>
        public int serialId { get; set; }

        public string orderId { get; set; }

        /// <summary>
        /// The Serial Number of the Application
        /// </summary>
        public string serialKey { get; set; }

        /// <summary>
        /// Code returned by the service
        /// </summary>
        public string code { get; set; }

        /// <summary>
        /// Message returned by the service
        /// </summary>
        public string message { get; set; }

        /// <summary>
        /// Last Date the Serial Number was used to connect to the service
        /// </summary>
        public DateTime lastActivationDate { get; set; }

        /// <summary>
        /// Expired Date of the Serial Number
        /// </summary>
        public DateTime expiredDate { get; set; }

        /// <summary>
        /// Last Date the App Registration was checked
        /// </summary>
        public DateTime lastCheckDate { get; set; }

    } // end of class AppReg
}
