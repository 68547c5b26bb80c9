// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Extensible storage: schemas (registered for the session, by GUID) and the entities that elements carry.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace Autodesk.Revit.DB
{
    public partial class Element
    {
        internal Dictionary<Guid, Entity> Entities = new Dictionary<Guid, Entity>();

        public IList<Guid> GetEntitySchemaGuids() => Entities.Keys.ToList();

        /// <summary>A copy of the data this element holds for the schema; an entity without schema when it holds none.</summary>
        public Entity GetEntity(Schema schema)
        {
            if (schema == null) throw new Exceptions.ArgumentNullException(nameof(schema));
            return Entities.TryGetValue(schema.GUID, out var e) ? e.Copy() : new Entity();
        }

        /// <summary>Stores a copy of the entity, replacing what the element held for that schema.</summary>
        public void SetEntity(Entity entity)
        {
            if (entity?.Schema == null) throw new Exceptions.ArgumentException("The entity is not valid.");
            var guid = entity.Schema.GUID;
            Entities.TryGetValue(guid, out var old);
            Document?.Journal(() => { if (old == null) Entities.Remove(guid); else Entities[guid] = old; });
            Entities[guid] = entity.Copy();
        }

        public bool DeleteEntity(Schema schema)
        {
            if (schema == null || !Entities.TryGetValue(schema.GUID, out var old)) return false;
            Document?.Journal(() => Entities[schema.GUID] = old);
            Entities.Remove(schema.GUID);
            return true;
        }
    }
}

namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public enum AccessLevel { Public = 1, Vendor = 2, Application = 3 }
    public enum ContainerType { Simple = 0, Array = 1, Map = 2 }

    public partial class Field
    {
        internal Field(Schema schema, string name, ContainerType container, Type keyType, Type valueType, string doc)
        { Schema = schema; FieldName = name; ContainerType = container; KeyType = keyType; ValueType = valueType; Documentation = doc; }
        public Schema Schema { get; }
        public string FieldName { get; }
        public ContainerType ContainerType { get; }
        public Type KeyType { get; }
        public Type ValueType { get; }
        public string Documentation { get; }
        internal string Signature => FieldName + ":" + ContainerType + ":" + KeyType + ":" + ValueType;
    }

    public partial class Schema
    {
        private static readonly Dictionary<Guid, Schema> Registry = new Dictionary<Guid, Schema>();
        internal readonly List<Field> Fields = new List<Field>();
        internal Schema(Guid guid, string name) { GUID = guid; SchemaName = name; }

        public Guid GUID { get; }
        public string SchemaName { get; }
        public IList<Field> ListFields() => Fields.ToList();
        public Field GetField(string fieldName) => Fields.FirstOrDefault(f => f.FieldName == fieldName);

        public static Schema Lookup(Guid guid) { lock (Registry) return Registry.TryGetValue(guid, out var s) ? s : null; }
        public static IList<Schema> ListSchemas() { lock (Registry) return Registry.Values.ToList(); }

        /// <summary>Removes the schema and the data every open document holds for it; a document with an open
        /// transaction can get that data back by rolling it back.</summary>
        public static void EraseSchemaAndAllEntities(Schema schema, bool overrideWriteAccessWithUserPermission)
        {
            foreach (var doc in ApplicationServices.Application.OpenDocuments())
                foreach (var e in doc.Elements.Values.Where(x => x.Entities.ContainsKey(schema.GUID)).ToList())
                    if (doc.OpenTransaction != null) e.DeleteEntity(schema);
                    else { e.Entities.Remove(schema.GUID); doc.IsModified = true; }
            lock (Registry) Registry.Remove(schema.GUID);
        }

        /// <summary>Registers a schema; one already registered under the GUID is kept when it is the same.</summary>
        internal static Schema Register(Schema s)
        {
            lock (Registry)
            {
                if (Registry.TryGetValue(s.GUID, out var known))
                {
                    if (known.SchemaName == s.SchemaName && known.Fields.Select(f => f.Signature).SequenceEqual(s.Fields.Select(f => f.Signature)))
                        return known;
                    throw new Exceptions.InvalidOperationException("A different schema with this GUID already exists.");
                }
                Registry[s.GUID] = s;
                return s;
            }
        }
    }

    public partial class FieldBuilder
    {
        internal readonly string Name; internal readonly ContainerType Container; internal readonly Type Key, Value;
        internal string Doc = "";
        internal FieldBuilder(string name, ContainerType container, Type key, Type value) { Name = name; Container = container; Key = key; Value = value; }
        public FieldBuilder SetDocumentation(string documentation) { Doc = documentation; return this; }
    }

    public partial class SchemaBuilder
    {
        private readonly Guid _guid;
        private readonly List<FieldBuilder> _fields = new List<FieldBuilder>();
        private string _name = "";

        public SchemaBuilder(Guid guid) { _guid = guid; }
        /// <summary>Access levels are not enforced: every add-in here is the program itself.</summary>
        public SchemaBuilder SetReadAccessLevel(AccessLevel level) => this;
        public SchemaBuilder SetWriteAccessLevel(AccessLevel level) => this;
        public SchemaBuilder SetSchemaName(string name) { _name = name; return this; }
        public FieldBuilder AddSimpleField(string fieldName, Type fieldType) => Add(new FieldBuilder(fieldName, ContainerType.Simple, null, fieldType));
        public FieldBuilder AddArrayField(string fieldName, Type fieldType) => Add(new FieldBuilder(fieldName, ContainerType.Array, null, fieldType));
        public FieldBuilder AddMapField(string fieldName, Type keyType, Type valueType) => Add(new FieldBuilder(fieldName, ContainerType.Map, keyType, valueType));

        private FieldBuilder Add(FieldBuilder f)
        {
            if (string.IsNullOrEmpty(f.Name) || _fields.Any(x => x.Name == f.Name))
                throw new Exceptions.ArgumentException("The field name is empty or already used: " + f.Name);
            _fields.Add(f);
            return f;
        }

        public Schema Finish()
        {
            if (string.IsNullOrEmpty(_name)) throw new Exceptions.InvalidOperationException("The schema has no name.");
            var s = new Schema(_guid, _name);
            foreach (var f in _fields) s.Fields.Add(new Field(s, f.Name, f.Container, f.Key, f.Value, f.Doc));
            return Schema.Register(s);
        }
    }

    /// <summary>Values for the fields of one schema. Maps and arrays are copied in and out.</summary>
    public partial class Entity
    {
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>();
        public Entity() { }
        public Entity(Schema schema) { Schema = schema; }
        public Schema Schema { get; }
        public Guid SchemaGUID => Schema?.GUID ?? Guid.Empty;

        public void Set<FieldType>(Field field, FieldType value) => Set(field?.FieldName, value);
        public void Set<FieldType>(string fieldName, FieldType value)
        {
            var f = Schema?.GetField(fieldName) ?? throw new Exceptions.ArgumentException("The schema has no field " + fieldName + ".");
            Values[f.FieldName] = Clone(value);
        }

        public FieldType Get<FieldType>(Field field) => Get<FieldType>(field?.FieldName);
        public FieldType Get<FieldType>(string fieldName)
        {
            var f = Schema?.GetField(fieldName) ?? throw new Exceptions.ArgumentException("The schema has no field " + fieldName + ".");
            Values.TryGetValue(f.FieldName, out var v);
            if (f.ContainerType == ContainerType.Map)
            {
                var d = v as IDictionary;
                var m = (IDictionary)Activator.CreateInstance(typeof(Dictionary<,>).MakeGenericType(f.KeyType, f.ValueType));
                if (d != null) foreach (DictionaryEntry kv in d) m.Add(kv.Key, kv.Value);
                return (FieldType)m;
            }
            if (f.ContainerType == ContainerType.Array)
            {
                var l = (IList)Activator.CreateInstance(typeof(List<>).MakeGenericType(f.ValueType));
                if (v is IEnumerable items) foreach (var x in items) l.Add(x);
                return (FieldType)l;
            }
            if (v == null && f.ValueType == typeof(string)) return (FieldType)(object)"";
            return v == null ? default : (FieldType)v;
        }

        private static object Clone(object v)
        {
            if (v is IDictionary d) { var copy = new Dictionary<object, object>(); foreach (DictionaryEntry kv in d) copy[kv.Key] = kv.Value; return copy; }
            if (v is IList l) return l.Cast<object>().ToList();
            return v;
        }

        internal Entity Copy()
        {
            var e = new Entity(Schema);
            foreach (var kv in Values) e.Values[kv.Key] = Clone(kv.Value);
            return e;
        }
    }
}
