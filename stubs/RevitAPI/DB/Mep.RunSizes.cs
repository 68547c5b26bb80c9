// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo's 绘制立管 (pipes), 桥架连接 and 手动避让 read of runs: a pipe's diameter and a cable tray's width
// and height as the built-in parameters that show the run's size (set through them, the run takes the new size).
namespace Autodesk.Revit.DB
{
    public partial class MEPCurve
    {
        /// <summary>The size parameters of the run's kind: a pipe's diameter, a cable tray's width and height.</summary>
        internal override void BindParameters()
        {
            base.BindParameters();
            if (this is Plumbing.Pipe)
                AddBuiltIn(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM, StorageType.Double, ParameterType.Length, 0.0,
                    get: () => _diameter, set: v => _diameter = (double)v);
            else if (this is Electrical.CableTray)
            {
                AddBuiltIn(BuiltInParameter.RBS_CABLETRAY_WIDTH_PARAM, StorageType.Double, ParameterType.Length, 0.0,
                    get: () => _width, set: v => _width = (double)v);
                AddBuiltIn(BuiltInParameter.RBS_CABLETRAY_HEIGHT_PARAM, StorageType.Double, ParameterType.Length, 0.0,
                    get: () => _height, set: v => _height = (double)v);
            }
        }
    }
}
