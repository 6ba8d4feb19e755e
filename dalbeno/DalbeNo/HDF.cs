/*
 * Geometry helpers for AutoCAD code: bounding boxes of a polyline or a list of entities, a
 * displacement and uniform scaling that fit a polyline's box to a width around a point, the middle
 * point of an arc between two points, and a planar line length. GETM3D builds on GETbox, while the
 * other methods stand alone. Results come back through ref parameters, and the Object return
 * values are null or an empty array and carry no geometry.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;


namespace dalbeno.DalbeNo
{
    /// <summary>
    /// Holds no state; each method works only on its arguments, apart from GETENTbox, which also
    /// opens a transaction on the active document.
    /// </summary>
    public class HDF
    {
        public HDF()
        {
        }
        // функция для получения min и max точек

        public Object GETbox(Polyline poly, ref Point3d Pmax, ref Point3d Pmin)
        {
            //max
            Pmax = poly.GeometricExtents.MaxPoint;
            //min
            Pmin = poly.GeometricExtents.MinPoint;
            // Always returns null; note that Pmax comes before Pmin here, the reverse of
            // GETENTbox.
            return null;
        }
        //получить габариты для списка примитивов
        public Object GETENTbox(List<Entity> ENTLIST, ref Point3d Pmin, ref Point3d Pmax)
        {
            Object retuenval = null;
            // Min starts at Double.MaxValue and max at Double.MinValue so the first entity's
            // extents replace both.
            Point3d MinPoint = new Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue);
            Point3d MaxPoint = new Point3d(Double.MinValue, Double.MinValue, Double.MinValue);
            bool validBounds = false;
            Document docActive = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database dbCurrent = docActive.Database;
            Editor acEditor = docActive.Editor;
            using (Transaction tr = dbCurrent.TransactionManager.StartTransaction())
            {
                foreach (Entity entity in ENTLIST)
                {
                    // An entity whose extents throw an AutoCAD exception is skipped and leaves the
                    // running box unchanged.
                    try
                    {
                        Extents3d bounds = entity.GeometricExtents;
                        MinPoint = new Point3d(Math.Min(MinPoint.X, bounds.MinPoint.X), Math.Min(MinPoint.Y, bounds.MinPoint.Y), Math.Min(MinPoint.Z, bounds.MinPoint.Z));
                        MaxPoint = new Point3d(Math.Max(MaxPoint.X, bounds.MaxPoint.X), Math.Max(MaxPoint.Y, bounds.MaxPoint.Y), Math.Max(MaxPoint.Z, bounds.MaxPoint.Z));
                        validBounds = true;
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                    }
                }
            }
            // With an empty list or every entity skipped, Pmin and Pmax keep their incoming values
            // and an empty array is returned.
            if (validBounds == false)
            {
                retuenval = new Point3d[] { };
            }
            else
            {
                // Z is set to 0 so the box lies in the XY plane whatever the entities' elevations.
                Pmin = new Point3d(MinPoint.X, MinPoint.Y, 0);
                Pmax = new Point3d(MaxPoint.X, MaxPoint.Y, 0);

                Point3d[] pts = new Point3d[] {
                        new Point3d(MinPoint.X, MinPoint.Y, 0),         //3--90--2
                        new Point3d(MaxPoint.X, MinPoint.Y, 0),         //|      |
                        new Point3d(MaxPoint.X, MaxPoint.Y, 0),         //0      1
                        new Point3d(MinPoint.X, MaxPoint.Y, 0)         //|      |
                        };                                             //3--90--2
            }
            // Null when a box was found, an empty array when none was.
            return retuenval;
        }
        // получить матрицу scale and matrix
        public Object GETM3D(Polyline poly, Point3d place, double W, ref Matrix3d SMatrix, ref Matrix3d TMatrix, ref double SValue)
        {
            Object retuenval = null;
            //габариты poly
            Point3d gabMax = new Point3d();
            Point3d gabMin = new Point3d();
            GETbox(poly, ref gabMax, ref gabMin);
            double dBOX;
            // dBOX is the longer side, so the scale fits that side to W; a 10 by 4 box with W = 5
            // gives a factor of 0.5. A polyline with both sides 0 makes dBOX 0 and the factor
            // infinite.
            if (gabMax.Y - gabMin.Y > gabMax.X - gabMin.X)
            {
                dBOX = gabMax.Y - gabMin.Y;
            }
            else
            {
                dBOX = gabMax.X - gabMin.X;
            }
            Point3d midlePoint = new Point3d(gabMin.X + (gabMax.X - gabMin.X) / 2, gabMin.Y + (gabMax.Y - gabMin.Y) / 2, 0);
            Vector3d vecdis = place - midlePoint;
            // TMatrix moves the box centre onto place, and SMatrix scales about that same centre,
            // so scaling must be applied before the displacement for the centre to land on place.
            TMatrix = Matrix3d.Displacement(vecdis);
            SMatrix = Matrix3d.Scaling((W / dBOX), midlePoint);
            SValue = (W / dBOX);

            return retuenval;
        }

        /// <summary>
        /// Returns the point halfway along the arc's sweep from st to en, not the arc centre; Atan2
        /// gives angles in the range -π to π.
        /// </summary>
        public Point3d getARCcenter(CircularArc2d arc, Point3d st, Point3d en)
        {
            double strtPangle = Math.Atan2(st.Y - arc.Center.Y, st.X - arc.Center.X);
            double endPangle = Math.Atan2(en.Y - arc.Center.Y, en.X - arc.Center.X);
            double MIDreadianR = 0;
            // Clockwise arcs have decreasing angles, so when the end angle is larger, 2π is
            // subtracted from it to unwrap the sweep. If both angles are equal, neither branch
            // runs and the point falls at angle 0.
            if (arc.IsClockWise == true)
            {
                if (strtPangle > endPangle)
                {
                    MIDreadianR = strtPangle - ((strtPangle - endPangle) / 2);
                }
                if (strtPangle < endPangle)
                {
                    MIDreadianR = strtPangle - ((strtPangle - (endPangle - (2 * Math.PI))) / 2);
                }
            }
            else
            {
                // Example: start 170°, end -170° counter-clockwise; the start becomes -190°, and
                // the midpoint is -170 - 10 = -180°.
                if (strtPangle > endPangle)
                {
                    MIDreadianR = endPangle - ((endPangle - (strtPangle - (2 * Math.PI))) / 2);
                }
                if (strtPangle < endPangle)
                {
                    MIDreadianR = endPangle - ((endPangle - strtPangle) / 2);
                }
            }
            // Z is 0 because CircularArc2d is planar.
            double nX = arc.Center.X + arc.Radius * Math.Cos(MIDreadianR);
            double nY = arc.Center.Y + arc.Radius * Math.Sin(MIDreadianR);
            return new Point3d(nX, nY, 0);
        }

        /// <summary>
        /// Measures only in XY, so Z differences between the endpoints are ignored and a sloped
        /// line comes out shorter than its true length.
        /// </summary>
        public double lineL(Line line)
        {
            Point3d stpoint = line.StartPoint; Point3d endpoint = line.EndPoint;
            return Math.Sqrt(Math.Pow((endpoint.X - stpoint.X), 2) + Math.Pow((endpoint.Y - stpoint.Y), 2));
        }
    }
}
