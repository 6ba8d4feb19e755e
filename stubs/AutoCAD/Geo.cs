// Stand-in helper for the AutoCAD stand-in: intersections, offsets and areas of line and arc pieces.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    internal static partial class Geo
    {
        const double Eps = 1e-9;
        /// <summary>The unit vector to the right of a direction in the XY plane.</summary>
        public static Vector3d Right(Vector3d dir) { var n = dir.GetNormal(); return new Vector3d(n.Y, -n.X, 0); }

        public static Piece OffsetPiece(Piece p, double d)
        {
            if (!p.IsArc) { var n = Right(p.B - p.A) * d; return Piece.Line(p.A + n, p.B + n); }
            // right of a ccw arc is outside
            double r = p.Sweep >= 0 ? p.R + d : p.R - d;
            return Piece.Arc(p.C, r, p.A0, p.Sweep);
        }

        /// <summary>Where two consecutive offset pieces meet: the intersection nearest the first piece's end.</summary>
        public static Point3d Join(Piece a, Piece b)
        {
            if (a.B.DistanceTo(b.A) < Eps) return a.B;
            var cands = Intersections(a, true, b, true).ToList();
            if (cands.Count == 0) return a.B;
            return cands.OrderBy(q => q.DistanceTo(a.B) + q.DistanceTo(b.A)).First();
        }

        public static double SignedArea(List<Piece> path)
        {
            double s = 0;
            foreach (var p in path)
            {
                s += (p.A.X * p.B.Y - p.B.X * p.A.Y) / 2;
                if (p.IsArc) s += p.R * p.R * (p.Sweep - Math.Sin(p.Sweep)) / 2;   // circular segment beyond the chord
            }
            return s;
        }

        public static IEnumerable<Point3d> Intersections(Piece a, bool extA, Piece b, bool extB)
        {
            var raw = new List<Point3d>();
            if (!a.IsArc && !b.IsArc) raw.AddRange(LineLine(a, b));
            else if (!a.IsArc) raw.AddRange(LineCircle(a, b));
            else if (!b.IsArc) raw.AddRange(LineCircle(b, a));
            else raw.AddRange(CircleCircle(a, b));
            foreach (var p in raw)
                if ((extA || On(a, p)) && (extB || On(b, p))) yield return p;
        }

        private static bool On(Piece p, Point3d q)
        {
            if (!p.IsArc)
            {
                double t = p.ParamOf(q), len = p.Length;
                return t >= -Eps / Math.Max(len, 1) * 1000 && t <= 1 + Eps / Math.Max(len, 1) * 1000;
            }
            return p.OnSweep(Math.Atan2(q.Y - p.C.Y, q.X - p.C.X));
        }

        private static IEnumerable<Point3d> LineLine(Piece a, Piece b)
        {
            double x1 = a.A.X, y1 = a.A.Y, x2 = a.B.X, y2 = a.B.Y, x3 = b.A.X, y3 = b.A.Y, x4 = b.B.X, y4 = b.B.Y;
            double den = (x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4);
            double scale = Math.Max(1, a.Length * b.Length);
            if (Math.Abs(den) < 1e-12 * scale)
            {
                // collinear overlap: report shared end points
                foreach (var p in new[] { a.A, a.B }) if (b.Closest(p, false).DistanceTo(p) < 1e-8) yield return p;
                foreach (var p in new[] { b.A, b.B }) if (a.Closest(p, false).DistanceTo(p) < 1e-8 && !p.IsEqualTo(a.A) && !p.IsEqualTo(a.B)) yield return p;
                yield break;
            }
            double t = ((x1 - x3) * (y3 - y4) - (y1 - y3) * (x3 - x4)) / den;
            yield return new Point3d(x1 + t * (x2 - x1), y1 + t * (y2 - y1), a.A.Z);
        }

        private static IEnumerable<Point3d> LineCircle(Piece l, Piece c)
        {
            var d = l.B - l.A; var f = l.A - c.C;
            double A = d.X * d.X + d.Y * d.Y, B = 2 * (f.X * d.X + f.Y * d.Y), C = f.X * f.X + f.Y * f.Y - c.R * c.R;
            if (A == 0) yield break;
            double disc = B * B - 4 * A * C;
            if (disc < -Eps * Math.Max(1, B * B)) yield break;
            disc = Math.Max(0, disc);
            double s = Math.Sqrt(disc);
            double t1 = (-B - s) / (2 * A), t2 = (-B + s) / (2 * A);
            yield return l.A + d * t1;
            if (s > 1e-12) yield return l.A + d * t2;
        }

        private static IEnumerable<Point3d> CircleCircle(Piece a, Piece b)
        {
            double dx = b.C.X - a.C.X, dy = b.C.Y - a.C.Y, dist = Math.Sqrt(dx * dx + dy * dy);
            if (dist < 1e-12 || dist > a.R + b.R + Eps || dist < Math.Abs(a.R - b.R) - Eps) yield break;
            double x = (dist * dist + a.R * a.R - b.R * b.R) / (2 * dist);
            double h = Math.Sqrt(Math.Max(0, a.R * a.R - x * x));
            double mx = a.C.X + x * dx / dist, my = a.C.Y + x * dy / dist;
            yield return new Point3d(mx - h * dy / dist, my + h * dx / dist, a.C.Z);
            if (h > 1e-12) yield return new Point3d(mx + h * dy / dist, my - h * dx / dist, a.C.Z);
        }
    }
}
