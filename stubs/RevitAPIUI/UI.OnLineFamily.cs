// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 039 OnLineFamily calls: asking the host to let the user place instances of a type once the command ends.
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    public partial class UIDocument
    {
        /// <summary>The type the last placement request named; the host would let the user place instances of it
        /// after the command (the stand-in has no user to place them, so the request is only kept).</summary>
        internal ElementType PostedPlacementType;

        /// <summary>Asks the host to start placing instances of the type once the command returns. The type must be
        /// an element type of this document.</summary>
        public void PostRequestForElementTypePlacement(ElementType elementType)
        {
            if (elementType == null) throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(elementType));
            if (elementType.Document != Document) throw new Autodesk.Revit.Exceptions.ArgumentException("The type is not a type of this document.");
            PostedPlacementType = elementType;
        }
    }
}
