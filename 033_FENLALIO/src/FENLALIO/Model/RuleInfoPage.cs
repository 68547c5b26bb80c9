/*
 * Result shapes for paged lists. RuleInfoPage pairs a list of RuleInfoModel with a count, and
 * StudentAchievementsData does the same for StudentAchievements items. StudentAchievementsList
 * wraps one StudentAchievementsData with a status code, log ID, message and server time, giving
 * the nesting StudentAchievementsList, then Data, then List, then each item. Count is stored apart
 * from List and nothing keeps the two equal, so readers should not treat Count as List.Count. Each
 * property is a NoInlining get/set pair over a private field with no checks.
 */
namespace FENLALIO.Model
{
    /// <summary>
    /// A page of RuleInfoModel items with a separate count. List is null until assigned, so callers
    /// must check it before iterating. Count defaults to 0 independently of the list.
    /// </summary>
    public class RuleInfoPage
    {
        private System.Collections.Generic.List<RuleInfoModel> list;
        private int count;
        public System.Collections.Generic.List<RuleInfoModel> List
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return list;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                list = value;
            }
        }
        public int Count
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return count;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                count = value;
            }
        }
    }

    /// <summary>
    /// One achievement entry for a student. Type is a bare int whose meaning is not defined in this
    /// class, and IsCommit defaults to false until set.
    /// </summary>
    public class StudentAchievements
    {
        private string id;
        /// <summary>
        /// Any int is accepted; no set of allowed values is checked here.
        /// </summary>
        private int type;
        private string name;
        private bool isCommit;
        public string ID
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return id;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                id = value;
            }
        }
        public int Type
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return type;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                type = value;
            }
        }
        public string Name
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return name;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                name = value;
            }
        }
        public bool IsCommit
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return isCommit;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                isCommit = value;
            }
        }
    }

    /// <summary>
    /// Same list-plus-count shape as RuleInfoPage, but for StudentAchievements items. If List holds
    /// three items, Count still reads 0 unless it was set separately.
    /// </summary>
    public class StudentAchievementsData
    {
        private System.Collections.Generic.List<StudentAchievements> list;
        private int count;
        public System.Collections.Generic.List<StudentAchievements> List
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return list;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                list = value;
            }
        }
        public int Count
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return count;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                count = value;
            }
        }
    }

    /// <summary>
    /// Outer envelope around StudentAchievementsData. Status, LogId, Message and ServerTime
    /// describe the response itself, while the items sit two levels down in Data.List.
    /// </summary>
    public class StudentAchievementsList
    {
        /// <summary>
        /// Plain int with no meaning attached in this class; defaults to 0 when never set.
        /// </summary>
        private int status;
        private string logId;
        private string message;
        /// <summary>
        /// Stays at DateTime.MinValue if never assigned.
        /// </summary>
        private System.DateTime serverTime;
        /// <summary>
        /// Null until assigned, so reaching the items as Data.List needs a null check on both Data
        /// and List.
        /// </summary>
        private StudentAchievementsData data;
        public int Status
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return status;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                status = value;
            }
        }
        public string LogId
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return logId;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                logId = value;
            }
        }
        public string Message
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return message;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                message = value;
            }
        }
        public System.DateTime ServerTime
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return serverTime;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                serverTime = value;
            }
        }
        public StudentAchievementsData Data
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return data;
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                data = value;
            }
        }
    }

}
