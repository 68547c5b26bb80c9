// The event arguments that 007's PhysicalQuantityReport raises to have graphics located in the model
// (NeedLocateGraphics; 061 ReportFrm selects them). The first commit lacks this class; written from those callers:
// the graphic ids come as text (node names, GraphicId.ToString()) and the handler converts them.
using System;
using System.Collections.ObjectModel;

namespace RaldaZa.AzBase3D.EventArg
{
    /// <summary>
    /// 图元编号集合的事件参数
    /// </summary>
    public class GraphicIdsEventArgs : EventArgs
    {
        /// <summary>图元编号集合(只读)；给定 null 时为 null</summary>
        public ReadOnlyCollection<string> GraphicIdItem { get; }

        public GraphicIdsEventArgs(string[] graphicIds)
        {
            GraphicIdItem = graphicIds == null ? null : new ReadOnlyCollection<string>(graphicIds);
        }
    }
}
