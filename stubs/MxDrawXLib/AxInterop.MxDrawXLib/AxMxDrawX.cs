// Stand-in for the MxDraw CAD control's ActiveX wrapper (AxInterop.MxDrawXLib, AxMxDrawXLib.AxMxDrawX). Mono hosts no
// ActiveX controls, so this is a plain WinForms control written from the callers in 009 and 065: it holds a drawing
// (MxDrawXLib.MxDrawDatabase), adds the entities the program draws, answers its queries (objects by id or handle,
// explode, multiline text contents) and draws the model space simply (see MxDrawPainter) on a black ground. It saves
// pictures of the drawing as JPEG. It needs no licence (MxDrawApplication.InitMxDrawOcx changes nothing); the commands
// it runs and its undo history are in AxMxDrawX.RaldaZaMxBase.cs. Its interactive requests (a point, an entity:
// AxMxDrawX.MxDrawFunction.cs) take their answers from MxDrawXLib.MxDrawUserInput (a queue a test or host fills)
// and end as cancelled when it is empty.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using MxDrawXLib;

namespace AxMxDrawXLib
{
    /// <summary>The arguments of the dynamic-drawing event: the cursor in drawing coordinates and where to draw the preview.</summary>
    public partial class _DMxDrawXEvents_DynWorldDrawEvent
    {
        public double dX;
        public double dY;
        public object pWorldDraw;

        public _DMxDrawXEvents_DynWorldDrawEvent(double dX, double dY, object pWorldDraw)
        {
            this.dX = dX;
            this.dY = dY;
            this.pWorldDraw = pWorldDraw;
        }
    }

    public delegate void _DMxDrawXEvents_DynWorldDrawEventHandler(object sender, _DMxDrawXEvents_DynWorldDrawEvent e);

    public partial class AxMxDrawX : Control, IMxDrawView
    {
        private readonly MxDrawDatabase db = new MxDrawDatabase();
        private readonly MxDrawPainter view = new MxDrawPainter();
        private readonly List<long> selected = new List<long>();
        private MxDrawWorldDraw preview;
        private bool zoomed;

        public AxMxDrawX()
        {
            DoubleBuffered = true;
            BackColor = Color.Black;
            SetStyle(ControlStyles.ResizeRedraw, true);
            MxDrawApplication.MakeCurrent(db, this);
        }

        /// <summary>Raised as the cursor moves over the drawing; the handlers draw a preview into the event's MxDrawWorldDraw.</summary>
        public event _DMxDrawXEvents_DynWorldDrawEventHandler DynWorldDraw;

        public bool EnableIntelliSelect { get; set; }
        public bool EditGripPoint { get; set; }
        public bool ShowToolBars { get; set; } = true;
        public bool ShowStatusBar { get; set; } = true;
        public bool SingleSelection { get; set; }
        public string TextStyle { get; set; } = "Standard";

        /// <summary>Whether grip points may be shown (the stand-in shows none).</summary>
        public void EnableGripPoint(bool enable) { }

        MxDrawDatabase IMxDrawView.ViewDatabase { get { return db; } }

        public MxDrawDatabase GetDatabase() { return db; }

        /// <summary>Makes this control's drawing the one that selection sets and MxDrawApplication act on.</summary>
        public void MakeCurrentOcx() { MxDrawApplication.MakeCurrent(db, this); }

        // ------------------------------------------------------------ drawing
        private long Add(MxDrawEntity e)
        {
            db.CurrentSpace.Append(e);
            Invalidate();
            return e.ObjectID;
        }

        public long DrawLine(double x1, double y1, double x2, double y2)
        {
            var l = db.CurrentSpace.AddLine(x1, y1, x2, y2);
            Invalidate();
            return l.ObjectID;
        }

        /// <summary>An arc counter-clockwise from the start to the end angle (radians).</summary>
        public long DrawArc1(double cx, double cy, double radius, double startAngle, double endAngle)
        {
            var a = db.CurrentSpace.AddArc(cx, cy, radius, startAngle, endAngle);
            Invalidate();
            return a.ObjectID;
        }

