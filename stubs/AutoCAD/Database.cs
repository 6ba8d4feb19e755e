// Stand-in for AutoCAD's drawing database (Autodesk.AutoCAD.DatabaseServices): objects with handles, symbol
// tables, block table records holding entities, and transactions that commit or roll back.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum OpenMode { ForRead = 0, ForWrite = 1, ForNotify = 2 }
    public enum DwgVersion { Current = 0, AC1015 = 23, AC1021 = 27, AC1024 = 29, AC1027 = 31, AC1032 = 33, Newest = 33 }

    public partial struct Handle
    {
        public long Value { get; }
        public Handle(long v) { Value = v; }
        public override string ToString() => Value.ToString("X");
    }

    public partial struct ObjectId
    {
        internal DBObject Obj;
        internal ObjectId(DBObject o) { Obj = o; }
        public static ObjectId Null => default(ObjectId);
        public bool IsNull => Obj == null;
        public Handle Handle => Obj == null ? new Handle(0) : Obj.Handle;
        public Database Database => Obj?.Database;
        public static bool operator ==(ObjectId a, ObjectId b) => ReferenceEquals(a.Obj, b.Obj);
        public static bool operator !=(ObjectId a, ObjectId b) => !ReferenceEquals(a.Obj, b.Obj);
        public override bool Equals(object o) => o is ObjectId i && ReferenceEquals(i.Obj, Obj);
        public override int GetHashCode() => Obj == null ? 0 : Obj.GetHashCode();
        public override string ToString() => "(" + Handle + ")";
    }

    public partial class ObjectIdCollection : CollectionBase
    {
        public ObjectIdCollection() { }
        public int Add(ObjectId id) => List.Add(id);
        public ObjectId this[int i] => (ObjectId)List[i];
    }

    public partial class DBObjectCollection : CollectionBase, IDisposable
    {
        public int Add(DBObject o) => List.Add(o);
        public DBObject this[int i] => (DBObject)List[i];
        public void Dispose() { }
    }

    public abstract partial class DBObject : GraphicsInterface.Drawable
    {
        internal Database db;
        internal long handle;
        internal ObjectId ownerId;
        internal bool erased;
        public ObjectId ObjectId => db == null ? ObjectId.Null : new ObjectId(this);
        public Database Database => db;
        public Handle Handle => new Handle(handle);
        public bool IsErased => erased;
        public void Erase() => Erase(true);
        /// <summary>
        /// No open mode is checked, so an object obtained for read can be erased or changed here,
        /// where AutoCAD throws eNotOpenForWrite.
        /// </summary>
        public void Erase(bool erasing) { Touch(); erased = erasing; }
        public void UpgradeOpen() => Touch();
        /// <summary>Records the object's state in the running transaction before it is changed.</summary>
        protected internal void Touch() => db?.TransactionManager.TopTransaction?.Snapshot(this);
        /// <summary>A copy of this object, not in any database.</summary>
        public virtual object Clone()
        {
            var c = Copy();
            c.db = null; c.handle = 0; c.ownerId = ObjectId.Null; c.erased = false;
            return c;
        }
        /// <summary>Member-wise copy that owns its own lists.</summary>
        internal DBObject Copy()
        {
            var c = (DBObject)MemberwiseClone();
            c.CopyData();
            return c;
        }
        /// <summary>Deep-copies the mutable members after MemberwiseClone.</summary>
        protected virtual void CopyData() { }
        internal void RestoreFrom(DBObject snap)
        {
            for (var t = GetType(); t != null && t != typeof(object); t = t.BaseType)
                foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                    f.SetValue(this, f.GetValue(snap));
        }
    }

    public abstract partial class SymbolTableRecord : DBObject
    {
        private string name = "";
        public string Name { get => name; set { Touch(); name = value; } }
    }

    public abstract partial class SymbolTable : DBObject, IEnumerable
    {
        internal readonly List<SymbolTableRecord> records = new List<SymbolTableRecord>();
        private SymbolTableRecord Find(string name) => records.FirstOrDefault(r => !r.IsErased && string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Has(string name) => Find(name) != null;
        public ObjectId this[string name]
        {
            get
            {
                var r = Find(name);
                if (r == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound");
                return r.ObjectId;
            }
        }
        public ObjectId Add(SymbolTableRecord rec)
        {
            if (string.IsNullOrEmpty(rec.Name) || Has(rec.Name)) throw new Runtime.Exception(ErrorStatus.DuplicateKey, "eDuplicateRecordName");
            db.AddObject(rec, ObjectId);
            records.Add(rec);
            return rec.ObjectId;
        }
        public IEnumerator GetEnumerator() => records.Where(r => !r.IsErased).Select(r => r.ObjectId).ToList().GetEnumerator();
    }

    public partial class BlockTable : SymbolTable { }
    public partial class LayerTable : SymbolTable { }
    public partial class LinetypeTable : SymbolTable { }
    public partial class TextStyleTable : SymbolTable { }
    public partial class DimStyleTable : SymbolTable { }
    public partial class RegAppTable : SymbolTable { }
    public partial class ViewTable : SymbolTable { }

    public partial class BlockTableRecord : SymbolTableRecord, IEnumerable
    {
        public const string ModelSpace = "*Model_Space";
        public const string PaperSpace = "*Paper_Space";
        internal readonly List<Entity> entities = new List<Entity>();
        public Point3d Origin { get; set; }
        /// <summary>
        /// Any name starting with * counts as a layout, so anonymous blocks such as *U2 do too; in
        /// AutoCAD only blocks that own a layout report IsLayout.
        /// </summary>
        public bool IsLayout => Name.StartsWith("*");
        public ObjectId AppendEntity(Entity e)
        {
            if (db == null) throw new Runtime.Exception(ErrorStatus.NotInDatabase, "eNoDatabase");
            db.AddObject(e, ObjectId);
            entities.Add(e);
            return e.ObjectId;
        }
        public IEnumerator GetEnumerator() => entities.Where(e => !e.IsErased).Select(e => e.ObjectId).ToList().GetEnumerator();
        internal IEnumerable<Entity> Live => entities.Where(e => !e.IsErased);
    }

    public partial class LayerTableRecord : SymbolTableRecord
    {
        public Colors.Color Color { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7);
        public LineWeight LineWeight { get; set; } = LineWeight.ByLineWeightDefault;
    }

    public partial class LinetypeTableRecord : SymbolTableRecord
    {
    }

    public partial class TextStyleTableRecord : SymbolTableRecord { }

    public partial class ViewTableRecord : SymbolTableRecord
    {
        public double Width { get; set; } = 1000;
        public double Height { get; set; } = 600;
    }

    public partial class TransactionManager
    {
        private readonly Database db;
        internal readonly List<Transaction> stack = new List<Transaction>();
        internal TransactionManager(Database d) { db = d; }
        public Transaction StartTransaction() { var t = new Transaction(this, db); stack.Add(t); return t; }
        public Transaction TopTransaction => stack.Count == 0 ? null : stack[stack.Count - 1];
        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false);
        /// <summary>
        /// Works with no transaction running and returns the object untracked; AutoCAD's
        /// transaction manager throws eNoActiveTransactions in that case.
        /// </summary>
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased)
        {
            if (id.IsNull) throw new Runtime.Exception(ErrorStatus.NullObjectId, "eNullObjectId");
            if (id.Obj.IsErased && !openErased) throw new Runtime.Exception(ErrorStatus.WasErased, "eWasErased");
            if (mode == OpenMode.ForWrite) TopTransaction?.Snapshot(id.Obj);
            return id.Obj;
        }
        public void AddNewlyCreatedDBObject(DBObject o, bool add) => TopTransaction?.AddNewlyCreatedDBObject(o, add);
    }

    public partial class Transaction : DisposableWrapper
    {
        private readonly Database db;
        internal readonly TransactionManager mgr;
        internal readonly List<DBObject> added = new List<DBObject>();
        internal readonly Dictionary<DBObject, DBObject> snapshots = new Dictionary<DBObject, DBObject>();
        private bool done;
        internal Transaction(TransactionManager m, Database d) { mgr = m; db = d; }
        public TransactionManager TransactionManager => mgr;
        public DBObject GetObject(ObjectId id, OpenMode mode) => mgr.GetObject(id, mode, false);
        /// <summary>
        /// Passing true does nothing here, since the object was already recorded when a table or
        /// block record added it under the running transaction; AutoCAD needs this call for a new
        /// object to be tracked at all.
        /// </summary>
        public void AddNewlyCreatedDBObject(DBObject o, bool add)
        {
            if (!add && o.db != null) { o.erased = true; db.RemoveObject(o); }
        }
        internal void Added(DBObject o) => added.Add(o);
        internal void Snapshot(DBObject o)
        {
            if (done || o.db == null || added.Contains(o) || snapshots.ContainsKey(o)) return;
            snapshots[o] = o.Copy();
        }
        public void Commit()
        {
            if (done) return;
            done = true;
            mgr.stack.Remove(this);
            var parent = mgr.TopTransaction;
            if (parent == null) return;
            parent.added.AddRange(added);                 // an outer abort still undoes what this one did
            foreach (var kv in snapshots) if (!parent.snapshots.ContainsKey(kv.Key) && !parent.added.Contains(kv.Key)) parent.snapshots[kv.Key] = kv.Value;
        }
        public void Abort()
        {
            if (done) return;
            done = true;
            mgr.stack.Remove(this);
            foreach (var o in Enumerable.Reverse(added)) db.RemoveObject(o);
            foreach (var kv in snapshots) kv.Key.RestoreFrom(kv.Value);
        }
        public override void Dispose() { if (!done) Abort(); base.Dispose(); }
    }

    public partial class Database : DisposableWrapper
    {
        private long nextHandle = 0x20;
        internal readonly Dictionary<long, DBObject> objects = new Dictionary<long, DBObject>();
        public TransactionManager TransactionManager { get; }
        public ObjectId BlockTableId { get; private set; }
        public ObjectId LayerTableId { get; private set; }
        public ObjectId LinetypeTableId { get; private set; }
        public ObjectId TextStyleTableId { get; private set; }
        public ObjectId DimStyleTableId { get; private set; }
        public ObjectId Textstyle { get; set; }
        public ObjectId Dimstyle { get; set; }
        public ObjectId CurrentSpaceId { get; private set; }
        public Point3d Insbase { get; set; }
        public DwgVersion LastSavedAsVersion { get; internal set; } = DwgVersion.Current;

        public Database() : this(true, true) { }
        /// <summary>
        /// Both flags are ignored and the default tables and records are always built; in AutoCAD,
        /// passing false for buildDefaultDrawing gives an empty database meant to be read from a
        /// file.
        /// </summary>
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager(this);
            BlockTableId = AddObject(new BlockTable(), ObjectId.Null);
            LayerTableId = AddObject(new LayerTable(), ObjectId.Null);
            LinetypeTableId = AddObject(new LinetypeTable(), ObjectId.Null);
            TextStyleTableId = AddObject(new TextStyleTable(), ObjectId.Null);
            DimStyleTableId = AddObject(new DimStyleTable(), ObjectId.Null);
            AddObject(new RegAppTable(), ObjectId.Null);
            AddObject(new ViewTable(), ObjectId.Null);
            var bt = (BlockTable)BlockTableId.Obj;
            CurrentSpaceId = bt.Add(new BlockTableRecord { Name = BlockTableRecord.ModelSpace });
            bt.Add(new BlockTableRecord { Name = BlockTableRecord.PaperSpace });
            ((LayerTable)LayerTableId.Obj).Add(new LayerTableRecord { Name = "0" });
            var lt = (LinetypeTable)LinetypeTableId.Obj;
            lt.Add(new LinetypeTableRecord { Name = "ByLayer" });
            lt.Add(new LinetypeTableRecord { Name = "ByBlock" });
            lt.Add(new LinetypeTableRecord { Name = "Continuous" });
            Textstyle = ((TextStyleTable)TextStyleTableId.Obj).Add(new TextStyleTableRecord { Name = "Standard" });
            Dimstyle = ((DimStyleTable)DimStyleTableId.Obj).Add(new DimStyleTableRecord { Name = "Standard" });
        }

        internal ObjectId AddObject(DBObject o, ObjectId owner)
        {
            if (o.db == this) return o.ObjectId;
            o.db = this;
            o.handle = nextHandle++;
            o.ownerId = owner;
            objects[o.handle] = o;
            TransactionManager.TopTransaction?.Added(o);
            return o.ObjectId;
        }
        internal void RemoveObject(DBObject o)
        {
            objects.Remove(o.handle);
            if (o.ownerId.Obj is BlockTableRecord btr && o is Entity e) btr.entities.Remove(e);
            if (o.ownerId.Obj is SymbolTable st && o is SymbolTableRecord r) st.records.Remove(r);
            o.db = null;
        }
        internal BlockTableRecord ModelSpaceRecord => (BlockTableRecord)((BlockTable)BlockTableId.Obj)[BlockTableRecord.ModelSpace].Obj;
        internal T Table<T>() where T : SymbolTable => objects.Values.OfType<T>().First();
        internal long HandleSeed { get => nextHandle; set => nextHandle = Math.Max(nextHandle, value); }
    }
}
