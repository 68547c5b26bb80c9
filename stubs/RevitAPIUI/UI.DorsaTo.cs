// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo calls: asking the host to let the user place instances of a family type.
using Autodesk.Revit.DB;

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
