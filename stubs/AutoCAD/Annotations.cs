// Stand-in for AutoCAD's dimensions, dimension styles, block references and tables
// (Autodesk.AutoCAD.DatabaseServices): measurements and extents computed from their points.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>The dimension variables, kept alike on a style and on a dimension.</summary>
    public partial class DimStyleTableRecord : SymbolTableRecord
    {
        public double Dimasz { get; set; } = 2.5;
        public double Dimtxt { get; set; } = 2.5;
        public double Dimexe { get; set; } = 1.25;
        public double Dimexo { get; set; } = 0.625;
        public double Dimscale { get; set; } = 1;
        public double Dimgap { get; set; } = 0.625;
        public LineWeight Dimlwd { get; set; } = LineWeight.ByBlock;
        public int Dimdec { get; set; } = 2;
        public int Dimzin { get; set; } = 8;
        public int Dimtad { get; set; } = 1;
        public int Dimtmove { get; set; } = 0;
        public Color Dimclrd { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public Color Dimclre { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public Color Dimclrt { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
    }

    public abstract partial class Dimension : Entity
    {
        public double Dimasz { get; set; } = 2.5;
        public double Dimtxt { get; set; } = 2.5;
        public double Dimexe { get; set; } = 1.25;
        public double Dimexo { get; set; } = 0.625;
        public double Dimscale { get; set; } = 1;
        public double Dimgap { get; set; } = 0.625;
        public LineWeight Dimlwd { get; set; } = LineWeight.ByBlock;
        public int Dimdec { get; set; } = 2;
        public int Dimzin { get; set; } = 8;
        public int Dimtad { get; set; } = 1;
        public int Dimtmove { get; set; } = 0;
        public Color Dimclrd { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public Color Dimclre { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public Color Dimclrt { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
        public string DimensionText { get; set; } = "";
        public Point3d TextPosition { get; set; }
        public double TextRotation { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        private ObjectId style;
        public ObjectId DimensionStyle { get => style; set { style = value; if (value.Obj is DimStyleTableRecord s) CopyStyle(s); } }
        private void CopyStyle(DimStyleTableRecord s)
        {
            Dimasz = s.Dimasz;
            Dimtxt = s.Dimtxt;
            Dimexe = s.Dimexe;
            Dimexo = s.Dimexo;
            Dimscale = s.Dimscale;
            Dimgap = s.Dimgap;
            Dimlwd = s.Dimlwd;
            Dimdec = s.Dimdec;
            Dimzin = s.Dimzin;
            Dimtad = s.Dimtad;
            Dimtmove = s.Dimtmove;
            Dimclrd = s.Dimclrd;
            Dimclre = s.Dimclre;
            Dimclrt = s.Dimclrt;
        }
        public abstract double Measurement { get; }
        /// <summary>The measurement as AutoCAD writes it: rounded to Dimdec places, trailing zeros dropped with Dimzin 8.</summary>
        public string FormattedMeasurement
        {
            get
            {
                string s = Measurement.ToString("F" + Dimdec, System.Globalization.CultureInfo.InvariantCulture);
                // Only bit 8 of Dimzin is honoured here, so 3.50 with Dimdec 2 shows as 3.5;
                // AutoCAD also drops leading zeros with bit 4 (0.5 shown as .5) and reads the low
                // bits for feet and inches, which this stub ignores.
                if ((Dimzin & 8) != 0 && s.Contains(".")) s = s.TrimEnd('0').TrimEnd('.');
                return s;
            }
        }
        /// <summary>The text shown: the override with &lt;&gt; replaced by the measurement, or the measurement.</summary>
        public string ShownText => string.IsNullOrEmpty(DimensionText) ? FormattedMeasurement : DimensionText.Replace("<>", FormattedMeasurement);
        internal abstract IEnumerable<Point3d> DefiningPoints();
        internal override IEnumerable<Point3d> ExtentPoints() => DefiningPoints().Concat(new[] { TextPosition });
        /// <summary>
        /// Exploding here yields only lines, taken in pairs from the defining points, and one
        /// middle-centred MText; AutoCAD explodes the dimension's block, which also holds the
        /// arrowheads.
        /// </summary>
        public override void Explode(DBObjectCollection result)
        {
            var pts = DefiningPoints().ToList();
            for (int i = 0; i + 1 < pts.Count; i += 2) result.Add(new Line(pts[i], pts[i + 1]) { Layer = Layer });
            result.Add(new MText { Location = TextPosition, Contents = ShownText, TextHeight = Dimtxt * Dimscale, Attachment = AttachmentPoint.MiddleCenter, Layer = Layer });
        }
    }

    public partial class RotatedDimension : Dimension
    {
        public Point3d XLine1Point { get; set; }
        public Point3d XLine2Point { get; set; }
        private Point3d? dimLine;
        /// <summary>Where the dimension line passes; never set, it follows the text (Dimtmove 0 moves the line with the text).</summary>
        public Point3d DimLinePoint { get => dimLine ?? (Dimtmove == 0 ? TextPosition : Point3d.Origin); set => dimLine = value; }
        public double Rotation { get; set; }
        public RotatedDimension() { }
        public RotatedDimension(double rotation, Point3d line1, Point3d line2, Point3d dimLine, string text, ObjectId style)
        { Rotation = rotation; XLine1Point = line1; XLine2Point = line2; DimLinePoint = dimLine; DimensionText = text; DimensionStyle = style; }
        private Vector3d Dir => new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0);
        public override double Measurement => Math.Abs((XLine2Point - XLine1Point).DotProduct(Dir));
        private Point3d Foot(Point3d p) => DimLinePoint + Dir * (p - DimLinePoint).DotProduct(Dir);
        internal override IEnumerable<Point3d> DefiningPoints() => new[] { XLine1Point, Foot(XLine1Point), XLine2Point, Foot(XLine2Point), Foot(XLine1Point), Foot(XLine2Point) };
        protected override void Transform(Matrix3d m)
        {
            var d = m.ApplyVector(Dir);
            XLine1Point = m.Apply(XLine1Point); XLine2Point = m.Apply(XLine2Point); DimLinePoint = m.Apply(DimLinePoint); TextPosition = m.Apply(TextPosition);
            Rotation = Math.Atan2(d.Y, d.X);
        }
    }

    public partial class AlignedDimension : Dimension
    {
        public Point3d XLine1Point { get; set; }
        public Point3d XLine2Point { get; set; }
        public Point3d DimLinePoint { get; set; }
        public AlignedDimension() { }
        public AlignedDimension(Point3d line1, Point3d line2, Point3d dimLine, string text, ObjectId style)
        { XLine1Point = line1; XLine2Point = line2; DimLinePoint = dimLine; DimensionText = text; DimensionStyle = style; }
        public override double Measurement => XLine1Point.DistanceTo(XLine2Point);
        private Point3d Foot(Point3d p)
        {
            var dir = (XLine2Point - XLine1Point).GetNormal();
            return DimLinePoint + dir * (p - DimLinePoint).DotProduct(dir);
        }
        internal override IEnumerable<Point3d> DefiningPoints() => new[] { XLine1Point, Foot(XLine1Point), XLine2Point, Foot(XLine2Point), Foot(XLine1Point), Foot(XLine2Point) };
        protected override void Transform(Matrix3d m)
        { XLine1Point = m.Apply(XLine1Point); XLine2Point = m.Apply(XLine2Point); DimLinePoint = m.Apply(DimLinePoint); TextPosition = m.Apply(TextPosition); }
    }

    public partial class BlockReference : Entity
    {
        public Point3d Position { get; set; }
        public ObjectId BlockTableRecord { get; set; }
        public double Rotation { get; set; }
        public Scale3d ScaleFactors { get; set; } = new Scale3d(1);
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; BlockTableRecord = blockTableRecord; }
        public string Name => (BlockTableRecord.Obj as BlockTableRecord)?.Name ?? "";
        public Matrix3d BlockTransform
        {
            get
            {
                var btr = BlockTableRecord.Obj as BlockTableRecord;
                var origin = btr?.Origin ?? Point3d.Origin;
                // Only ScaleFactors.X is applied and Normal is ignored, so a scale of (2, 1, 1)
                // draws the block twice as large in every direction; AutoCAD applies all three
                // factors and the reference's plane.
                return Matrix3d.Displacement(Position - Point3d.Origin) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin)
                     * Matrix3d.Scaling(ScaleFactors.X, Point3d.Origin) * Matrix3d.Displacement(Point3d.Origin - origin);
            }
        }
        public override void Explode(DBObjectCollection result)
        {
            if (!(BlockTableRecord.Obj is BlockTableRecord btr)) return;
            var m = BlockTransform;
            foreach (var e in btr.Live)
            {
                var c = e.GetTransformedCopy(m);
                // Entities on layer 0 take the reference's layer here; AutoCAD's Explode leaves
                // them on layer 0.
                if (c.Layer == "0") c.Layer = Layer;
                result.Add(c);
            }
        }
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            var parts = new DBObjectCollection(); Explode(parts);
            var pts = new List<Point3d>();
            foreach (Entity e in parts) if (e.Bounds is Extents3d x) { pts.Add(x.MinPoint); pts.Add(x.MaxPoint); }
            return pts.Count > 0 ? pts : new List<Point3d> { Position };
        }
        protected override void Transform(Matrix3d m)
        {
            var d = m.ApplyVector(new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0));
            Position = m.Apply(Position); Rotation = Math.Atan2(d.Y, d.X); ScaleFactors = new Scale3d(ScaleFactors.X * m.GetScale());
        }
    }

    public partial struct Scale3d
    {
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public Scale3d(double s) { X = Y = Z = s; }
        public Scale3d(double x, double y, double z) { X = x; Y = y; Z = z; }
    }

    public enum CellAlignment { TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9 }

    public partial class Cell
    {
        public string TextString { get; set; } = "";
        public CellAlignment Alignment { get; set; } = CellAlignment.TopLeft;
    }

    public partial class RowsCollection { internal readonly Table t; internal RowsCollection(Table t) { this.t = t; } public int Count => t.rows; }

    public partial class CellRange
    {
        private readonly Table t;
        internal CellRange(Table t) { this.t = t; }
        public Cell this[int r, int c] => t.CellAt(r, c);
    }

    /// <summary>A table of text cells laid out from its top-left position.</summary>
    public partial class Table : Entity
    {
        internal int rows, cols;
        private List<List<Cell>> cells = new List<List<Cell>>();
        private List<double> widths = new List<double>(), heights = new List<double>();
        public Point3d Position { get; set; }
        public Table() { }
        protected override void CopyData()
        {
            cells = cells.Select(r => r.Select(c => new Cell { TextString = c.TextString, Alignment = c.Alignment }).ToList()).ToList();
            widths = new List<double>(widths); heights = new List<double>(heights);
        }
        public RowsCollection Rows => new RowsCollection(this);
        public CellRange Cells => new CellRange(this);
        public int NumRows => rows;
        public int NumColumns => cols;
        public void SetSize(int r, int c)
        {
            rows = r; cols = c;
            while (cells.Count < r) cells.Add(new List<Cell>());
            cells = cells.Take(r).ToList();
            foreach (var row in cells) { while (row.Count < c) row.Add(new Cell()); row.RemoveRange(c, row.Count - c); }
            while (widths.Count < c) widths.Add(20); while (heights.Count < r) heights.Add(7);
        }
        internal Cell CellAt(int r, int c)
        {
            if (r < 0 || r >= rows || c < 0 || c >= cols) throw new Runtime.Exception(ErrorStatus.InvalidIndex, "eInvalidIndex");
            return cells[r][c];
        }
        public void SetColumnWidth(int c, double w) => widths[c] = w;
        public void SetRowHeight(int r, double h) => heights[r] = h;
        public void SetTextString(int r, int c, string s) => CellAt(r, c).TextString = s;
        public void SetAlignment(int r, int c, CellAlignment a) => CellAt(r, c).Alignment = a;
        public double Width => widths.Take(cols).Sum();
        public double Height => heights.Take(rows).Sum();
        internal override IEnumerable<Point3d> ExtentPoints() => new[] { Position, Position + new Vector3d(Width, -Height, 0) };
        /// <summary>
        /// Only Position moves; AutoCAD's TransformBy also rotates and scales a table, while here a
        /// rotated or scaled table keeps its widths, heights and direction.
        /// </summary>
        protected override void Transform(Matrix3d m) { Position = m.Apply(Position); }
    }
}
