// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput: prompts are answered by the host's next input line
// (a point x,y[,z]; a number; a string; a selection ALL, W x,y x,y, C x,y x,y or handles; an empty line is Enter).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.StandIn;

namespace Autodesk.AutoCAD.EditorInput
{
    public enum PromptStatus { None = 5000, Modeless = 5027, Other = 5028, OK = 5100, Keyword = -5005, Cancel = -5002, Error = -5001 }

    public abstract partial class PromptOptions
    {
        public string Message { get; set; }
        public bool AppendKeywordsToMessage { get; set; } = true;
        protected PromptOptions(string message) { Message = message; }
    }

    public partial class PromptPointOptions : PromptOptions
    {
        public PromptPointOptions(string message) : base(message) { }
        public bool AllowNone { get; set; }
        public bool UseBasePoint { get; set; }
        public Point3d BasePoint { get; set; }
    }
    public partial class PromptCornerOptions : PromptPointOptions
    {
        public PromptCornerOptions(string message, Point3d basePoint) : base(message) { BasePoint = basePoint; UseBasePoint = true; }
    }
    public partial class PromptDoubleOptions : PromptOptions
    {
        public PromptDoubleOptions(string message) : base(message) { }
        public bool AllowNegative { get; set; } = true;
        public bool AllowZero { get; set; } = true;
        public double DefaultValue { get; set; }
    }
    public partial class PromptStringOptions : PromptOptions
    {
        public PromptStringOptions(string message) : base(message) { }
        public bool AllowSpaces { get; set; } = true;
    }
    public partial class PromptEntityOptions : PromptOptions
    {
        internal readonly List<Type> allowed = new List<Type>();
        public PromptEntityOptions(string message) : base(message) { }
        public string RejectMessage { get; private set; }
        public void SetRejectMessage(string m) => RejectMessage = m;
        /// <summary>
        /// exactMatch is ignored here, so any subclass of an allowed type passes, while AutoCAD
        /// with exactMatch true accepts only that exact class. This stub also does not require
        /// SetRejectMessage to be called first, which AutoCAD enforces by throwing.
        /// </summary>
        public void AddAllowedClass(Type t, bool exactMatch) => allowed.Add(t);
    }
    public partial class PromptSelectionOptions
    {
        public string MessageForAdding { get; set; } = "Select objects";
    }

    public partial class PromptResult
    {
        public PromptStatus Status { get; internal set; }
        public string StringResult { get; internal set; } = "";
        internal PromptResult(PromptStatus s) { Status = s; }
        public override string ToString() => $"({Status},{StringResult})";
    }
    public partial class PromptPointResult : PromptResult { internal PromptPointResult(PromptStatus s, Point3d v) : base(s) { Value = v; } public Point3d Value { get; } }
    public partial class PromptDoubleResult : PromptResult { internal PromptDoubleResult(PromptStatus s, double v) : base(s) { Value = v; } public double Value { get; } }
    public partial class PromptEntityResult : PromptResult
    {
        internal PromptEntityResult(PromptStatus s, ObjectId id) : base(s) { ObjectId = id; }
        public ObjectId ObjectId { get; }
    }
    public partial class PromptSelectionResult
    {
        internal PromptSelectionResult(PromptStatus s, SelectionSet v) { Status = s; Value = v; }
        public PromptStatus Status { get; }
        public SelectionSet Value { get; }
    }

    public partial class SelectedObject
    {
        internal SelectedObject(ObjectId id) { ObjectId = id; }
        public ObjectId ObjectId { get; }
    }

