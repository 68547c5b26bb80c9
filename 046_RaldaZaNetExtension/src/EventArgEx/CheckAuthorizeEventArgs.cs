/*
 * Event data carrying an authorization result, false until a handler sets it, and a read-only flag
 * fixed by the constructor's popupLoginForm argument.
 */
using System;
namespace RaldaZa.NetExtension.EventArgEx
{
    public class CheckAuthorizeEventArgs:EventArgs
    {
        public bool Authrized { get; set; }
        private readonly bool _loginAccount;
        public bool LoginAccount
        {
            get { return _loginAccount; }
        }

        public CheckAuthorizeEventArgs(bool popupLoginForm)
        {
            Authrized = false;
            _loginAccount = popupLoginForm;
        }
    }
}
