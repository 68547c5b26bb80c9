// Stand-in for DevExpress.XtraBars, written from the calls this program makes; not the maker's code.
// A popup menu takes part in a form's designer initialisation (068 RebarTable casts it to ISupportInitialize); there is
// nothing to defer, so both calls do nothing.
using System.ComponentModel;

namespace DevExpress.XtraBars
{
    public partial class PopupMenu : ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}
