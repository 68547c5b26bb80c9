// Stand-in for DevExpress WinForms (DevExpress.XtraEditors), written from the calls this program makes; not the maker's code.
// What 036 BridgeModelChange reads of an editor: the value it held before the user changed it.
namespace DevExpress.XtraEditors
{
    public partial class BaseEdit
    {
        internal object oldEditValue;

        /// <summary>The value the editor held before the user's first change since the value was last set by code
        /// (EditValue while the user has changed nothing).</summary>
        public object OldEditValue => IsModified ? oldEditValue : EditValue;
    }
}
