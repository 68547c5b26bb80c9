// Stand-in for the DevExpress.Utils assembly, written from this program's callers (020 OnlineFamilyLibrary); not the
// maker's code. A column header's drawing information: a custom-draw handler that paints the header itself clears
// the inner elements (sort glyph and the like) before it asks for the default look.
using System.Collections;

namespace DevExpress.Utils.Drawing
{
    public partial class HeaderObjectInfoArgs : ObjectInfoArgs
    {
        public DrawElementInfoCollection InnerElements { get; } = new DrawElementInfoCollection();
    }

    /// <summary>The elements drawn inside a header besides its caption.</summary>
    public partial class DrawElementInfoCollection : CollectionBase { }
}
