// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry: points, vectors, matrices and 2-D arcs, computed for real.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Geometry
{
    public partial class Tolerance
    {
        public double EqualPoint { get; }
        public double EqualVector { get; }
        public Tolerance(double equalVector, double equalPoint) { EqualVector = equalVector; EqualPoint = equalPoint; }
        public static Tolerance Global { get; } = new Tolerance(1e-12, 1e-10);
    }

    public partial struct Point2d
    {
        public double X { get; }
        public double Y { get; }
        public Point2d(double x, double y) { X = x; Y = y; }
        public static Point2d Origin => new Point2d(0, 0);
        public double GetDistanceTo(Point2d p) => Math.Sqrt((p.X - X) * (p.X - X) + (p.Y - Y) * (p.Y - Y));
        public bool IsEqualTo(Point2d p) => GetDistanceTo(p) <= Tolerance.Global.EqualPoint;
        public static Vector2d operator -(Point2d a, Point2d b) => new Vector2d(a.X - b.X, a.Y - b.Y);
        public static Point2d operator +(Point2d a, Vector2d v) => new Point2d(a.X + v.X, a.Y + v.Y);
        public override bool Equals(object o) => o is Point2d p && p.X == X && p.Y == Y;
        public override int GetHashCode() => X.GetHashCode() ^ Y.GetHashCode();
        public double this[int i] => i == 0 ? X : Y;
        public override string ToString() => $"({Fmt.N(X)},{Fmt.N(Y)})";
    }

    public partial struct Vector2d
    {
        public double X { get; }
        public double Y { get; }
        public Vector2d(double x, double y) { X = x; Y = y; }
        public static Vector2d XAxis => new Vector2d(1, 0);
        public static Vector2d YAxis => new Vector2d(0, 1);
        public double Length => Math.Sqrt(X * X + Y * Y);
        public double Angle { get { double a = Math.Atan2(Y, X); return a < 0 ? a + 2 * Math.PI : a; } }
        public Vector2d GetNormal() { double l = Length; return l == 0 ? this : new Vector2d(X / l, Y / l); }
        public double DotProduct(Vector2d v) => X * v.X + Y * v.Y;
        public static Vector2d operator *(Vector2d v, double d) => new Vector2d(v.X * d, v.Y * d);
        public static Vector2d operator -(Vector2d a, Vector2d b) => new Vector2d(a.X - b.X, a.Y - b.Y);
        public static bool operator ==(Vector2d a, Vector2d b) => (a - b).Length <= Tolerance.Global.EqualVector;
        public static bool operator !=(Vector2d a, Vector2d b) => !(a == b);
        public override bool Equals(object o) => o is Vector2d v && v.X == X && v.Y == Y;
        public override int GetHashCode() => X.GetHashCode() ^ Y.GetHashCode();
        public override string ToString() => $"({Fmt.N(X)},{Fmt.N(Y)})";
    }

    public partial struct Point3d
    {
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public static Point3d Origin => new Point3d(0, 0, 0);
        public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
        public double DistanceTo(Point3d p) => (p - this).Length;
        public Point3d TransformBy(Matrix3d m) => m.Apply(this);
        public bool IsEqualTo(Point3d p) => DistanceTo(p) <= Tolerance.Global.EqualPoint;
        public static Vector3d operator -(Point3d a, Point3d b) => new Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static Point3d operator +(Point3d a, Vector3d v) => new Point3d(a.X + v.X, a.Y + v.Y, a.Z + v.Z);
        public static Point3d operator -(Point3d a, Vector3d v) => new Point3d(a.X - v.X, a.Y - v.Y, a.Z - v.Z);
        public static bool operator ==(Point3d a, Point3d b) => a.IsEqualTo(b);
        public static bool operator !=(Point3d a, Point3d b) => !a.IsEqualTo(b);
        public override bool Equals(object o) => o is Point3d p && p.X == X && p.Y == Y && p.Z == Z;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 7) ^ (Z.GetHashCode() * 13);
        public override string ToString() => $"({Fmt.N(X)},{Fmt.N(Y)},{Fmt.N(Z)})";
    }

    public partial struct Vector3d
    {
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public Vector3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public static Vector3d XAxis => new Vector3d(1, 0, 0);
        public static Vector3d YAxis => new Vector3d(0, 1, 0);
        public static Vector3d ZAxis => new Vector3d(0, 0, 1);
        public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);
        public Vector3d GetNormal() { double l = Length; return l == 0 ? this : new Vector3d(X / l, Y / l, Z / l); }
        public double DotProduct(Vector3d v) => X * v.X + Y * v.Y + Z * v.Z;
        public Vector3d CrossProduct(Vector3d v) => new Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X);
        public Vector3d MultiplyBy(double d) => this * d;
        public Vector3d TransformBy(Matrix3d m) => m.ApplyVector(this);
        public static Vector3d operator *(Vector3d v, double d) => new Vector3d(v.X * d, v.Y * d, v.Z * d);
        public static Vector3d operator /(Vector3d v, double d) => new Vector3d(v.X / d, v.Y / d, v.Z / d);
        public static Vector3d operator -(Vector3d a, Vector3d b) => new Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static Vector3d operator -(Vector3d a) => new Vector3d(-a.X, -a.Y, -a.Z);
        public override bool Equals(object o) => o is Vector3d v && v.X == X && v.Y == Y && v.Z == Z;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 7) ^ (Z.GetHashCode() * 13);
        public override string ToString() => $"({Fmt.N(X)},{Fmt.N(Y)},{Fmt.N(Z)})";
    }

    public partial class Plane
    {
        public Point3d PointOnPlane { get; }
        public Vector3d Normal { get; }
        public Plane() : this(Point3d.Origin, Vector3d.ZAxis) { }
        public Plane(Point3d origin, Vector3d normal) { PointOnPlane = origin; Normal = normal.GetNormal(); }
    }

    /// <summary>A 4x4 affine transform, row-major, applied to column vectors.</summary>
    public partial struct Matrix3d
    {
        private readonly double[] m;
        private Matrix3d(double[] v) { m = v; }
        private double[] M => m ?? new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
        public static Matrix3d Identity => new Matrix3d(new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 });
        public double this[int r, int c] => M[r * 4 + c];
        public static Matrix3d Displacement(Vector3d v) => new Matrix3d(new double[] { 1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1 });
        public static Matrix3d Scaling(double s, Point3d c) =>
            new Matrix3d(new double[] { s, 0, 0, c.X * (1 - s), 0, s, 0, c.Y * (1 - s), 0, 0, s, c.Z * (1 - s), 0, 0, 0, 1 });
        public static Matrix3d Rotation(double angle, Vector3d axis, Point3d center)
        {
            var u = axis.GetNormal();
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            double x = u.X, y = u.Y, z = u.Z;
            var r = new double[] {
                t*x*x + c,   t*x*y - s*z, t*x*z + s*y, 0,
                t*x*y + s*z, t*y*y + c,   t*y*z - s*x, 0,
                t*x*z - s*y, t*y*z + s*x, t*z*z + c,   0,
                0, 0, 0, 1 };
            var rot = new Matrix3d(r);
            var moved = rot.Apply(center);
            return Displacement(center - moved) * rot;
        }
        public static Matrix3d Mirroring(Plane p)
        {
            var n = p.Normal;
            var r = new double[] {
                1 - 2*n.X*n.X, -2*n.X*n.Y, -2*n.X*n.Z, 0,
                -2*n.X*n.Y, 1 - 2*n.Y*n.Y, -2*n.Y*n.Z, 0,
                -2*n.X*n.Z, -2*n.Y*n.Z, 1 - 2*n.Z*n.Z, 0,
                0, 0, 0, 1 };
            var ref0 = new Matrix3d(r);
            var q = p.PointOnPlane;
            return Displacement(q - ref0.Apply(q)) * ref0;
        }
        /// <summary>Maps world coordinates into the plane's own system (origin on the plane, Z along its normal).</summary>
        public static Matrix3d WorldToPlane(Plane p) => PlaneToWorld(p).Inverse();
        public static Matrix3d WorldToPlane(Vector3d normal) => WorldToPlane(new Plane(Point3d.Origin, normal));
        public static Matrix3d PlaneToWorld(Plane p)
        {
            var z = p.Normal;
            Vector3d x = Math.Abs(z.X) < 1.0 / 64 && Math.Abs(z.Y) < 1.0 / 64 ? Vector3d.YAxis.CrossProduct(z).GetNormal() : Vector3d.ZAxis.CrossProduct(z).GetNormal();
            var y = z.CrossProduct(x).GetNormal();
            var o = p.PointOnPlane;
            return new Matrix3d(new double[] { x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1 });
        }
        public Point3d Apply(Point3d p)
        {
            var a = M;
            return new Point3d(a[0] * p.X + a[1] * p.Y + a[2] * p.Z + a[3], a[4] * p.X + a[5] * p.Y + a[6] * p.Z + a[7], a[8] * p.X + a[9] * p.Y + a[10] * p.Z + a[11]);
        }
        public Vector3d ApplyVector(Vector3d p)
        {
            var a = M;
            return new Vector3d(a[0] * p.X + a[1] * p.Y + a[2] * p.Z, a[4] * p.X + a[5] * p.Y + a[6] * p.Z, a[8] * p.X + a[9] * p.Y + a[10] * p.Z);
        }
        /// <summary>Scale factor of the transform (length ratio along X).</summary>
        public double GetScale() => ApplyVector(Vector3d.XAxis).Length;
        public double Determinant3 { get { var a = M; return a[0] * (a[5] * a[10] - a[6] * a[9]) - a[1] * (a[4] * a[10] - a[6] * a[8]) + a[2] * (a[4] * a[9] - a[5] * a[8]); } }
        public static Matrix3d operator *(Matrix3d a, Matrix3d b)
        {
            var x = a.M; var y = b.M; var r = new double[16];
            for (int i = 0; i < 4; i++) for (int j = 0; j < 4; j++) { double s = 0; for (int k = 0; k < 4; k++) s += x[i * 4 + k] * y[k * 4 + j]; r[i * 4 + j] = s; }
            return new Matrix3d(r);
        }
        public Matrix3d Inverse()
        {
            var a = M; double det = Determinant3;
            var inv = new double[16];
            inv[0] = (a[5] * a[10] - a[6] * a[9]) / det; inv[1] = (a[2] * a[9] - a[1] * a[10]) / det; inv[2] = (a[1] * a[6] - a[2] * a[5]) / det;
            inv[4] = (a[6] * a[8] - a[4] * a[10]) / det; inv[5] = (a[0] * a[10] - a[2] * a[8]) / det; inv[6] = (a[2] * a[4] - a[0] * a[6]) / det;
            inv[8] = (a[4] * a[9] - a[5] * a[8]) / det; inv[9] = (a[1] * a[8] - a[0] * a[9]) / det; inv[10] = (a[0] * a[5] - a[1] * a[4]) / det;
            inv[3] = -(inv[0] * a[3] + inv[1] * a[7] + inv[2] * a[11]);
            inv[7] = -(inv[4] * a[3] + inv[5] * a[7] + inv[6] * a[11]);
            inv[11] = -(inv[8] * a[3] + inv[9] * a[7] + inv[10] * a[11]);
            inv[15] = 1;
            return new Matrix3d(inv);
        }
    }

    public partial class LineSegment3d
    {
        public Point3d StartPoint { get; }
        public Point3d EndPoint { get; }
        public LineSegment3d(Point3d a, Point3d b) { StartPoint = a; EndPoint = b; }
        public double Length => StartPoint.DistanceTo(EndPoint);
        /// <summary>
        /// The tolerance here is a plain distance, checked against the nearest point of the
        /// segment, ends included; AutoCAD's IsOn takes a Tolerance object instead (or uses the
        /// global one when none is given).
        /// </summary>
        public bool IsOn(Point3d p, double tol) => DistanceTo(p) <= tol;
        public double DistanceTo(Point3d p) => p.DistanceTo(GetClosestPointTo(p));
        /// <summary>
        /// Returns the clamped nearest point itself, so the result never lies beyond either end;
        /// AutoCAD's GetClosestPointTo returns a PointOnCurve3d, whose point and parameter are read
        /// from that object.
        /// </summary>
        public Point3d GetClosestPointTo(Point3d p)
        {
            var d = EndPoint - StartPoint; double l2 = d.DotProduct(d);
            if (l2 == 0) return StartPoint;
            double t = Math.Max(0, Math.Min(1, (p - StartPoint).DotProduct(d) / l2));
            return StartPoint + d * t;
        }
    }

    /// <summary>A circular arc in the plane; angles in radians measured counter-clockwise from +X.</summary>
    public partial class CircularArc2d
    {
        public Point2d Center { get; }
        public double Radius { get; }
        public Point2d StartPoint { get; }
        public Point2d EndPoint { get; }
        public bool IsClockWise { get; }
        public CircularArc2d(Point2d center, double radius, Point2d start, Point2d end, bool clockwise)
        { Center = center; Radius = radius; StartPoint = start; EndPoint = end; IsClockWise = clockwise; }
        /// <summary>The arc through the segment start..end of a polyline with the given bulge.</summary>
        public static CircularArc2d FromBulge(Point2d s, Point2d e, double bulge)
        {
            double chord = s.GetDistanceTo(e);
            double theta = 4 * Math.Atan(Math.Abs(bulge));
            double r = chord / (2 * Math.Sin(theta / 2));
            var mid = new Point2d((s.X + e.X) / 2, (s.Y + e.Y) / 2);
            var dir = (e - s).GetNormal();
            var left = new Vector2d(-dir.Y, dir.X);
            double h = r * Math.Cos(theta / 2);          // centre distance from the chord
            double sign = bulge > 0 ? 1 : -1;            // ccw arcs have their centre on the left
            var c = mid + left * (h * sign);
            return new CircularArc2d(c, r, s, e, bulge < 0);
        }
        public double StartAngle => Math.Atan2(StartPoint.Y - Center.Y, StartPoint.X - Center.X);
        public double EndAngle => Math.Atan2(EndPoint.Y - Center.Y, EndPoint.X - Center.X);
        /// <summary>Swept angle, always positive.</summary>
        public double SweepAngle
        {
            get
            {
                double a = IsClockWise ? StartAngle - EndAngle : EndAngle - StartAngle;
                while (a < 0) a += 2 * Math.PI;
                while (a > 2 * Math.PI) a -= 2 * Math.PI;
                return a;
            }
        }
        public double Length => Radius * SweepAngle;
    }

    public partial class Point3dCollection : CollectionBase
    {
        public Point3dCollection() { }
        public int Add(Point3d p) => List.Add(p);
        public Point3d this[int i] => (Point3d)List[i];
        public bool Contains(Point3d p) { foreach (Point3d q in List) if (q.IsEqualTo(p)) return true; return false; }
    }

    internal static partial class Fmt
    {
        public static string N(double d) => d.ToString("0.######", System.Globalization.CultureInfo.InvariantCulture);
    }
}
