// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Dynamic model updaters as 030's ElementParameterUpdater/ElementUpdater implement them: the updater interface, its id
// and the data handed to Execute (the document and the ids added, modified and deleted). Nothing here registers or
// triggers updaters; the host or a test makes the UpdaterData and calls Execute.
using System;
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public enum ChangePriority
    {
        FoundationSlabs = 0, FramingColumns = 1, Beams = 2, Walls = 3, RoofsSlabs = 4, FloorsRoofsStructuralWalls = 5,
        DoorsOpeningsWindows = 6, Views = 7, Rebar = 8, Annotations = 9, GridsLevelsReferencePlanes = 10, MEPAccessoriesFittingsSegmentsWires = 11,
        MEPFixtures = 12, MEPSystems = 13, MEPCalculations = 14, Structure = 15, DoorsAndWindows = 16,
        // 038, 015's UpdaterCommand
        Analysis = 17, WallsFloorsRoofsStructure = 18, FreeStandingComponents = 19
    }

    /// <summary>An updater's id: the add-in's id and the updater's own GUID.</summary>
    public partial class UpdaterId
    {
        public UpdaterId(AddInId addInId, Guid guid) { AddInId = addInId; Guid = guid; }
        internal AddInId AddInId { get; }
        public Guid GetGUID() => Guid;
        internal Guid Guid { get; }
        public AddInId GetAddInId() => AddInId;
    }

    /// <summary>What changed in one transaction, handed to IUpdater.Execute.</summary>
    public partial class UpdaterData
    {
        private readonly Document _doc;
        private readonly ICollection<ElementId> _added, _modified, _deleted;
        public UpdaterData(Document document, ICollection<ElementId> added, ICollection<ElementId> modified, ICollection<ElementId> deleted)
        {
            _doc = document;
            _added = added ?? new List<ElementId>();
            _modified = modified ?? new List<ElementId>();
            _deleted = deleted ?? new List<ElementId>();
        }
        public Document GetDocument() => _doc;
        public ICollection<ElementId> GetAddedElementIds() => new List<ElementId>(_added);
        public ICollection<ElementId> GetModifiedElementIds() => new List<ElementId>(_modified);
        public ICollection<ElementId> GetDeletedElementIds() => new List<ElementId>(_deleted);
    }

    public interface IUpdater
    {
        void Execute(UpdaterData data);
        string GetAdditionalInformation();
        ChangePriority GetChangePriority();
        UpdaterId GetUpdaterId();
        string GetUpdaterName();
    }
}