    public partial class SelectionSet : IEnumerable<SelectedObject>
    {
        private readonly List<ObjectId> ids;
        internal SelectionSet(IEnumerable<ObjectId> ids) { this.ids = ids.ToList(); }
        public int Count => ids.Count;
        public ObjectId[] GetObjectIds() => ids.ToArray();
        public SelectedObject this[int i] => new SelectedObject(ids[i]);
        public IEnumerator<SelectedObject> GetEnumerator() => ids.Select(i => new SelectedObject(i)).GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>Filters by entity type (DXF code 0, comma list, * wildcard), layer (8) and colour (62).</summary>
    public partial class SelectionFilter
    {
        private readonly TypedValue[] values;
        public SelectionFilter(TypedValue[] values) { this.values = values; }
        /// <summary>
        /// Only DXF codes 0, 8 and 62 are tested, each as a plain AND. Any other code, including
        /// the -4 operator groups that AutoCAD supports, is passed over and lets the entity
        /// through.
        /// </summary>
        internal bool Accepts(Entity e)
        {
            foreach (var v in values)
            {
                switch ((int)v.TypeCode)
                {
                    case 0: if (!Like(e.DxfName, v.Value?.ToString())) return false; break;
                    case 8: if (!Like(e.Layer, v.Value?.ToString())) return false; break;
                    case 62: if (e.ColorIndex != Convert.ToInt32(v.Value)) return false; break;
                }
            }
            return true;
        }
        private static bool Like(string s, string pattern)
        {
            if (pattern == null) return true;
            foreach (var p in pattern.Split(','))
            {
                var rx = "^" + System.Text.RegularExpressions.Regex.Escape(p.Trim()).Replace("\\*", ".*").Replace("\\?", ".") + "$";
                if (System.Text.RegularExpressions.Regex.IsMatch(s ?? "", rx, System.Text.RegularExpressions.RegexOptions.IgnoreCase)) return true;
            }
            return false;
        }
    }

    public partial class Editor
    {
        private readonly Document doc;
        internal Editor(Document d) { doc = d; }
        public Document Document => doc;

        public void WriteMessage(string message) => Host.Out(message);
        /// <summary>
        /// Returns a view sized to the model-space extents (at least 1 by 1) with no centre set,
        /// rather than the view shown on screen as in AutoCAD. With nothing drawn, it keeps the new
        /// record's defaults.
        /// </summary>
        public ViewTableRecord GetCurrentView()
        {
            var v = new ViewTableRecord();
            try
            {
                var ext = Extents3d.Of(doc.Database.ModelSpaceRecord.Live.SelectMany(e => e.Bounds is Extents3d x ? new[] { x.MinPoint, x.MaxPoint } : new Point3d[0]));
                v.Width = Math.Max(1, ext.MaxPoint.X - ext.MinPoint.X); v.Height = Math.Max(1, ext.MaxPoint.Y - ext.MinPoint.Y);
            }
            catch (Runtime.Exception) { }
            return v;
        }

        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        internal static bool TryPoint(string s, out Point3d p)
        {
            p = Point3d.Origin;
            var parts = s.Split(',');
            if (parts.Length < 2 || parts.Length > 3) return false;
            var v = new double[3];
            for (int i = 0; i < parts.Length; i++) if (!double.TryParse(parts[i].Trim(), NumberStyles.Float, Inv, out v[i])) return false;
            p = new Point3d(v[0], v[1], v[2]);
            return true;
        }

        public PromptPointResult GetPoint(string message) => GetPoint(new PromptPointOptions(message));
        public PromptPointResult GetPoint(PromptPointOptions o)
        {
            while (true)
            {
                var s = Host.Ask(o.Message);
                if (s == null) return new PromptPointResult(o.AllowNone ? PromptStatus.None : PromptStatus.Cancel, Point3d.Origin);
                if (s == Host.CancelToken) return new PromptPointResult(PromptStatus.Cancel, Point3d.Origin);
                if (TryPoint(s, out var p)) return new PromptPointResult(PromptStatus.OK, p);
                Host.Out("Invalid point.");
            }
        }
        public PromptPointResult GetCorner(PromptCornerOptions o) => GetPoint(o);

        public PromptDoubleResult GetDouble(PromptDoubleOptions o)
        {
            while (true)
            {
                var s = Host.Ask(o.Message);
                if (s == null || s == Host.CancelToken) return new PromptDoubleResult(PromptStatus.Cancel, 0);
                if (double.TryParse(s, NumberStyles.Float, Inv, out var v))
                {
                    if (v < 0 && !o.AllowNegative) { Host.Out("Value must be positive."); continue; }
                    if (v == 0 && !o.AllowZero) { Host.Out("Value must be nonzero."); continue; }
                    return new PromptDoubleResult(PromptStatus.OK, v);
                }
                Host.Out("Requires numeric value.");
            }
        }
        /// <summary>
        /// AllowSpaces is not consulted, so the whole input line is the answer, whereas AutoCAD
        /// ends the input at a space when AllowSpaces is false.
        /// </summary>
        public PromptResult GetString(PromptStringOptions o)
        {
            var s = Host.Ask(o.Message);
            if (s == Host.CancelToken) return new PromptResult(PromptStatus.Cancel);
            return new PromptResult(PromptStatus.OK) { StringResult = s ?? "" };
        }

