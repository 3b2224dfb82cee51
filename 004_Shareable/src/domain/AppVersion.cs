/*
 * Holds one application version as a plain record. Each private field is reachable both through a
 * lowercase property and through a get/set method pair, and the property accessors call those
 * methods, so the two routes always share one stored value. Nothing is checked or converted on the
 * way in: paths and the md5 string are kept exactly as given. The class is marked serializable, so
 * runtime serialization captures the private fields.
 */
using System;

namespace Shareable.domain {
    /// <summary>
    /// An application version
    /// </summary>
    [Serializable()]
    public class AppVersion {

        private int _id;
        private string _applicationName;
        /// <summary>
        /// Stored as a single-precision float, so a version number may not round-trip exactly. For
        /// example, 1.1f is only the nearest float to 1.1, so an exact equality test against a
        /// double 1.1 is false.
        /// </summary>
        private float _dbVersionId;
        /// <summary>
        /// Kept as free text. No length or hex-format check is made, so any string, including null,
        /// is accepted.
        /// </summary>
        private string _md5;
        private string _name;
        /// <summary>
        /// Defaults to false, so a version is visible unless setHidden(true) is called.
        /// </summary>
        private bool _hidden;
        /// <summary>
        /// Both path fields start as null and are independent. Setting one never fills in the
        /// other.
        /// </summary>
        private string _pathDev;
        private string _pathRelease;
        


        /// <summary>
        /// Unique ID
        /// </summary>
        public int id {
            get {
                return this.getId();
            }
            set {
                this.setId(value);
            }
        }
        public int getId() {
            return this._id;
        }
        public void setId(int id) {
            this._id = id;
        }
        /// <summary>
        /// Application Name
        /// </summary>
        public string applicationName {
            get {
                return this.getApplicationName();
            }
            set {
                this.setApplicationName(value);
            }
        }
        public string getApplicationName() {
            return this._applicationName;
        }
        public void setApplicationName(string applicationName) {
            this._applicationName = applicationName;
        }

        public float dbVersionId {
            get {
                return this.getDbVersionId();
            }
            set {
                this.setDbVersionId(value);
            }
        }
        public float getDbVersionId() {
            return this._dbVersionId;
        }
        public void setDbVersionId(float dbVersionId) {
            this._dbVersionId = dbVersionId;
        }
        public string md5 {
            get {
                return this.getMd5();
            }
            set {
                this.setMd5(value);
            }
        }
        public string getMd5() {
            return this._md5;
        }
        public void setMd5(string md5) {
            this._md5 = md5;
        }
        public string name {
            get {
                return this.getName();
            }
            set {
                this.setName(value);
            }
        }
        public string getName() {
            return this._name;
        }
        public void setName(string name) {
            this._name = name;
        }
        public bool hidden {
            get {
                return this.getHidden();
            }
            set {
                this.setHidden(value);
            }
        }
        public bool getHidden() {
            return this._hidden;
        }
        public void setHidden(bool hidden) {
            this._hidden = hidden;
        }
        public string pathDev {
            get {
                return this.getPathDev();
            }
            set {
                this.setPathDev(value);
            }
        }


        public string getPathDev() {
            return this._pathDev;
        }
        public void setPathDev(string pathDev) {
            this._pathDev = pathDev;
        }
        public string pathRelease {
            get {
                return this.getPathRelease();
            }
            set {
                this.setPathRelease(value);
            }
        }


        public string getPathRelease() {
            return this._pathRelease;
        }
        public void setPathRelease(string pathRelease) {
            this._pathRelease = pathRelease;
        }
    }
}
