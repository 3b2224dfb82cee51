/*
 * Holds one application setting as a plain record of eight private fields. Each field is reachable
 * two ways: through a lowercase property, and through a get/set method pair that the property
 * accessors call, so both routes always read and write the same field. No setter validates or
 * converts its input, so null strings and any integer are stored as given. The class is marked
 * serializable, so runtime serialization captures the private fields, not the properties.
 */
using System;

namespace Shareable.domain {
    /// <summary>
    /// An application setting
    /// </summary>
    [Serializable()]
    public class AppSetting {

        /// <summary>
        /// A new instance has id 0 and null in every string field until the setters run, because
        /// nothing here assigns other defaults.
        /// </summary>
        private int _id;
        private string _applicationName;
        private string _code;
        private string _value;
        private string _type;
        private string _controlName;
        private string _propertyName;
        private string _page;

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

        public string code {
            get {
                return this.getCode();
            }
            set {
                this.setCode(value);
            }
        }
        public string getCode() {
            return this._code;
        }
        public void setCode(string code) {
            this._code = code;
        }
        public string value {
            get {
                return this.getValue();
            }
            // Inside this setter, the contextual keyword value means the incoming assignment, not
            // the property that is also named value, so setValue receives the new text.
            set {
                this.setValue(value);
            }
        }
        public string getValue() {
            return this._value;
        }
        public void setValue(string value) {
            this._value = value;
        }

        public string type {
            get {
                return this.getType();
            }
            set {
                this.setType(value);
            }
        }
        /// <summary>
        /// getType differs from object.GetType because C# names are case-sensitive. It returns the
        /// stored type string, not the runtime type of this object.
        /// </summary>
        public string getType() {
            return this._type;
        }
        public void setType(string type) {
            this._type = type;
        }
        public string controlName {
            get {
                return this.getControlName();
            }
            set {
                this.setControlName(value);
            }
        }
        public string getControlName() {
            return this._controlName;
        }
        public void setControlName(string controlName) {
            this._controlName = controlName;
        }
        public string propertyName {
            get {
                return this.getPropertyName();
            }
            set {
                this.setPropertyName(value);
            }
        }
        public string getPropertyName() {
            return this._propertyName;
        }
        public void setPropertyName(string propertyName) {
            this._propertyName = propertyName;
        }

        public string page {
            get {
                return this.getPage();
            }
            set {
                this.setPage(value);
            }
        }
        public string getPage() {
            return this._page;
        }
        public void setPage(string page) {
            this._page = page;
        }

    }
}
