// Stand-in for the MxDraw CAD control's COM interop assembly (Interop.MxDrawXLib): what the drawing window of 065
// (RaldaZa.MxBase: MxCadDraw, LayerOperate, GraphicFilter, GraphicConstruct) asks of the drawing — layers locked or off,
// closed polylines, hatches made from a polyline, blocks made of entities and their references, and the entities the
// user has selected in the current control.
using System;
using System.Collections.Generic;

namespace MxDrawXLib
{
    internal partial interface IMxDrawView
    {
        /// <summary>The ids of the entities selected in the control.</summary>
        List<long> SelectedIds { get; }
    }

    public partial class MxDrawMcDbObject
    {
        /// <summary>The drawing that holds the object; Nothing for an object of no drawing.</summary>
        public MxDrawDatabase Database { get { return Db; } }
    }

    public partial class MxDrawEntity
    {
        /// <summary>Whether the user may pick the entity (the drawing window's own picks leave the others out).</summary>
        public bool Selectable { get; set; } = true;
    }

    public partial class MxDrawBlockReference
    {
        /// <summary>The name of the block it places.</summary>
        public string Name { get { return BlockName; } set { BlockName = value ?? ""; } }
    }

    public partial class MxDrawLayerTableRecord
    {
        /// <summary>Entities of a locked layer can't be picked or edited.</summary>
        public bool Lock { get { return IsLocked; } set { IsLocked = value; } }

        /// <summary>Entities of a layer that is off are not drawn.</summary>
        public bool IsOff { get { return LayerOff; } set { LayerOff = value; } }
    }

    public partial class MxDrawPolyline
    {
        /// <summary>Whether the last vertex joins the first.</summary>
        public bool IsClosed { get { return IsClosedStatus; } set { IsClosedStatus = value; } }
    }

    public partial class MxDrawHatch
    {
        /// <summary>0 (opaque) to 255; the stand-in draws every hatch opaque.</summary>
        public int Transparency { get; set; }

        /// <summary>Adds the polyline's outline (its vertices and bulges) as a closed boundary loop.</summary>
        public void AppendLoop(MxDrawPolyline outline)
        {
            var loop = new List<MxDrawPolyline.Vertex>();
            foreach (var v in outline.Vertices) loop.Add(new MxDrawPolyline.Vertex { Pt = v.Pt.Copy(), Bulge = v.Bulge });
            Loops.Add(loop);
        }
    }

    public partial class MxDrawBlockTable
    {
        /// <summary>A new block of that name (an empty name: a new anonymous block "*U…"); an existing one of the name is given back.</summary>
        public MxDrawBlockTableRecord AddBlock(string name)
        {
            return string.IsNullOrEmpty(name) ? AddAnonymous("*U") : Add(name);
        }
    }

    public partial class MxDrawBlockTableRecord
    {
        /// <summary>The block's name.</summary>
        public string BlockName { get { return Name; } }

        /// <summary>The block's base point: where its references are placed.</summary>
        public MxDrawPoint Origin { get { return Base.Copy(); } set { Base = value.Copy(); } }

        /// <summary>Adds a copy of the entity to the block; the copy is given back.</summary>
        public MxDrawEntity AddEntity(MxDrawEntity entity) { return Append(entity.Clone()); }

        /// <summary>Adds a reference of the named block at the position, of that scale and rotation (radians).</summary>
        public MxDrawBlockReference InsertBlock(string blockName, MxDrawPoint position, double scale, double rotation)
        {
            return Append(new MxDrawBlockReference { BlockName = blockName ?? "", Pos = position.Copy(), ScaleFactor = scale, Rotation = rotation });
        }
    }

    public partial class MxDrawSelectionSet
    {
        /// <summary>The entities selected in the current control (kept by the filter).</summary>
        public void CurrentSelect(MxDrawResbuf filter)
        {
            var view = MxDrawApplication.CurrentView;
            var ids = view == null ? new List<long>() : new List<long>(view.SelectedIds);
            Pick(filter, e => ids.Contains(e.ObjectID));
        }
    }
}
