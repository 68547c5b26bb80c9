// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo calls: asking the host to let the user place instances of a family type.
using Autodesk.Revit.DB;

// the host's quick access toolbar (stubs/UIFramework) works on the session's active document
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("UIFramework")]

namespace Autodesk.Revit.UI
{
    public partial class UIDocument
    {
        /// <summary>The host lets the user place instances of the type (the stand-in has no user to place them, so
        /// the request is only kept, as for <see cref="PostRequestForElementTypePlacement"/>).</summary>
        public void PromptForFamilyInstancePlacement(FamilySymbol familySymbol)
        {
            if (familySymbol == null) throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(familySymbol));
            if (familySymbol.Document != Document) throw new Autodesk.Revit.Exceptions.ArgumentException("The type is not a type of this document.");
            PostedPlacementType = familySymbol;
        }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        /// <summary>The user picks elements of any kind (012's smart avoidance frames the runs to avoid).</summary>
        public System.Collections.Generic.IList<Reference> PickObjects(ObjectType objectType, string statusPrompt) =>
            PickObjects(objectType, null, statusPrompt);
    }
}
