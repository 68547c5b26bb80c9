// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 058 CPTCalc calls beyond the other files. Plain in-memory
// behaviour, written from the callers.
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    /// <summary>An ordered array of elements (the beams met at a beam's ends, the boards crossed ...):
    /// Append adds at the end, Size counts, Item reads by index.</summary>
    public class ElementArray : IEnumerable
    {
        readonly List<Element> items = new List<Element>();
        public ElementArray() { }
        public void Append(Element element) => items.Add(element);
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        [System.Runtime.CompilerServices.IndexerName("Item")]
        public Element this[int index] { get => items[index]; set => items[index] = value; }
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}
