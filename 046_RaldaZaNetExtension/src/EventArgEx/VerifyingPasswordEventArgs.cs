using System.ComponentModel;

namespace RaldaZa.NetExtension.EventArgEx
{
    /// <summary>
    /// 打开设有密码的文件时，由事件处理者填入输入的密码，或设置Cancel取消打开
    /// </summary>
    public class VerifyingPasswordEventArgs : CancelEventArgs
    {
        public string Password { get; set; }
    }
}
