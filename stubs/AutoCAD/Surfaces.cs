// Part of the AutoCAD stand-in: swept surfaces (Autodesk.AutoCAD.DatabaseServices), kept as the profile swept
// along the path; what HdRouting calls.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum SweepOptionsAlignOption { NoAlignment = 0, AlignSweepEntityToPath = 1, TranslateSweepEntityToPath = 2, TranslatePathToSweepEntity = 3 }

    public partial class SweepOptions
    {
        public SweepOptionsAlignOption Align { get; internal set; }
        public bool Bank { get; internal set; }
        public double ScaleFactor { get; internal set; } = 1;
        public double TwistAngle { get; internal set; }
        public double DraftAngle { get; internal set; }
    }

    public partial class SweepOptionsBuilder
    {
        public SweepOptionsAlignOption Align { get; set; }
        public bool Bank { get; set; }
        public double ScaleFactor { get; set; } = 1;
        public double TwistAngle { get; set; }
        public double DraftAngle { get; set; }
        public SweepOptions ToSweepOptions() => new SweepOptions { Align = Align, Bank = Bank, ScaleFactor = ScaleFactor, TwistAngle = TwistAngle, DraftAngle = DraftAngle };
    }

    public abstract partial class Surface : Entity { }

    /// <summary>The profile swept along the path: copies of both are kept with the transforms applied since.</summary>
    public partial class SweptSurface : Surface
    {
        private Entity profile, path;
        private Matrix3d moved = Matrix3d.Identity;
        public SweptSurface() { }

        public void CreateSweptSurface(Entity sweepEntity, Entity pathEntity, SweepOptions options)
        {
            if (!(pathEntity is Curve c) || c.GetLength() <= 1e-9 || !sweepEntity.Pieces().Any())
                throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidInput");
            Touch();
            profile = (Entity)sweepEntity.Clone(); path = (Entity)pathEntity.Clone();
            moved = Matrix3d.Identity;
        }

        protected override void CopyData() { profile = (Entity)profile?.Clone(); path = (Entity)path?.Clone(); }
        protected override void Transform(Matrix3d m) { moved = m * moved; }

        /// <summary>The profile's points carried along the path: at each station turned with the path's
        /// direction and moved with it, then the transforms since creation.</summary>
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            if (profile == null) yield break;
            var prof = profile.Pieces().SelectMany(p => new[] { p.A, p.At(0.5), p.B }).ToList();
            var stations = new List<(Point3d at, double dir)>();
            foreach (var p in path.Pieces())
                for (int k = 0; k <= 8; k++)
                {
                    double t = k / 8.0;
                    var d = p.IsArc ? p.A0 + p.Sweep * t + (p.Sweep >= 0 ? Math.PI / 2 : -Math.PI / 2) : Math.Atan2(p.B.Y - p.A.Y, p.B.X - p.A.X);
                    stations.Add((p.At(t), d));
                }
            var s0 = stations[0];
            foreach (var s in stations)
            {
                var m = Matrix3d.Displacement(s.at - s0.at) * Matrix3d.Rotation(s.dir - s0.dir, Vector3d.ZAxis, s0.at);
                foreach (var q in prof) yield return moved.Apply(m.Apply(q));
            }
        }
    }
}
