// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Members that 052 AZPropertyOperation calls: connector sizes, an instance's transform, fabrication parts.
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Connector
    {
        /// <summary>The run this connector sizes: its own pipe or duct, else the one connected to it (a fitting's end).</summary>
        private MEPCurve SizedCurve => Owner as MEPCurve ?? Links.Select(c => c.Owner).OfType<MEPCurve>().FirstOrDefault();
        /// <summary>Radius of a round end.</summary>
        public double Radius => (SizedCurve?.Diameter ?? 0) / 2;
        /// <summary>Width of a rectangular end.</summary>
        public double Width => SizedCurve?.Width ?? 0;
        /// <summary>Height of a rectangular end.</summary>
        public double Height => SizedCurve?.Height ?? 0;
    }

    public partial class Instance
    {
        /// <summary>The instance's placement: its location point and rotation about Z (identity without one).</summary>
        public Transform GetTransform()
        {
            if (!(Location is LocationPoint lp)) return Transform.Identity;
            var t = Transform.CreateTranslation(lp.Point);
            double c = System.Math.Cos(lp.Rotation), s = System.Math.Sin(lp.Rotation);
            t.BasisX = new XYZ(c, s, 0);
            t.BasisY = new XYZ(-s, c, 0);
            return t;
        }
    }

    /// <summary>A fabrication part; the model files of the stand-in make none.</summary>
    public partial class FabricationPart : Element
    {
        internal FabricationPart() : base(BuiltInCategory.INVALID) { }
        public XYZ Origin { get; internal set; }
    }
}
