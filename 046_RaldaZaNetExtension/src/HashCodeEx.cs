/*
 * Declares shared enums and small interfaces with no logic of their own. The enums cover account
 * login status, row-change state, file operation outcomes, comparison and containment operators,
 * dialog results, button sets, icons and a three-valued yes/no. The interfaces cover copying, deep
 * cloning and progress reporting.
 */
namespace RaldaZa.NetExtension
{
    using System;


#pragma warning disable CS1591

    /// <summary>
    /// Zero is UnHandleError, so an unset AccountLoginStatus reads as that error rather than as
    /// Effective.
    /// </summary>
    public enum AccountLoginStatus : int
    {
        UnHandleError = 0,
        Effective = 1,
        Overdue = 2,
        NetworkError = 3,
        NoneSpeciality = 4,
        Unlogin = 5
    }

    /// <summary>
    /// Byte-backed, with explicit values 0 to 3; default(DataState) is Unchanged.
    /// </summary>
    public enum DataState : byte
    {
        Unchanged = 0x00,
        Added = 0x01,
        Deleted = 0x02,
        Modified = 0x03
    }

    /// <summary>
    /// default(FileOperateResult) is None, which differs from both Error and Succeed.
    /// </summary>
    public enum FileOperateResult : byte
    {
        None = 0,
        Error = 1,
        Invalid = 2,
        Occupied = 3,
        UserCancel = 4,
        FileVersionHigher = 5,
        FileNotExist = 6,
        Succeed = 7,
        VerifyCancel = 8,
        VerifyFailed = 9
    }

    public interface ICopyFrom<T>
    {
        void CopyFrom(T otherData);
    }

    public interface IDeepClone<T>
    {
        T DeepClone();
    }

    public interface IProgress
    {
        void PerformStep();

        void Reset(int maximum, string caption);

        void Start(int maximun, string caption);

        void SetCaption(string caption);

        void Stop();
    }

    /// <summary>
    /// After None = 0 the members count up implicitly: Greater is 1, GreaterOrEqual 2, Equal 3, and
    /// so on to NonNumericRange at 9. Inserting a member therefore shifts every later value.
    /// </summary>
    public enum LogicOperatorType : byte
    {
        /// <summary>
        /// 无操作
        /// </summary>
        None = 0,

        /// <summary>
        /// 大于
        /// </summary>
        Greater,

        /// <summary>
        /// 大于或等于
        /// </summary>
        GreaterOrEqual,

        /// <summary>
        /// 等于
        /// </summary>
        Equal,

        /// <summary>
        /// 不等于
        /// </summary>
        NoEqual,

        /// <summary>
        /// 小于
        /// </summary>
        Less,

        /// <summary>
        /// 小于等于
        /// </summary>
        LessOrEqual,

        /// <summary>
        /// 包含
        /// </summary>
        Contain,

        /// <summary>
        /// 不包含
        /// </summary>
        NoContain,

        /// <summary>
        /// 非数字范围
        /// </summary>
        NonNumericRange
    }

    public enum TipDialogResult : byte
    {
        None = 0,
        OK = 1,
        Cancel = 2,
        Abort = 3,
        Retry = 4,
        Ignore = 5,
        Yes = 6,
        No = 7,
        Continue = 8,
        Help = 9
    }

    public enum TipMessageButtons : byte
    {
        //
        // 摘要:
        //     窗口上显示“确定”按钮。
        OK = 0,
        //
        // 摘要:
        //     窗口上显示“确定”和“取消”按钮。
        OKCancel = 1,
        //
        // 摘要:
        //     窗口上显示“中止”、“重试”和“忽略”按钮。
        AbortRetryIgnore = 2,
        //
        // 摘要:
        //     窗口上显示“是”、“否”和“取消”按钮。
        YesNoCancel = 3,
        //
        // 摘要:
        //     窗口上显示“是”和“否”按钮。
        YesNo = 4,
        //
        // 摘要:
        //     窗口上显示“重试”和“取消”按钮。
        RetryCancel = 5,
        //
        // 摘要:
        //     窗口上显示“继续”和“取消”按钮。
        ContinueCancel = 6,
        //
        // 摘要:
        //     窗口上显示“继续”和“中止”按钮。
        ContinueAbort = 7
    }

    /// <summary>
    /// Implicit numbering: Help is 1 and LightBulb is 8.
    /// </summary>
    public enum TipMessageIcon : byte
    {
        None = 0,
        Help,
        Question,
        Exclamation,
        Stop,
        Error,
        Warning,
        Information,
        LightBulb
    }

    /// <summary>
    /// The neutral member 通用 is 0, so default(YesNo) is neither 是 nor 否.
    /// </summary>
    public enum YesNo : byte
    {
        通用 = 0,
        是 = 1,
        否 = 2
    }
}
