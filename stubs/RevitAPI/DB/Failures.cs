// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Failure handling: what a transaction hands to a failures preprocessor before it commits.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum FailureSeverity { None = 0, Warning = 1, Error = 2, DocumentCorruption = 3 }
    public enum FailureProcessingResult { Continue = 0, ProceedWithRollBack = 1, ProceedWithCommit = 2, WaitForUserInput = 3 }

    public partial class FailureDefinitionId
    {
        public FailureDefinitionId(Guid guid) { Guid = guid; }
        public Guid Guid { get; }
    }

    /// <summary>Ids of the failures that this program names; the Guid is this stand-in's own.</summary>
    public static partial class BuiltInFailures
    {
        public static class CurveFailures
        {
            public static FailureDefinitionId LineTooShortError { get; } = new FailureDefinitionId(new Guid("5b0c7f0e-3a6d-4b1e-9c52-2f8e7d1a4c60"));
        }
    }

    public partial interface IFailuresPreprocessor
    {
        FailureProcessingResult PreprocessFailures(FailuresAccessor failuresAccessor);
    }

    public partial class FailureMessageAccessor
    {
        private readonly FailureDefinitionId _id; private readonly string _text; private readonly FailureSeverity _severity;
        private readonly List<ElementId> _failing;
        internal FailureMessageAccessor(FailureDefinitionId id, string text, FailureSeverity severity, IEnumerable<ElementId> failing)
        { _id = id; _text = text; _severity = severity; _failing = failing.ToList(); }
        public FailureDefinitionId GetFailureDefinitionId() => _id;
        public string GetDescriptionText() => _text;
        public FailureSeverity GetSeverity() => _severity;
        public ICollection<ElementId> GetFailingElementIds() => _failing.ToList();
    }

    /// <summary>The failures of one transaction; dismissing a warning or deleting elements acts on its document.</summary>
    public partial class FailuresAccessor
    {
        private readonly Document _doc;
        internal readonly List<FailureMessageAccessor> Messages;
        internal FailuresAccessor(Document doc, IEnumerable<FailureMessageAccessor> messages) { _doc = doc; Messages = messages.ToList(); }
        public IList<FailureMessageAccessor> GetFailureMessages() => Messages.ToList();
        public void DeleteWarning(FailureMessageAccessor failure)
        {
            if (failure.GetSeverity() != FailureSeverity.Warning) throw new Exceptions.ArgumentException("The failure is not a warning.");
            Messages.Remove(failure);
        }
        public void DeleteElements(IList<ElementId> idsToDelete) => _doc.Delete(idsToDelete.Distinct().ToList());
    }
}
