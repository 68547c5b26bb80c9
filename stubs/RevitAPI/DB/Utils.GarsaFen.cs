// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen's one-click join reads and changes of a geometry join: which of the two elements cuts the other.
// JoinGeometry makes the first element the cutting one; SwitchJoinOrder hands the cut to the other.
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace Autodesk.Revit.DB
{
    public static partial class JoinGeometryUtils
    {
        private static readonly ConditionalWeakTable<Document, Dictionary<long, int>> Cutters = new ConditionalWeakTable<Document, Dictionary<long, int>>();

        internal static void SetCutter(Document document, long key, int cutterId)
        {
            var cutters = Cutters.GetOrCreateValue(document);
            var had = cutters.TryGetValue(key, out var old);
            document.Journal(() => { if (had) cutters[key] = old; else cutters.Remove(key); });
            cutters[key] = cutterId;
        }

        public static bool IsCuttingElementInJoin(Document document, Element firstElement, Element secondElement)
        {
            if (!AreElementsJoined(document, firstElement, secondElement)) throw new Exceptions.ArgumentException("The elements are not joined.");
            var key = Document.JoinKey(firstElement.Id.IntegerValue, secondElement.Id.IntegerValue);
            return Cutters.GetOrCreateValue(document).TryGetValue(key, out var cutter) && cutter == firstElement.Id.IntegerValue;
        }

        public static void SwitchJoinOrder(Document document, Element firstElement, Element secondElement)
        {
            if (!AreElementsJoined(document, firstElement, secondElement)) throw new Exceptions.ArgumentException("The elements are not joined.");
            var key = Document.JoinKey(firstElement.Id.IntegerValue, secondElement.Id.IntegerValue);
            var cutter = IsCuttingElementInJoin(document, firstElement, secondElement) ? secondElement : firstElement;
            SetCutter(document, key, cutter.Id.IntegerValue);
        }
    }
}
