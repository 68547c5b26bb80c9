// Stand-in for DevExpress WinForms (DevExpress.XtraEditors), written from the calls this program makes; not the maker's
// code. Additions for 017 ComPropertyLib: its designer code brackets the list boxes' set-up in BeginInit/EndInit.
using System.ComponentModel;

namespace DevExpress.XtraEditors
{
    public partial class ListBoxControl : ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}
