// Stand-in for the DevExpress.XtraRichEdit assembly (the rich text control that the rich text editor hosts). Not
// served here; written from this program's callers. The control is a WinForms RichTextBox; Document gives the
// selection, caret and replace operations the callers use, in character positions.
using System;
using System.Windows.Forms;

namespace DevExpress.XtraRichEdit
{
    public enum DocumentCapability { Default, Disabled, Enabled, Hidden }

    public partial class RichEditBehaviorOptions
    {
        public DocumentCapability ShowPopupMenu { get; set; }
        public DocumentCapability Copy { get; set; }
        public DocumentCapability Paste { get; set; }
        public DocumentCapability Cut { get; set; }
        public DocumentCapability Printing { get; set; }
    }

    public partial class RichEditControl : RichTextBox
    {
        public RichEditControl() { Document = new API.Native.Document(this); }
        public API.Native.Document Document { get; }
        public RichEditBehaviorOptions Options { get; } = new RichEditBehaviorOptions();
    }
}

namespace DevExpress.XtraRichEdit.API.Native
{
    public partial class DocumentPosition
    {
        internal DocumentPosition(int pos) { Position = pos; }
        internal int Position { get; }
        public int ToInt() => Position;
        public override string ToString() => Position.ToString();
    }
    public partial class DocumentRange
    {
        internal DocumentRange(int start, int length) { Start = new DocumentPosition(start); End = new DocumentPosition(start + length); Length = length; }
        public DocumentPosition Start { get; }
        public DocumentPosition End { get; }
        public int Length { get; }
    }
    /// <summary>The text of a RichEditControl, addressed by character positions.</summary>
    public partial class Document
    {
        readonly RichTextBox box;
        internal Document(RichTextBox box) { this.box = box; }
        public string Text { get => box.Text; set => box.Text = value; }
        public DocumentRange Selection
        {
            get => new DocumentRange(box.SelectionStart, box.SelectionLength);
            set { if (value != null) box.Select(value.Start.ToInt(), value.Length); }
        }
        public DocumentPosition CaretPosition
        {
            get => new DocumentPosition(box.SelectionStart);
            set { if (value != null) box.Select(Math.Max(0, Math.Min(box.TextLength, value.ToInt())), 0); }
        }
        public DocumentRange Range => new DocumentRange(0, box.TextLength);
        public DocumentPosition CreatePosition(int start) => new DocumentPosition(start);
        public DocumentRange CreateRange(int start, int length) => new DocumentRange(start, length);
        /// <summary>Replaces the text of a range; the selection ends after the new text.</summary>
        public void Replace(DocumentRange range, string text)
        {
            int s = Math.Max(0, Math.Min(box.TextLength, range.Start.ToInt()));
            int l = Math.Max(0, Math.Min(box.TextLength - s, range.Length));
            box.Select(s, l);
            box.SelectedText = text ?? "";
            box.Select(s + (text ?? "").Length, 0);
        }
        public void InsertText(DocumentPosition pos, string text) => Replace(new DocumentRange(pos.ToInt(), 0), text);
        public string GetText(DocumentRange range) => box.Text.Substring(range.Start.ToInt(), range.Length);
    }
}