        /// <summary>
        /// The answer is a selection (handles, W, C or ALL) and the first entity found is taken,
        /// rather than an entity picked at a point on screen as in AutoCAD.
        /// </summary>
        public PromptEntityResult GetEntity(PromptEntityOptions o)
        {
            while (true)
            {
                var s = Host.Ask(o.Message);
                if (s == null || s == Host.CancelToken) return new PromptEntityResult(PromptStatus.Cancel, ObjectId.Null);
                var ids = Pick(s, null);
                if (ids == null || ids.Count == 0) { Host.Out("Nothing selected."); continue; }
                var e = (Entity)ids[0].Obj;
                if (o.allowed.Count > 0 && !o.allowed.Any(t => t.IsInstanceOfType(e))) { Host.Out(o.RejectMessage ?? "Object rejected."); continue; }
                return new PromptEntityResult(PromptStatus.OK, ids[0]);
            }
        }

        public PromptSelectionResult GetSelection(SelectionFilter f) => GetSelection(new PromptSelectionOptions(), f);
        public PromptSelectionResult GetSelection(PromptSelectionOptions o) => GetSelection(o, null);
        public PromptSelectionResult GetSelection(PromptSelectionOptions o, SelectionFilter f)
        {
            while (true)
            {
                var s = Host.Ask(o.MessageForAdding);
                if (s == null || s == Host.CancelToken) return new PromptSelectionResult(s == null ? PromptStatus.Error : PromptStatus.Cancel, null);
                var ids = Pick(s, f);
                if (ids == null) { Host.Out("*Invalid selection*"); continue; }
                if (ids.Count == 0) return new PromptSelectionResult(PromptStatus.Error, null);
                Host.Out($"Found {ids.Count}");
                return new PromptSelectionResult(PromptStatus.OK, new SelectionSet(ids));
            }
        }

        private IEnumerable<Entity> Live(SelectionFilter f) => doc.Database.ModelSpaceRecord.Live.Where(e => f == null || f.Accepts(e)).ToList();
        private List<ObjectId> Window(Point3d a, Point3d b, SelectionFilter f, bool crossing)
        {
            double x0 = Math.Min(a.X, b.X), x1 = Math.Max(a.X, b.X), y0 = Math.Min(a.Y, b.Y), y1 = Math.Max(a.Y, b.Y);
            var res = new List<ObjectId>();
            foreach (var e in Live(f))
            {
                if (!(e.Bounds is Extents3d x)) continue;
                bool inside = x.MinPoint.X >= x0 && x.MaxPoint.X <= x1 && x.MinPoint.Y >= y0 && x.MaxPoint.Y <= y1;
                bool touches = x.MaxPoint.X >= x0 && x.MinPoint.X <= x1 && x.MaxPoint.Y >= y0 && x.MinPoint.Y <= y1;
                if (crossing ? touches : inside) res.Add(e.ObjectId);
            }
            return res;
        }
        /// <summary>ALL, W x,y x,y (window), C x,y x,y (crossing) or handles; null when the answer is not a selection.</summary>
        private List<ObjectId> Pick(string s, SelectionFilter f)
        {
            var words = s.Split(new[] { ' ', ';' }, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0) return null;
            if (words[0].Equals("ALL", StringComparison.OrdinalIgnoreCase)) return Live(f).Select(e => e.ObjectId).ToList();
            if ((words[0].Equals("W", StringComparison.OrdinalIgnoreCase) || words[0].Equals("C", StringComparison.OrdinalIgnoreCase)) && words.Length == 3
                && TryPoint(words[1], out var a) && TryPoint(words[2], out var b))
                return Window(a, b, f, words[0].Equals("C", StringComparison.OrdinalIgnoreCase));
            var res = new List<ObjectId>();
            foreach (var w in words.SelectMany(x => x.Split(',')))
            {
                if (!long.TryParse(w, NumberStyles.HexNumber, Inv, out var h)) return null;
                if (doc.Database.objects.TryGetValue(h, out var o) && o is Entity e && !e.IsErased && (f == null || f.Accepts(e))) res.Add(e.ObjectId);
            }
            return res;
        }

        public PromptResult Drag(Jig jig) => jig.Run(this);
    }

}
