/*
 * Carries one extensibility event from a project document to a plug-in. The event type, an untyped
 * parameter object and the kind-project id are fixed at construction and read-only afterwards.
 * Cancel and Result stay writable so handlers can hand a decision back to the code that raised the
 * event.
 */
using System;

namespace RaldaZa.AzBase3D.EventArg
{
    public class ProjectDocumentExtensibleEventArgs : EventArgs
    {
        /// <summary>
        /// 事件类型
        /// </summary>
        private readonly ProjectDocumentExtensibleEventType _eventType = ProjectDocumentExtensibleEventType.None;

        /// <summary>
        /// 参数
        /// </summary>
        private readonly object _parameters;

        /// <summary>
        /// 种类工程编号
        /// </summary>
        /// <remarks>
        /// ！初始化赋值，否则在绘图后，插件失效！
        /// 由于同一个插件dll可以绑定至多个工程种类上，
        /// 绑定是以工程种类的方式进行的，用种类工程编号
        /// 将插件绑定至对应的工程种类上
        /// </remarks>
        private readonly byte _kindProjectId;

        public object Parameters
        {
            get { return _parameters; }
        }

        /// <summary>
        /// Starts false; a handler sets it to ask the raiser to stop, and this class itself never
        /// reads it.
        /// </summary>
        public bool Cancel { get; set; }

        /// <summary>
        /// 种类工程编号
        /// </summary>
        public byte KindProjectId
        {
            get { return _kindProjectId; }
        }

        public ProjectDocumentExtensibleEventType EventType
        {
            get { return _eventType; }
        }

        /// <summary>
        /// 结果值
        /// </summary>
        /// <remarks>
        /// 用于检测工程数据，如文本字段，图形字段的合法性检测，
        /// 如果为假，则终止检测。如果为空，则不影响检测
        /// </remarks>
        public object Result { get; set; }

        /// <summary>
        /// ProjectDocumentExtensibleEventArgs 构造函数
        /// </summary>
        public ProjectDocumentExtensibleEventArgs(ProjectDocumentExtensibleEventType eventType, object paramters, byte kindProjectId = 0)
        {
            // Replaces the field initializer's None, so EventType always equals the constructor
            // argument.
            _eventType = eventType;
            _parameters = paramters;
            // Omitting kindProjectId stores 0; the field remark warns that plug-ins bound by
            // project kind stop working after drawing unless it is set.
            _kindProjectId = kindProjectId;
        }
    }
}
