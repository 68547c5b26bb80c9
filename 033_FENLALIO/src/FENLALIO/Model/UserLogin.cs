/*
 * Holds one user's saved login details: login name, password, remember, auto-login and
 * don't-ask-again flags, and last login time. It is marked Serializable, so binary serialization
 * stores its private fields. Objects can only be built through the two constructors, which differ
 * only in whether the don't-ask-again flag is set.
 */
using System;
using System.Security.Cryptography;

namespace FENLALIO.Model
{
    /// <summary>
    /// 登录
    /// </summary>
    [Serializable]
    public sealed class UserLogin
    {
        private string _loginName;
        /// <summary>
        /// 登录名
        /// </summary>
        public string LoginName
        {
            get { return _loginName; }
            set { _loginName = value; }
        }
        private string _loingPassword;
        /// <summary>
        /// 登录密码
        /// </summary>
        public string LoingPassword
        {
            get { return _loingPassword; }
            set { _loingPassword = value; }
        }
        /// <summary>
        /// The three option flags are ints, not bools, and nothing in this class limits their
        /// values.
        /// </summary>
        private int _isRemember;
        /// <summary>
        /// 是否记住选项
        /// </summary>
        public int IsRemember
        {
            get { return _isRemember; }
            set { _isRemember = value; }
        }
        private int _isAutoLogin;
        /// <summary>
        /// 是否自动登录选项
        /// </summary>
        public int IsAutoLogin
        {
            get { return _isAutoLogin; }
            set { _isAutoLogin = value; }
        }
        private int _isUnnecessary;
        /// <summary>
        /// 是否不在提示
        /// </summary>
        public int IsUnnecessary
        {
            get { return _isUnnecessary; }
            set { _isUnnecessary = value; }
        }
        private DateTime _loginTime;
        /// <summary>
        /// 最后登录时间
        /// </summary>
        public DateTime LoginTime
        {
            get { return _loginTime; }
            set { _loginTime = value; }
        }

        /// <summary>
        /// Sets every field, including the don't-ask-again flag.
        /// </summary>
        public UserLogin(string loginName,string loginPwd,int isRemem, int isAout, int isUnneces,DateTime logTime)
        {
            _loginName = loginName;
            _loingPassword = loginPwd;
            _isRemember = isRemem;
            _isAutoLogin = isAout;
            _isUnnecessary = isUnneces;
            _loginTime = logTime;
        }
        /// <summary>
        /// Leaves _isUnnecessary unset, so IsUnnecessary stays 0 for objects built this way.
        /// Because constructors are declared, there is no parameterless one, and every caller must
        /// pass all of these values.
        /// </summary>
        public UserLogin(string loginName, string loginPwd, int isRemem, int isAout, DateTime logTime)
        {
            _loginName = loginName;
            _loingPassword = loginPwd;
            _isRemember = isRemem;
            _isAutoLogin = isAout;
            _loginTime = logTime;
        }
    }
}
