// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Members of the document that 067 AZCommInit calls: whether it is a family, its active project location, whether
// it is still open.
namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        private ProjectLocation _activeLocation;

        /// <summary>Whether the document defines a family (EditFamily gives one) rather than a project.</summary>
        public bool IsFamilyDocument => FamilyName != null;

        /// <summary>The project's location (one per project here); a family document has none.</summary>
        public ProjectLocation ActiveProjectLocation => IsFamilyDocument ? null : (_activeLocation ?? (_activeLocation = new ProjectLocation { Document0 = this }));

        /// <summary>False once the document is closed.</summary>
        public bool IsValidObject => !Closed;
    }

    /// <summary>A named place of the project (the stand-in keeps one, the internal location).</summary>
    public partial class ProjectLocation : Element
    {
        internal Document Document0;
        internal ProjectLocation() : base(BuiltInCategory.INVALID) { }
    }
}
