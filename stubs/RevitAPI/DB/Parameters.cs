// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Parameters: named values on an element, read and set through the document's transactions.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum StorageType { None = 0, Integer = 1, Double = 2, String = 3, ElementId = 4 }

    /// <summary>What kind of value a parameter holds (the pre-2021 unit system).</summary>
    public enum ParameterType { Invalid = 0, Text = 1, Integer = 2, Number = 3, Length = 4, Area = 5, Volume = 6, Angle = 7, YesNo = 10 }

    public abstract partial class Definition
    {
        public string Name { get => HostName(); internal set => _name = value; }   // Parameters.ChineseNames.cs
        public ParameterType ParameterType { get; internal set; }
    }

    public partial class InternalDefinition : Definition
    {
        public BuiltInParameter BuiltInParameter { get; internal set; } = BuiltInParameter.INVALID;
    }

    /// <summary>One value of an element. A built-in parameter is keyed by <see cref="BuiltInParameter"/>, any other by
    /// its name. Setting one changes the document, so it needs an open transaction.</summary>
    public partial class Parameter
    {
        private object _value;
        private readonly Func<object> _get;   // a parameter that shows part of the element's own state
        private readonly Action<object> _set;

        internal Parameter(Element owner, string name, BuiltInParameter bip, StorageType storage, ParameterType type, object value,
                           bool readOnly = false, Func<object> get = null, Action<object> set = null)
        {
            Element = owner;
            Definition = new InternalDefinition { Name = name, ParameterType = type, BuiltInParameter = bip };
            StorageType = storage;
            _value = value;
            IsReadOnly = readOnly;
            _get = get; _set = set;
        }

        public Element Element { get; }
        public Definition Definition { get; }
        public StorageType StorageType { get; }
        public bool IsReadOnly { get; }
        public ElementId Id => new ElementId(((InternalDefinition)Definition).BuiltInParameter == BuiltInParameter.INVALID
            ? Definition.Name.GetHashCode() & 0x3FFFFFFF : (int)((InternalDefinition)Definition).BuiltInParameter);
        internal BuiltInParameter BuiltIn => ((InternalDefinition)Definition).BuiltInParameter;

        internal object Value => _get != null ? _get() : _value;

        public double AsDouble() => Value is double d ? d : Value is int i ? i : 0.0;
        public int AsInteger() => Value is int i ? i : 0;
        public string AsString() => StorageType == StorageType.String ? (string)Value : null;
        public ElementId AsElementId() => Value as ElementId ?? ElementId.InvalidElementId;

        public bool Set(double value) => Assign(StorageType.Double, value);
        public bool Set(int value) => StorageType == StorageType.Double ? Assign(StorageType.Double, (double)value) : Assign(StorageType.Integer, value);
        public bool Set(string value) => Assign(StorageType.String, value);
        public bool Set(ElementId value) => Assign(StorageType.ElementId, value);

        private bool Assign(StorageType kind, object value)
        {
            if (IsReadOnly) throw new Exceptions.InvalidOperationException("The parameter is read-only.");
            if (kind != StorageType) throw new Exceptions.InvalidOperationException("The parameter's storage type is " + StorageType + ".");
            Element?.Document?.Journal(Undo());
            if (_set != null) _set(value); else _value = value;
            return true;
        }
        private Action Undo() { var old = Value; return () => { if (_set != null) _set(old); else _value = old; }; }

        /// <summary>Sets the value while a document is being built (no transaction).</summary>
        internal void Load(object value) { if (_set != null) _set(value); else _value = value; }
    }

    public partial class ParameterSet : IEnumerable
    {
        internal readonly List<Parameter> Items = new List<Parameter>();
        public int Size => Items.Count;
        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    /// <summary>The parameters of one element, in the order they were added.</summary>
    internal partial class ParameterStore
    {
        internal readonly List<Parameter> Items = new List<Parameter>();
        internal Parameter Find(BuiltInParameter bip) => bip == BuiltInParameter.INVALID ? null : Items.FirstOrDefault(p => p.BuiltIn == bip || ((int)bip > 0 && p.Id.IntegerValue == (int)bip));  // a positive value: the id of a parameter of the program's own (013)
        internal Parameter Find(string name) => Items.FirstOrDefault(p => p.Definition.Name == name);
        internal Parameter Add(Parameter p)
        {
            Items.RemoveAll(q => (p.BuiltIn != BuiltInParameter.INVALID && q.BuiltIn == p.BuiltIn) ||
                                 (p.BuiltIn == BuiltInParameter.INVALID && q.BuiltIn == BuiltInParameter.INVALID && q.Definition.Name == p.Definition.Name));
            Items.Add(p);
            return p;
        }
    }
}
