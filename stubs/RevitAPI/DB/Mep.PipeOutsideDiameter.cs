// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo's 套管 (RingAndCasingClass, which 041's AZRingAndCasing runs) and 052's pipe outside diameter (De)
// read of a pipe: its diameter as the built-in parameter -1140238, a number the stand-in's enum has no name for (both
// callers take it as the pipe's diameter: 012 extrudes a circle of half of it as the pipe's body). A stand-in pipe has
// one size, so this is its diameter, read-only.
namespace Autodesk.Revit.DB
{
    public partial class HostObject
    {
        internal override void BindParameters()
        {
            base.BindParameters();
            if (this is Plumbing.Pipe pipe)
                AddBuiltIn((BuiltInParameter)(-1140238), StorageType.Double, ParameterType.Length, 0.0, true, () => pipe.Diameter);
        }
    }
}
