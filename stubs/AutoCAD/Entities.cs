// Stand-in for AutoCAD's entities (Autodesk.AutoCAD.DatabaseServices): their geometry is computed for real
// (lengths, extents, transforms, offsets, intersections) from line and arc pieces.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum Intersect { OnBothOperands = 0, ExtendThis = 1, ExtendArgument = 2, ExtendBoth = 3 }
    public enum LineWeight { ByLayer = -1, ByBlock = -2, ByLineWeightDefault = -3, LineWeight000 = 0, LineWeight005 = 5, LineWeight009 = 9, LineWeight013 = 13, LineWeight015 = 15, LineWeight018 = 18, LineWeight020 = 20, LineWeight025 = 25, LineWeight030 = 30, LineWeight035 = 35, LineWeight040 = 40, LineWeight050 = 50, LineWeight053 = 53, LineWeight060 = 60, LineWeight070 = 70, LineWeight080 = 80, LineWeight090 = 90, LineWeight100 = 100, LineWeight106 = 106, LineWeight120 = 120, LineWeight140 = 140, LineWeight158 = 158, LineWeight200 = 200, LineWeight211 = 211 }
    public enum AttachmentPoint { TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9 }
    public enum SegmentType { Line = 0, Arc = 1, Coincident = 2, Point = 3, Empty = 4 }

    public partial struct Extents3d
    {
        public Point3d MinPoint { get; private set; }
        public Point3d MaxPoint { get; private set; }
        public Extents3d(Point3d min, Point3d max) { MinPoint = min; MaxPoint = max; }
        public void AddPoint(Point3d p)
        {
            MinPoint = new Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z));
            MaxPoint = new Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z));
        }
        internal static Extents3d Of(IEnumerable<Point3d> pts)
        {
            var list = pts.ToList();
            if (list.Count == 0) throw new Runtime.Exception(ErrorStatus.InvalidExtents, "eInvalidExtents");
            var e = new Extents3d(list[0], list[0]);
            foreach (var p in list) e.AddPoint(p);
            return e;
        }
    }

    /// <summary>A straight or circular piece of a curve (in the XY plane for arcs).</summary>
    internal sealed partial class Piece
    {
        public Point3d A, B;            // ends
        public bool IsArc;
        public Point3d C;               // arc centre
        public double R, A0, Sweep;     // start angle, signed sweep (ccw > 0)
        public static Piece Line(Point3d a, Point3d b) => new Piece { A = a, B = b };
        public static Piece Arc(Point3d c, double r, double a0, double sweep) => new Piece
        {
            IsArc = true, C = c, R = r, A0 = a0, Sweep = sweep,
            A = new Point3d(c.X + r * Math.Cos(a0), c.Y + r * Math.Sin(a0), c.Z),
            B = new Point3d(c.X + r * Math.Cos(a0 + sweep), c.Y + r * Math.Sin(a0 + sweep), c.Z)
        };
        public double Length => IsArc ? Math.Abs(Sweep) * R : A.DistanceTo(B);
        public Point3d At(double t) => IsArc
            ? new Point3d(C.X + R * Math.Cos(A0 + Sweep * t), C.Y + R * Math.Sin(A0 + Sweep * t), C.Z)
            : A + (B - A) * t;
        public IEnumerable<Point3d> ExtentPoints()
        {
            yield return A; yield return B;
            if (!IsArc) yield break;
            for (int k = -8; k <= 8; k++)
            {
                double ang = k * Math.PI / 2;
                if (OnSweep(ang)) yield return new Point3d(C.X + R * Math.Cos(ang), C.Y + R * Math.Sin(ang), C.Z);
            }
        }
        /// <summary>Is the absolute angle within the swept range?</summary>
        public bool OnSweep(double ang)
        {
            if (Math.Abs(Sweep) >= 2 * Math.PI - 1e-12) return true;
            double d = Sweep >= 0 ? ang - A0 : A0 - ang;
            d %= 2 * Math.PI; if (d < 0) d += 2 * Math.PI;
            return d <= Math.Abs(Sweep) + 1e-9 || d >= 2 * Math.PI - 1e-9;
        }
        public double ParamOf(Point3d p)
        {
            if (!IsArc) { var d = B - A; double l2 = d.DotProduct(d); return l2 == 0 ? 0 : (p - A).DotProduct(d) / l2; }
            double ang = Math.Atan2(p.Y - C.Y, p.X - C.X);
            double x = Sweep >= 0 ? ang - A0 : A0 - ang;
            x %= 2 * Math.PI; if (x < 0) x += 2 * Math.PI;
            if (x > Math.Abs(Sweep) + 1e-9 && x > Math.PI + Math.Abs(Sweep) / 2) x -= 2 * Math.PI;
            return Sweep == 0 ? 0 : x / Math.Abs(Sweep);
        }
        public Point3d Closest(Point3d p, bool extend)
        {
            double t = ParamOf(p);
            if (!IsArc) return At(extend ? t : Math.Max(0, Math.Min(1, t)));
            var ang = Math.Atan2(p.Y - C.Y, p.X - C.X);
            var onCircle = new Point3d(C.X + R * Math.Cos(ang), C.Y + R * Math.Sin(ang), C.Z);
            if (extend || OnSweep(ang)) return onCircle;
            return p.DistanceTo(A) <= p.DistanceTo(B) ? A : B;
        }
    }

    public abstract partial class Entity : DBObject
    {
        private string layer = "0";
        private Color color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
        private string linetype = "ByLayer";
        public string Layer { get => layer; set { Touch(); layer = value; } }
        public Color Color { get => color; set { Touch(); color = value; } }
        public int ColorIndex { get => color.ColorIndex; set { Touch(); color = Color.FromColorIndex(ColorMethod.ByAci, (short)value); } }
        public string Linetype { get => linetype; set { Touch(); linetype = value; } }
        public double LinetypeScale { get; set; } = 1;
        public LineWeight LineWeight { get; set; } = LineWeight.ByLayer;

        /// <summary>
        /// Does nothing here, whereas AutoCAD sets the entity's layer, colour, linetype, linetype
        /// scale, line weight and similar properties from the drawing's current settings.
        /// </summary>
        public void SetDatabaseDefaults() { }
        public void SetPropertiesFrom(Entity e)
        {
            Touch();
            layer = e.layer; color = e.color; linetype = e.linetype; LinetypeScale = e.LinetypeScale; LineWeight = e.LineWeight;
        }

        /// <summary>The pieces of the entity's outline; entities without an outline give none.</summary>
        internal virtual IEnumerable<Piece> Pieces() => Enumerable.Empty<Piece>();
        internal virtual IEnumerable<Point3d> ExtentPoints() => Pieces().SelectMany(p => p.ExtentPoints());
        public virtual Extents3d GeometricExtents => Extents3d.Of(ExtentPoints());
        public Extents3d? Bounds { get { try { return GeometricExtents; } catch (Runtime.Exception) { return null; } } }

        /// <summary>Applies the transform to the geometry (each type moves its own points).</summary>
        public void TransformBy(Matrix3d m) { Touch(); Transform(m); }
        protected abstract void Transform(Matrix3d m);
        public virtual Entity GetTransformedCopy(Matrix3d m) { var c = (Entity)Clone(); c.Transform(m); return c; }

        /// <summary>
        /// Entities without pieces add nothing, so an MText explodes to an empty result here,
        /// unlike AutoCAD, where it gives DBText objects.
        /// </summary>
        public virtual void Explode(DBObjectCollection result)
        {
            foreach (var p in Pieces())
            {
                Entity e = p.IsArc
                    ? (Entity)new Arc(p.C, p.R, p.Sweep >= 0 ? p.A0 : p.A0 + p.Sweep, p.Sweep >= 0 ? p.A0 + p.Sweep : p.A0)
                    : new Line(p.A, p.B);
                e.SetPropertiesFrom(this);
                result.Add(e);
            }
        }

        public void IntersectWith(Entity other, Intersect type, Point3dCollection points, IntPtr thisGsMarker, IntPtr otherGsMarker)
        {
            var mine = Pieces().ToList(); var theirs = other.Pieces().ToList();
            bool extThis = (type == Intersect.ExtendThis || type == Intersect.ExtendBoth) && this is Curve c && !c.Closed && mine.Count == 1;
            bool extOther = (type == Intersect.ExtendArgument || type == Intersect.ExtendBoth) && other is Curve o && !o.Closed && theirs.Count == 1;
            foreach (var a in mine)
                foreach (var b in theirs)
                    foreach (var p in Geo.Intersections(a, extThis, b, extOther))
                        if (!points.Contains(p)) points.Add(p);
        }

        internal static string DxfNameOf(Type t)
        {
            for (; t != null; t = t.BaseType)
                switch (t.Name)
                {
                    case "Line": return "LINE";
                    case "Polyline": return "LWPOLYLINE";
                    case "Arc": return "ARC";
                    case "Circle": return "CIRCLE";
                    case "Spline": return "SPLINE";
                    case "MText": return "MTEXT";
                    case "DBText": return "TEXT";
                    case "Dimension": return "DIMENSION";
                    case "BlockReference": return "INSERT";
                    case "Table": return "ACAD_TABLE";
                    case "Leader": return "LEADER";
                    case "SweptSurface": return "SURFACE";
                }
            return "ENTITY";
        }
        public string DxfName => DxfNameOf(GetType());
        internal virtual string Describe() => Bounds is Extents3d x ? $"extents {x.MinPoint} {x.MaxPoint}" : "";
    }

    public abstract partial class Curve : Entity
    {
        internal abstract List<Piece> Path();
        internal override IEnumerable<Piece> Pieces() => Path();
        public virtual bool Closed { get; set; }
        public virtual Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public virtual Point3d StartPoint { get { var p = Path(); return p.Count == 0 ? Point3d.Origin : p[0].A; } set { } }
        public virtual Point3d EndPoint { get { var p = Path(); return p.Count == 0 ? Point3d.Origin : p[p.Count - 1].B; } set { } }
        /// <summary>Parameters run 0..n over the pieces unless a type says otherwise.</summary>
        public virtual double StartParam => 0;
        public virtual double EndParam => Path().Count;
        internal virtual (int piece, double t) Locate(double param)
        {
            var p = Path(); int n = p.Count;
            if (n == 0) return (-1, 0);
            double rel = (param - StartParam) / (EndParam - StartParam) * n;
            int i = Math.Max(0, Math.Min(n - 1, (int)Math.Floor(rel)));
            return (i, rel - i);
        }
        internal virtual double ParamOf(int piece, double t) => StartParam + (piece + t) / Path().Count * (EndParam - StartParam);
        public Point3d GetPointAtParameter(double param)
        {
            var (i, t) = Locate(param);
            if (i < 0) return StartPoint;
            return Path()[i].At(t);
        }
        public double GetDistanceAtParameter(double param)
        {
            var (i, t) = Locate(param); var p = Path();
            double d = 0; for (int k = 0; k < i; k++) d += p[k].Length;
            return i < 0 ? 0 : d + p[i].Length * t;
        }
        public double GetParameterAtDistance(double dist)
        {
            var p = Path(); double d = 0;
            for (int k = 0; k < p.Count; k++)
            {
                if (dist <= d + p[k].Length + 1e-12 || k == p.Count - 1) return ParamOf(k, p[k].Length == 0 ? 0 : (dist - d) / p[k].Length);
                d += p[k].Length;
            }
            return StartParam;
        }
        public Point3d GetPointAtDist(double dist) => GetPointAtParameter(GetParameterAtDistance(dist));
        public Point3d GetClosestPointTo(Point3d pt, bool extend)
        {
            var p = Path();
            if (p.Count == 1) return p[0].Closest(pt, extend);
            return p.Select(q => q.Closest(pt, false)).OrderBy(q => q.DistanceTo(pt)).FirstOrDefault();
        }
        public virtual double Area => Math.Abs(Geo.SignedArea(Path()));
        /// <summary>
        /// Curves that do not override this, such as Spline, throw eNotApplicable here, whereas
        /// AutoCAD computes offset curves for splines.
        /// </summary>
        public virtual DBObjectCollection GetOffsetCurves(double offsetDist) => throw new Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable");
        /// <summary>
        /// A Spline keeps its direction here, unlike AutoCAD, which reverses it.
        /// </summary>
        public virtual void ReverseCurve() { }
        public virtual double GetLength() => Path().Sum(p => p.Length);
    }

    public partial class Line : Curve
    {
        private Point3d a, b;
        public Line() { }
        public Line(Point3d start, Point3d end) { a = start; b = end; }
        public override Point3d StartPoint { get => a; set { Touch(); a = value; } }
        public override Point3d EndPoint { get => b; set { Touch(); b = value; } }
        public double Length => a.DistanceTo(b);
        public double Angle { get { double t = Math.Atan2(b.Y - a.Y, b.X - a.X); return t < 0 ? t + 2 * Math.PI : t; } }
        public double Thickness { get; set; }
        public override double EndParam => Length;
        internal override (int, double) Locate(double param) => (0, Length == 0 ? 0 : param / Length);
        internal override double ParamOf(int piece, double t) => t * Length;
        internal override List<Piece> Path() => new List<Piece> { Piece.Line(a, b) };
        protected override void Transform(Matrix3d m) { a = m.Apply(a); b = m.Apply(b); }
        /// <summary>Positive distances offset to the right of the direction of travel.</summary>
        public override DBObjectCollection GetOffsetCurves(double d)
        {
            var n = Geo.Right(b - a) * d;
            var l = (Line)Clone(); l.a = a + n; l.b = b + n;
            return new DBObjectCollection { l };
        }
        public override void ReverseCurve() { Touch(); var t = a; a = b; b = t; }
    }

    public partial class Circle : Curve
    {
        private Point3d c; private double r;
        public Circle() { }
        public Circle(Point3d center, Vector3d normal, double radius) { c = center; r = radius; Normal = normal; }
        public Point3d Center { get => c; set { Touch(); c = value; } }
        public double Radius { get => r; set { Touch(); r = value; } }
        public double Circumference => 2 * Math.PI * r;
        public double Thickness { get; set; }
        public override bool Closed { get => true; set { } }
        public override double EndParam => 2 * Math.PI;
        internal override (int, double) Locate(double param) => (0, param / (2 * Math.PI));
        internal override double ParamOf(int piece, double t) => t * 2 * Math.PI;
        internal override List<Piece> Path() => new List<Piece> { Piece.Arc(c, r, 0, 2 * Math.PI) };
        public override double Area => Math.PI * r * r;
        /// <summary>
        /// Only the centre moves and the radius scales, while the normal is left as it is, so a
        /// rotation out of the XY plane does not tilt the circle as it would in AutoCAD.
        /// </summary>
        protected override void Transform(Matrix3d m) { c = m.Apply(c); r *= m.GetScale(); }
        public override DBObjectCollection GetOffsetCurves(double d)
        {
            var o = (Circle)Clone(); o.r = r + d;
            return new DBObjectCollection { o };
        }
    }

    public partial class Arc : Curve
    {
        private Point3d c; private double r, a0, a1;
        public Arc() { }
        public Arc(Point3d center, double radius, double startAngle, double endAngle) { c = center; r = radius; a0 = startAngle; a1 = endAngle; }
        public Arc(Point3d center, Vector3d normal, double radius, double startAngle, double endAngle) : this(center, radius, startAngle, endAngle) { Normal = normal; }
        public Point3d Center { get => c; set { Touch(); c = value; } }
        public double Radius { get => r; set { Touch(); r = value; } }
        public double StartAngle { get => a0; set { Touch(); a0 = value; } }
        public double EndAngle { get => a1; set { Touch(); a1 = value; } }
        public double TotalAngle { get { double s = a1 - a0; s %= 2 * Math.PI; if (s <= 0) s += 2 * Math.PI; return s; } }
        public double Length => r * TotalAngle;
        public double Thickness { get; set; }
        public override double StartParam => a0;
        public override double EndParam => a0 + TotalAngle;
        internal override (int, double) Locate(double param) => (0, (param - a0) / TotalAngle);
        internal override double ParamOf(int piece, double t) => a0 + t * TotalAngle;
        internal override List<Piece> Path() => new List<Piece> { Piece.Arc(c, r, a0, TotalAngle) };
        protected override void Transform(Matrix3d m)
        {
            var p = Path()[0]; var s = m.Apply(p.A); var e = m.Apply(p.B);
            c = m.Apply(c); r *= m.GetScale();
            bool mirrored = m.Determinant3 < 0;
            double sa = Math.Atan2(s.Y - c.Y, s.X - c.X), ea = Math.Atan2(e.Y - c.Y, e.X - c.X);
            if (mirrored) { a0 = ea; a1 = sa; } else { a0 = sa; a1 = ea; }
        }
        public override DBObjectCollection GetOffsetCurves(double d)
        {
            var o = (Arc)Clone(); o.r = r + d;
            return new DBObjectCollection { o };
        }
    }

    public partial class Polyline : Curve
    {
        private struct Vertex { public Point2d P; public double Bulge, Sw, Ew; }
        private List<Vertex> v = new List<Vertex>();
        private bool closed;
        public Polyline() { }
        public Polyline(int vertices) { }
        protected override void CopyData() { v = new List<Vertex>(v); }
        public int NumberOfVertices => v.Count;
        public override bool Closed { get => closed; set { Touch(); closed = value; } }
        public double Elevation { get; set; }
        public double Thickness { get; set; }
        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth)
        {
            Touch();
            v.Insert(index, new Vertex { P = pt, Bulge = bulge, Sw = startWidth, Ew = endWidth });
        }
        private void Check(int i) { if (i < 0 || i >= v.Count) throw new Runtime.Exception(ErrorStatus.InvalidIndex, "eInvalidIndex"); }
        public Point2d GetPoint2dAt(int i) { Check(i); return v[i].P; }
        public Point3d GetPoint3dAt(int i) { Check(i); return new Point3d(v[i].P.X, v[i].P.Y, Elevation); }
        public void SetPointAt(int i, Point2d p) { Check(i); Touch(); var x = v[i]; x.P = p; v[i] = x; }
        public double GetBulgeAt(int i) { Check(i); return v[i].Bulge; }
        public void SetBulgeAt(int i, double b) { Check(i); Touch(); var x = v[i]; x.Bulge = b; v[i] = x; }
        public double GetStartWidthAt(int i) { Check(i); return v[i].Sw; }
        public double GetEndWidthAt(int i) { Check(i); return v[i].Ew; }
        private int Segments => closed ? v.Count : Math.Max(0, v.Count - 1);
        public SegmentType GetSegmentType(int i)
        {
            if (v.Count == 0) return SegmentType.Empty;
            if (v.Count == 1) return SegmentType.Point;
            if (i >= Segments) return SegmentType.Empty;
            var a = v[i].P; var b = v[(i + 1) % v.Count].P;
            if (a.IsEqualTo(b)) return SegmentType.Coincident;
            return v[i].Bulge != 0 ? SegmentType.Arc : SegmentType.Line;
        }
        public CircularArc2d GetArcSegment2dAt(int i)
        {
            if (GetSegmentType(i) != SegmentType.Arc) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput");
            return CircularArc2d.FromBulge(v[i].P, v[(i + 1) % v.Count].P, v[i].Bulge);
        }
        internal Piece PieceAt(int i)
        {
            var a = v[i]; var b = v[(i + 1) % v.Count];
            if (a.Bulge == 0 || a.P.IsEqualTo(b.P)) return Piece.Line(new Point3d(a.P.X, a.P.Y, Elevation), new Point3d(b.P.X, b.P.Y, Elevation));
            var arc = CircularArc2d.FromBulge(a.P, b.P, a.Bulge);
            return Piece.Arc(new Point3d(arc.Center.X, arc.Center.Y, Elevation), arc.Radius, arc.StartAngle, 4 * Math.Atan(a.Bulge));
        }
        internal override List<Piece> Path()
        {
            var list = new List<Piece>();
            for (int i = 0; i < Segments; i++) list.Add(PieceAt(i));
            return list;
        }
        internal override IEnumerable<Point3d> ExtentPoints() => v.Count == 1 ? new[] { GetPoint3dAt(0) } : base.ExtentPoints();
        public override double EndParam => closed ? v.Count : Math.Max(0, v.Count - 1);
        internal override (int, double) Locate(double param)
        {
            int n = Segments; if (n == 0) return (-1, 0);
            int i = Math.Max(0, Math.Min(n - 1, (int)Math.Floor(param)));
            return (i, param - i);
        }
        internal override double ParamOf(int piece, double t) => piece + t;
        public override Point3d StartPoint { get => v.Count == 0 ? Point3d.Origin : GetPoint3dAt(0); set { } }
        public override Point3d EndPoint { get => v.Count == 0 ? Point3d.Origin : closed ? GetPoint3dAt(0) : GetPoint3dAt(v.Count - 1); set { } }
        public double Length => Path().Sum(p => p.Length);
        public override double Area => Math.Abs(Geo.SignedArea(closed ? Path() : Path().Concat(new[] { Piece.Line(EndPoint, StartPoint) }).ToList()));
        protected override void Transform(Matrix3d m)
        {
            bool mirrored = m.Determinant3 < 0;
            for (int i = 0; i < v.Count; i++)
            {
                var p = m.Apply(new Point3d(v[i].P.X, v[i].P.Y, Elevation));
                var x = v[i]; x.P = new Point2d(p.X, p.Y); if (mirrored) x.Bulge = -x.Bulge; v[i] = x;
            }
            Elevation += m[2, 3];
        }
        public override void ReverseCurve()
        {
            Touch();
            int n = v.Count; if (n < 2) return;
            var old = new List<Vertex>(v); var res = new List<Vertex>();
            if (!closed)
                for (int k = n - 1; k >= 0; k--) res.Add(new Vertex { P = old[k].P, Bulge = k > 0 ? -old[k - 1].Bulge : 0, Sw = k > 0 ? old[k - 1].Ew : 0, Ew = k > 0 ? old[k - 1].Sw : 0 });
            else
                for (int k = n - 1; k >= 0; k--) { int prev = (k - 1 + n) % n; res.Add(new Vertex { P = old[k].P, Bulge = -old[prev].Bulge, Sw = old[prev].Ew, Ew = old[prev].Sw }); }
            v = res;
        }
        /// <summary>Offsets every segment by the distance (positive: to the right of the direction of travel) and
        /// joins neighbours at their intersection, keeping the vertex numbering of the original.</summary>
        public override DBObjectCollection GetOffsetCurves(double d)
        {
            int n = v.Count, segs = Segments;
            if (segs == 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput");
            var pieces = new List<Piece>();
            for (int i = 0; i < segs; i++) pieces.Add(Geo.OffsetPiece(PieceAt(i), d));
            var pts = new Point2d[n];
            for (int i = 0; i < n; i++)
            {
                Piece before = (i > 0 || closed) ? pieces[(i - 1 + segs) % segs] : null;
                Piece after = i < segs ? pieces[i] : null;
                Point3d p;
                if (before == null) p = after.A;
                else if (after == null) p = before.B;
                else p = Geo.Join(before, after);
                pts[i] = new Point2d(p.X, p.Y);
            }
            var o = (Polyline)Clone();
            for (int i = 0; i < n; i++)
            {
                var x = o.v[i]; x.P = pts[i];
                if (x.Bulge != 0 && i < segs)
                {
                    var pc = pieces[i];
                    var a = Math.Atan2(pts[i].Y - pc.C.Y, pts[i].X - pc.C.X);
                    var e = Math.Atan2(pts[(i + 1) % n].Y - pc.C.Y, pts[(i + 1) % n].X - pc.C.X);
                    double sw = pc.Sweep >= 0 ? e - a : a - e;
                    sw %= 2 * Math.PI; if (sw < 0) sw += 2 * Math.PI;
                    x.Bulge = Math.Tan(sw / 4) * Math.Sign(pc.Sweep);
                }
                o.v[i] = x;
            }
            return new DBObjectCollection { o };
        }
    }

    public partial class Spline : Curve
    {
        private List<Point3d> fit = new List<Point3d>();
        public Spline() { }
        /// <summary>
        /// order and fitTolerance are ignored, whereas AutoCAD uses them to build the spline's
        /// NURBS definition, which this class never has.
        /// </summary>
        public Spline(Point3dCollection fitPoints, int order, double fitTolerance) { foreach (Point3d p in fitPoints) fit.Add(p); }
        protected override void CopyData() { fit = new List<Point3d>(fit); }
        public int NumFitPoints => fit.Count;
        public Point3d GetFitPointAt(int i) => fit[i];
        /// <summary>The curve through the fit points, as a Catmull-Rom chain sampled eight times a span.</summary>
        internal override List<Piece> Path()
        {
            // Because each span becomes eight pieces, StartParam is 0 and EndParam is eight times
            // the number of spans (4 fit points give 3 spans, so 24). AutoCAD reports knot values
            // instead.
            var list = new List<Piece>();
            if (fit.Count < 2) return list;
            Point3d prev = fit[0];
            for (int i = 0; i < fit.Count - 1; i++)
            {
                Point3d p0 = fit[Math.Max(0, i - 1)], p1 = fit[i], p2 = fit[i + 1], p3 = fit[Math.Min(fit.Count - 1, i + 2)];
                for (int k = 1; k <= 8; k++)
                {
                    double t = k / 8.0, t2 = t * t, t3 = t2 * t;
                    Func<double, double, double, double, double> cr = (a, b, c, d) => 0.5 * (2 * b + (-a + c) * t + (2 * a - 5 * b + 4 * c - d) * t2 + (-a + 3 * b - 3 * c + d) * t3);
                    var q = new Point3d(cr(p0.X, p1.X, p2.X, p3.X), cr(p0.Y, p1.Y, p2.Y, p3.Y), cr(p0.Z, p1.Z, p2.Z, p3.Z));
                    list.Add(Piece.Line(prev, q)); prev = q;
                }
            }
            return list;
        }
        protected override void Transform(Matrix3d m) { for (int i = 0; i < fit.Count; i++) fit[i] = m.Apply(fit[i]); }
    }

    /// <summary>Rough text box: CJK characters a square of the height, others 0.7 of it.</summary>
    internal static partial class TextBox
    {
        public static double Width(string s, double h) => string.IsNullOrEmpty(s) ? 0 : s.Sum(ch => ch > 0x2E80 ? h : 0.7 * h);
    }

    public partial class DBText : Entity
    {
        public Point3d Position { get; set; }
        public string TextString { get; set; } = "";
        public double Height { get; set; } = 2.5;
        public double Rotation { get; set; }
        public ObjectId TextStyleId { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        /// <summary>
        /// The box starts at Position and runs along the rotation, and the justification, alignment
        /// point and text style's font play no part, unlike AutoCAD, whose extents follow the font
        /// glyphs and the justification.
        /// </summary>
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            double w = TextBox.Width(TextString, Height);
            var m = Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position);
            return new[] { Position, Position + new Vector3d(w, 0, 0), Position + new Vector3d(w, Height, 0), Position + new Vector3d(0, Height, 0) }.Select(m.Apply);
        }
        protected override void Transform(Matrix3d m)
        {
            var dir = m.ApplyVector(new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0));
            Position = m.Apply(Position); Height *= m.GetScale(); Rotation = Math.Atan2(dir.Y, dir.X);
        }
    }

    public partial class MText : Entity
    {
        public Point3d Location { get; set; }
        public string Contents { get; set; } = "";
        public double TextHeight { get; set; } = 2.5;
        public double Width { get; set; }
        public double Height { get; set; }
        public double Rotation { get; set; }
        public AttachmentPoint Attachment { get; set; } = AttachmentPoint.TopLeft;
        public ObjectId TextStyleId { get; set; }
        public Vector3d Direction { get => new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0); set => Rotation = Math.Atan2(value.Y, value.X); }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        /// <summary>The contents without formatting codes, lines split on \P.</summary>
        public string Text => System.Text.RegularExpressions.Regex.Replace(Contents.Replace("\\P", "\r\n"), @"\\[A-Za-z][^;\\{}]*;|[{}]", "");
        private string[] Lines => Text.Split(new[] { "\r\n" }, StringSplitOptions.None);
        /// <summary>
        /// Lines break only at \P, and the Width set on the object does not wrap the text as it
        /// does in AutoCAD.
        /// </summary>
        public double ActualWidth => Lines.Max(l => TextBox.Width(l, TextHeight));
        /// <summary>
        /// Lines are taken as 1.667 text heights apart with no line-spacing factor, which AutoCAD
        /// applies. For example, two lines of height 2.5 give 2.5 × (2 × 1.667 − 0.667) = 6.6675.
        /// </summary>
        public double ActualHeight => TextHeight * (Lines.Length * 1.667 - 0.667);
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            double w = ActualWidth, h = ActualHeight;
            int a = (int)Attachment;
            double x0 = (a - 1) % 3 == 0 ? 0 : (a - 1) % 3 == 1 ? -w / 2 : -w;
            double y0 = a <= 3 ? -h : a <= 6 ? -h / 2 : 0;
            var m = Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Location);
            return new[] { new Vector3d(x0, y0, 0), new Vector3d(x0 + w, y0, 0), new Vector3d(x0 + w, y0 + h, 0), new Vector3d(x0, y0 + h, 0) }.Select(d => m.Apply(Location + d));
        }
        protected override void Transform(Matrix3d m)
        {
            var dir = m.ApplyVector(Direction);
            Location = m.Apply(Location); TextHeight *= m.GetScale(); Width *= m.GetScale(); Rotation = Math.Atan2(dir.Y, dir.X);
        }
    }
}
