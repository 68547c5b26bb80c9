// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 040 WelreMex calls: picking elements without a filter, and a point with object snaps (no pointer here, so a
// point pick is cancelled as in UI.FuncIxreVik.cs).
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    [Flags]
    public enum ObjectSnapTypes { None = 0, Endpoints = 1, Midpoints = 2, Nearest = 4, WorkPlaneGrid = 8, Intersections = 16, Centers = 32, Perpendicular = 128, Tangents = 256, Quadrants = 512, Points = 1024 }

    public partial class Selection
    {
        public IList<Reference> PickObjects(ObjectType objectType) => PickObjects(objectType, null, "");
        public XYZ PickPoint(ObjectSnapTypes snapSettings, string statusPrompt) => PickPoint(statusPrompt);
    }
}
