// Stand-in for AutoCAD's drawing files: a plain text format of its own, one entity a line
// ("handle TYPE layer colour geometry..."), used by SaveAs, ReadDwgFile, Insert and the host's LIST.
//   LAYER name colour      INSBASE x,y,z      BLOCK name x,y,z ... ENDBLOCK
//   1A LINE 0 7 x,y,z x,y,z      1B LWPOLYLINE 0 1 closed elevation x,y[,bulge[,sw,ew]];...
//   CIRCLE c r | ARC c r startDeg endDeg | MTEXT p height attachment rotationDeg "text" | TEXT p height rotationDeg "text"
//   DIMROT x1 x2 dimline rotationDeg textpos "text" | DIMALI x1 x2 dimline textpos "text" | INSERT "block" p scale rotationDeg
//   SPLINE p;p;... | LEADER p;p;... | ACAD_TABLE p rows cols "cell" ...   (colour: ACI number, 256 = BYLAYER)
// These are the types the reader takes; a line of any other type is skipped without a message.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Database
    {
        /// <summary>
        /// Writes the drawing as the text lines built by DwgFile.Lines and only records the
        /// version, unlike AutoCAD, which writes a binary DWG file in the chosen version.
        /// </summary>
        public void SaveAs(string fileName, DwgVersion version) { File.WriteAllLines(fileName, DwgFile.Lines(this, true), new UTF8Encoding(false)); LastSavedAsVersion = version; }
        /// <summary>
        /// The share mode, code-page flag and password are ignored here, whereas AutoCAD uses the
        /// password to open an encrypted drawing and the share mode when it opens the file.
        /// </summary>
        public void ReadDwgFile(string fileName, FileShare share, bool allowCPConversion, string password) => ReadDwgFile(fileName);
        private void ReadDwgFile(string fileName)
        {
            if (!File.Exists(fileName)) throw new Runtime.Exception(ErrorStatus.FileNotFound, "eFileNotFound");
            DwgFile.Read(this, File.ReadAllLines(fileName));
        }
        /// <summary>Copies the source drawing's model space into a new block of this drawing.</summary>
        public ObjectId Insert(string blockName, Database source, bool preserveSourceDatabase)
        {
            var bt = (BlockTable)BlockTableId.Obj;
            BlockTableRecord btr;
            if (bt.Has(blockName)) { btr = (BlockTableRecord)bt[blockName].Obj; foreach (var e in btr.entities.ToList()) RemoveObject(e); }
            else { btr = new BlockTableRecord { Name = blockName }; bt.Add(btr); }
            btr.Origin = source.Insbase;
            // preserveSourceDatabase is ignored and only layers come over from the source, whereas
            // AutoCAD's Insert also brings over the source's other symbol-table records, such as
            // block definitions and styles.
            CopyTables(source);
            foreach (var e in source.ModelSpaceRecord.Live) btr.AppendEntity((Entity)e.Clone());
            return btr.ObjectId;
        }
        /// <summary>A new drawing holding copies of the given entities, with the base point as its insertion base.</summary>
        public Database Wblock(ObjectIdCollection ids, Point3d basePoint)
        {
            var db = new Database(true, true) { Insbase = basePoint };
            // As in Insert, only layers are copied into the new drawing, whereas AutoCAD's Wblock
            // also carries the block definitions and styles that the entities refer to.
            db.CopyTables(this);
            foreach (ObjectId id in ids) if (id.Obj is Entity e) db.ModelSpaceRecord.AppendEntity((Entity)e.Clone());
            return db;
        }
        private void CopyTables(Database source)
        {
            var layers = (LayerTable)LayerTableId.Obj;
            foreach (var r in source.Table<LayerTable>().records.OfType<LayerTableRecord>())
                if (!layers.Has(r.Name)) layers.Add(new LayerTableRecord { Name = r.Name, Color = r.Color });
        }
    }

    internal static partial class DwgFile
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static string N(double d) => d.ToString("0.########", Inv);
        internal static string P(Point3d p) => $"{N(p.X)},{N(p.Y)},{N(p.Z)}";
        static string Q(string s) => "\"" + (s ?? "").Replace("\\", "\\\\").Replace("\"", "\\\"").Replace("\r", "\\r").Replace("\n", "\\n") + "\"";
        static string Name(string s) => s.Any(char.IsWhiteSpace) || s.Length == 0 || s.Contains("\"") ? Q(s) : s;
        static string Deg(double r) => N(r * 180 / Math.PI);
        static string C(Entity e) => e.Color.ColorMethod == ColorMethod.ByColor ? $"rgb:{e.Color.Red},{e.Color.Green},{e.Color.Blue}" : e.ColorIndex.ToString(Inv);

        public static IEnumerable<string> Lines(Database db, bool withTables = false)
        {
            if (withTables)
            {
                foreach (var l in db.Table<LayerTable>().records.OfType<LayerTableRecord>().Where(l => !l.IsErased))
                    yield return $"LAYER {Name(l.Name)} {l.Color.ColorIndex}";
                yield return $"INSBASE {P(db.Insbase)}";
                foreach (var b in db.Table<BlockTable>().records.OfType<BlockTableRecord>().Where(b => !b.IsErased && !b.IsLayout))
                {
                    yield return $"BLOCK {Name(b.Name)} {P(b.Origin)}";
                    foreach (var e in b.Live) yield return Entity(e);
                    yield return "ENDBLOCK";
                }
            }
            foreach (var e in db.ModelSpaceRecord.Live) yield return Entity(e);
        }

        public static string Entity(Entity e)
        {
            string head = $"{e.Handle} {e.DxfName} {Name(e.Layer)} {C(e)}";
            switch (e)
            {
                case Line l: return $"{head} {P(l.StartPoint)} {P(l.EndPoint)}";
                case Polyline p:
                    {
                        var vs = Enumerable.Range(0, p.NumberOfVertices).Select(i =>
                        {
                            var q = p.GetPoint2dAt(i); string s = $"{N(q.X)},{N(q.Y)}";
                            if (p.GetBulgeAt(i) != 0 || p.GetStartWidthAt(i) != 0 || p.GetEndWidthAt(i) != 0) s += "," + N(p.GetBulgeAt(i));
                            if (p.GetStartWidthAt(i) != 0 || p.GetEndWidthAt(i) != 0) s += $",{N(p.GetStartWidthAt(i))},{N(p.GetEndWidthAt(i))}";
                            return s;
                        });
                        return $"{head} {(p.Closed ? 1 : 0)} {N(p.Elevation)} {string.Join(";", vs)}";
                    }
                case Circle c: return $"{head} {P(c.Center)} {N(c.Radius)}";
                case Arc a: return $"{head} {P(a.Center)} {N(a.Radius)} {Deg(a.StartAngle)} {Deg(a.EndAngle)}";
                case MText m: return $"{head} {P(m.Location)} {N(m.TextHeight)} {(int)m.Attachment} {Deg(m.Rotation)} {Q(m.Contents)}";
                case DBText t: return $"{head} {P(t.Position)} {N(t.Height)} {Deg(t.Rotation)} {Q(t.TextString)}";
                case RotatedDimension d: return $"{e.Handle} DIMROT {Name(e.Layer)} {C(e)} {P(d.XLine1Point)} {P(d.XLine2Point)} {P(d.DimLinePoint)} {Deg(d.Rotation)} {P(d.TextPosition)} {Q(d.DimensionText)} ={d.ShownText}";
                case AlignedDimension d: return $"{e.Handle} DIMALI {Name(e.Layer)} {C(e)} {P(d.XLine1Point)} {P(d.XLine2Point)} {P(d.DimLinePoint)} {P(d.TextPosition)} {Q(d.DimensionText)} ={d.ShownText}";
                case BlockReference b: return $"{head} {Q(b.Name)} {P(b.Position)} {N(b.ScaleFactors.X)} {Deg(b.Rotation)}";
                case Spline s: return $"{head} {string.Join(";", Enumerable.Range(0, s.NumFitPoints).Select(i => P(s.GetFitPointAt(i))))}";
                case Table t:
                    {
                        var cells = new List<string>();
                        for (int r = 0; r < t.NumRows; r++) for (int c = 0; c < t.NumColumns; c++) cells.Add(Q(t.Cells[r, c].TextString));
                        return $"{head} {P(t.Position)} {t.NumRows} {t.NumColumns} {string.Join(" ", cells)}";
                    }
                default: return head + " " + e.Describe();
            }
        }

        static List<string> Tokens(string line)
        {
            var res = new List<string>(); int i = 0;
            while (i < line.Length)
            {
                if (char.IsWhiteSpace(line[i])) { i++; continue; }
                var sb = new StringBuilder();
                if (line[i] == '"')
                {
                    i++;
                    while (i < line.Length && line[i] != '"')
                    {
                        if (line[i] == '\\' && i + 1 < line.Length) { i++; sb.Append(line[i] == 'n' ? '\n' : line[i] == 'r' ? '\r' : line[i]); }
                        else sb.Append(line[i]);
                        i++;
                    }
                    i++;
                }
                else while (i < line.Length && !char.IsWhiteSpace(line[i])) sb.Append(line[i++]);
                res.Add(sb.ToString());
            }
            return res;
        }
        static double D(string s) => double.Parse(s, NumberStyles.Float, Inv);
        static Point3d Pt(string s) { var a = s.Split(',').Select(D).ToArray(); return new Point3d(a[0], a[1], a.Length > 2 ? a[2] : 0); }
        static double Rad(string s) => D(s) * Math.PI / 180;

        public static void Read(Database db, string[] lines)
        {
            var bt = (BlockTable)db.BlockTableId.Obj;
            var layers = (LayerTable)db.LayerTableId.Obj;
            BlockTableRecord target = db.ModelSpaceRecord;
            int n = 0;
            foreach (var raw in lines)
            {
                n++;
                var line = raw.Trim();
                if (line.Length == 0 || line.StartsWith("#")) continue;
                var t = Tokens(line);
                try
                {
                    switch (t[0].ToUpperInvariant())
                    {
                        case "LAYER":
                            if (!layers.Has(t[1])) layers.Add(new LayerTableRecord { Name = t[1], Color = Color.FromColorIndex(ColorMethod.ByAci, short.Parse(t[2], Inv)) });
                            continue;
                        case "INSBASE": db.Insbase = Pt(t[1]); continue;
                        case "BLOCK":
                            target = new BlockTableRecord { Name = t[1], Origin = Pt(t[2]) };
                            bt.Add(target); continue;
                        case "ENDBLOCK": target = db.ModelSpaceRecord; continue;
                    }
                    long handle = long.Parse(t[0], NumberStyles.HexNumber, Inv);
                    var e = Make(db, t);
                    if (e == null) continue;
                    if (!layers.Has(t[2])) layers.Add(new LayerTableRecord { Name = t[2] });
                    e.Layer = t[2];
                    if (t[3].StartsWith("rgb:")) { var c = t[3].Substring(4).Split(',').Select(byte.Parse).ToArray(); e.Color = Color.FromRgb(c[0], c[1], c[2]); }
                    else e.ColorIndex = int.Parse(t[3], Inv);
                    db.HandleSeed = handle;
                    target.AppendEntity(e);
                    if (!db.objects.ContainsKey(handle)) { db.objects.Remove(e.handle); e.handle = handle; db.objects[handle] = e; }   // a handle the tables hold stays theirs
                    db.HandleSeed = handle + 1;
                }
                catch (System.Exception ex) when (!(ex is Runtime.Exception))
                {
                    throw new Runtime.Exception(ErrorStatus.InvalidInput, $"line {n}: {ex.Message}");
                }
            }
        }

        static Entity Make(Database db, List<string> t)
        {
            var a = t.Skip(4).ToList();
            switch (t[1].ToUpperInvariant())
            {
                case "LINE": return new Line(Pt(a[0]), Pt(a[1]));
                case "LWPOLYLINE":
                    {
                        var p = new Polyline { Closed = a[0] == "1", Elevation = D(a[1]) };
                        var vs = a.Count > 2 ? a[2].Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries) : new string[0];
                        for (int i = 0; i < vs.Length; i++)
                        {
                            var x = vs[i].Split(',').Select(D).ToArray();
                            p.AddVertexAt(i, new Point2d(x[0], x[1]), x.Length > 2 ? x[2] : 0, x.Length > 3 ? x[3] : 0, x.Length > 4 ? x[4] : 0);
                        }
                        return p;
                    }
                case "CIRCLE": return new Circle(Pt(a[0]), Vector3d.ZAxis, D(a[1]));
                case "ARC": return new Arc(Pt(a[0]), D(a[1]), Rad(a[2]), Rad(a[3]));
                case "MTEXT": return new MText { Location = Pt(a[0]), TextHeight = D(a[1]), Attachment = (AttachmentPoint)int.Parse(a[2], Inv), Rotation = Rad(a[3]), Contents = a[4] };
                case "TEXT": return new DBText { Position = Pt(a[0]), Height = D(a[1]), Rotation = Rad(a[2]), TextString = a[3] };
                case "DIMROT": return new RotatedDimension(Rad(a[3]), Pt(a[0]), Pt(a[1]), Pt(a[2]), a[5], db.Dimstyle) { TextPosition = Pt(a[4]) };
                case "DIMALI": return new AlignedDimension(Pt(a[0]), Pt(a[1]), Pt(a[2]), a[4], db.Dimstyle) { TextPosition = Pt(a[3]) };
                case "INSERT":
                    {
                        var bt = (BlockTable)db.BlockTableId.Obj;
                        return new BlockReference(Pt(a[1]), bt[a[0]]) { ScaleFactors = new Scale3d(D(a[2])), Rotation = Rad(a[3]) };
                    }
                case "SPLINE":
                    {
                        var pc = new Point3dCollection();
                        foreach (var s in a[0].Split(';')) pc.Add(Pt(s));
                        return new Spline(pc, 4, 0);
                    }
                case "LEADER": { var l = new Leader(); foreach (var p in a[0].Split(';')) l.AppendVertex(Pt(p)); return l; }
                case "ACAD_TABLE":
                    {
                        var tb = new Table { Position = Pt(a[0]) };
                        int r = int.Parse(a[1], Inv), c = int.Parse(a[2], Inv);
                        tb.SetSize(r, c);
                        for (int i = 0; i < r * c; i++) tb.Cells[i / c, i % c].TextString = a[3 + i];
                        return tb;
                    }
            }
            return null;
        }
    }
}