        /// <summary>An arc about the centre, counter-clockwise from the start point to the end point's direction.</summary>
        public long DrawArc2(double startX, double startY, double centerX, double centerY, double endX, double endY)
        {
            double r = Math.Sqrt((startX - centerX) * (startX - centerX) + (startY - centerY) * (startY - centerY));
            return DrawArc1(centerX, centerY, r, Math.Atan2(startY - centerY, startX - centerX), Math.Atan2(endY - centerY, endX - centerX));
        }

        public long DrawCircle(double cx, double cy, double radius)
        {
            var c = db.CurrentSpace.AddCircle(cx, cy, radius);
            Invalidate();
            return c.ObjectID;
        }

        /// <summary>A multiline text at (x, y) of that height, reference width, rotation (radians) and attachment (1..9).</summary>
        public long DrawMText(double x, double y, string contents, double height, double width, double rotation, short attachment)
        {
            var m = new MxDrawMText { Contents = contents, TextHeight = height, Width = width, Rotation = rotation };
            m.Location = MxDrawPoint.Of(x, y);
            m.Attachment = Math.Max(1, Math.Min(9, (int)attachment));
            return Add(m);
        }

        /// <summary>Adds a copy of the entity to the drawing; its id is returned.</summary>
        public long DrawEntity(IMxDrawEntity entity)
        {
            return Add(((MxDrawEntity)entity).Clone());
        }

        /// <summary>A text style of that name, font and width factor.</summary>
        public void AddTextStyle2(string styleName, string fontName, double widthFactor)
        {
            db.TextStyles[styleName] = new[] { fontName, widthFactor.ToString(System.Globalization.CultureInfo.InvariantCulture) };
        }

        public MxDrawMcDbObject ObjectIdToObject(long id) { return db.ObjectIdToObject(id); }

        public MxDrawMcDbObject HandleToObject(string handle) { return db.HandleToObject(handle); }

        /// <summary>Opens a drawing (ASCII DXF, see MxDrawDatabase.ReadDwgFile) and shows it whole.</summary>
        public bool OpenDwgFile(string fileName)
        {
            bool ok = db.ReadDwgFile(fileName, "");
            selected.Clear();
            ZoomAll();
            return ok;
        }

        /// <summary>The stand-in writes no PDF files: False.</summary>
        public bool ExprotPdf(string fileName, double paperHeight, double paperWidth, string title, bool isExportLayout) { return false; }

        // ------------------------------------------------------------ calls by name
        /// <summary>
        /// Mx_Explode (the entity's parts added to its block: "Ok" and the parts), Mx_GetMTextContent ("Ok" and the
        /// text without its formatting), Mx_GetGroupForEntity (the stand-in keeps no groups: "Fail"). The argument
        /// holds the entity's id. An unknown name gives an empty result.
        /// </summary>
        public MxDrawResbuf CallEx(string name, MxDrawResbuf args)
        {
            var res = new MxDrawResbufClass();
            var ent = args != null && args.Count > 0 ? db.ObjectIdToObject(args.AtObjectId(0)) as MxDrawEntity : null;
            switch (name)
            {
                case "Mx_Explode":
                    var parts = ent == null ? null : ent.ExplodeInPlace();
                    if (parts == null) { res.AddString("Fail"); break; }
                    res.AddString("Ok");
                    foreach (var p in parts) res.AddObjectId(p.ObjectID);
                    Invalidate();
                    break;
                case "Mx_GetMTextContent":
                    var m = ent as MxDrawMText;
                    if (m == null) { res.AddString("Fail"); break; }
                    res.AddString("Ok");
                    res.AddString(m.PlainText);
                    break;
                case "Mx_GetGroupForEntity":
                    res.AddString("Fail");
                    break;
            }
            return res;
        }

        // ------------------------------------------------------------ view
        public void ZoomAll()
        {
            double x0, y0, x1, y1;
            view.Width = Math.Max(1, ClientSize.Width); view.Height = Math.Max(1, ClientSize.Height);
            if (MxDrawPainter.Extents(db.ModelSpace.Entities, out x0, out y0, out x1, out y1)) view.Fit(x0, y0, x1, y1);
            zoomed = true;
            Invalidate();
        }

