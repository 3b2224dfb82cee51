/*
 * Serializable holder for a name, an email and a yes/no keyboard flag, which are read and written
 * only through get/set method pairs.
 */
using System;

namespace Shareable.domain
{
    [Serializable]
    public class MySupport
    {
        /// <summary>
        /// Fields start as empty strings and false, so the getters return "" rather than null
        /// unless null is passed to a setter.
        /// </summary>
        private string _name = "";
        private string _email = "";
        private bool _isVNKeyboard = false;

        public string getName()
        {
            return _name;
        }

        public void setName(string name)
        {
            this._name = name;
        }

        public void setEmail(string email)
        {
            this._email = email;
        }

        public string getEmail()
        {
            return _email;
        }

        public void setIsVNKeyboard(bool yesNo)
        {
            this._isVNKeyboard = yesNo;
        }

        public bool getIsVNKeyboard()
        {
            return _isVNKeyboard;
        }
    }
}
