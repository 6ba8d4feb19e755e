/*
 * Holds two lists of Point3d, leftpt and rightpt, kept by reference as passed in; nothing makes
 * the two lists the same length.
 */
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace obmelia.PrileNor
{
    public class hyperboloid
    {
        private List<Point3d> _leftpt;
        public List<Point3d> leftpt { get { return _leftpt; } set { _leftpt = value; } }
        private List<Point3d> _rightpt;
        public List<Point3d> rightpt { get { return _rightpt; } set { _rightpt = value; } }

        public hyperboloid(List<Point3d> leftpt, List<Point3d> rightpt) {
            this.leftpt = leftpt;
            this.rightpt = rightpt;
        }
    }
}