        public void ZoomWindow(double x1, double y1, double x2, double y2)
        {
            view.Width = Math.Max(1, ClientSize.Width); view.Height = Math.Max(1, ClientSize.Height);
            view.Fit(Math.Min(x1, x2), Math.Min(y1, y2), Math.Max(x1, x2), Math.Max(y1, y2));
            zoomed = true;
            Invalidate();
        }

        public void UpdateDisplay() { Invalidate(); }

        /// <summary>A length in pixels as a length in the drawing.</summary>
        public double ViewLongToDocCoord(int length) { return length / view.Scale; }

        /// <summary>A length in the drawing as a length in pixels.</summary>
        public int DocLongToViewCoord(double length) { return (int)Math.Round(length * view.Scale); }

        // ------------------------------------------------------------ selection, commands, undo
        /// <summary>Adds the entity to the current selection (drawn highlighted).</summary>
        public void AddCurrentSelect(long id, bool isDisplayGripPoint, bool isTriggerEvent)
        {
            if (!selected.Contains(id)) selected.Add(id);
            Invalidate();
        }

        public void ClearCurrentSelect()
        {
            selected.Clear();
            Invalidate();
        }

        /// <summary>Whether a command of that name (any command for an empty name) is running (RunCommand).</summary>
        public bool IsRuningCommand(string commandName) { return IsRunning(commandName); }

        public void StopAllCommand() { StopRunning(); }

        /// <summary>Forgets the undo history (UndoMark).</summary>
        public void ClearUndoData() { ClearUndoStates(); }

        public void ClearPreviousInputPoint() { PreviousInputPoint = null; }

        // ------------------------------------------------------------ pictures
        /// <summary>Draws the rectangle of the drawing into a JPEG picture of width × height pixels on that ground colour (RGB).</summary>
        public bool DrawToJpg(string fileName, double minX, double minY, double maxX, double maxY, int width, int height, int backColor)
        {
            return Picture(fileName, db.ModelSpace.Entities, minX, minY, maxX, maxY, width, height, backColor);
        }

        /// <summary>Draws one entity, shown whole, into a JPEG picture.</summary>
        public bool DrawEntityToJpg(long id, string fileName, int width, int height, int backColor)
        {
            var ent = db.ObjectIdToObject(id) as MxDrawEntity;
            if (ent == null) return false;
            MxDrawPoint a, b;
            ent.GetBoundingBox(out a, out b);
            return Picture(fileName, new[] { ent }, a.x, a.y, b.x, b.y, width, height, backColor);
        }

        private bool Picture(string fileName, IEnumerable<MxDrawEntity> ents, double x0, double y0, double x1, double y1, int width, int height, int backColor)
        {
            if (width <= 0 || height <= 0) return false;
            var p = new MxDrawPainter { Width = width, Height = height };
            p.Fit(x0, y0, x1, y1);
            try
            {
                using (var bmp = new Bitmap(width, height))
                {
                    using (var g = Graphics.FromImage(bmp))
                    {
                        g.Clear(Color.FromArgb(backColor >> 16 & 255, backColor >> 8 & 255, backColor & 255));
                        p.Paint(g, db, ents, null);
                    }
                    bmp.Save(fileName, ImageFormat.Jpeg);
                }
                return true;
            }
            catch (System.IO.IOException) { return false; }
            catch (System.Runtime.InteropServices.ExternalException) { return false; }
        }

        // ------------------------------------------------------------ WinForms
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            view.Width = Math.Max(1, ClientSize.Width); view.Height = Math.Max(1, ClientSize.Height);
            if (!zoomed) ZoomAll();
            view.Paint(e.Graphics, db, db.ModelSpace.Entities, selected);
            if (preview != null) view.Paint(e.Graphics, db, preview.Drawn, null);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var handler = DynWorldDraw;
            if (handler == null) return;
            var pt = view.Unmap(e.X, e.Y);
            var draw = new MxDrawWorldDraw();
            handler(this, new _DMxDrawXEvents_DynWorldDrawEvent(pt.x, pt.y, draw));
            preview = draw;
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            MakeCurrentOcx();
            Focus();
        }
    }
}
