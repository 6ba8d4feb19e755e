// Part of the AutoCAD stand-in (stubs/AutoCAD): the leader (a polyline of vertices with an arrowhead of size
// Dimasz at the first vertex) that 005's bend schematic draws; it moves and scales with its vertices.
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Leader : Curve
    {
        private List<Point3d> vertices = new List<Point3d>();
        public double Dimasz { get; set; } = 2.5;
        public bool AppendVertex(Point3d pt) { Touch(); vertices.Add(pt); return true; }
        protected override void CopyData() { vertices = new List<Point3d>(vertices); }
        internal override List<Piece> Path()
        {
            var list = new List<Piece>();
            for (int i = 0; i + 1 < vertices.Count; i++) list.Add(Piece.Line(vertices[i], vertices[i + 1]));
            return list;
        }
        /// <summary>The drawing-file form: the vertices, x,y,z;x,y,z...</summary>
        internal override string Describe() => string.Join(";", vertices.ConvertAll(DwgFile.P));
        protected override void Transform(Matrix3d m)
        {
            for (int i = 0; i < vertices.Count; i++) vertices[i] = m.Apply(vertices[i]);
        }
    }
}
