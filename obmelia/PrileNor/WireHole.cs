/*
 * Stores five doubles: shape, X, Y, W and H. The constructor sets them, and they stay freely
 * writable afterwards.
 */
namespace obmelia.PrileNor
{
    public class WireHole
    {
        private double _shape;
        /// <summary>
        /// shape is a double rather than an integer code, so any test against it is a
        /// floating-point comparison.
        /// </summary>
        public double shape { get { return _shape; } set { _shape = value; } }
        private double _X;
        public double X { get { return _X; } set { _X = value; } }
        private double _Y;
        public double Y { get { return _Y; } set { _Y = value; } }
        private double _W;
        public double W { get { return _W; } set { _W = value; } }
        private double _H;
        public double H { get { return _H; } set { _H = value; } }
        public WireHole(double shape,double X,double Y,double W, double H)
        {
            this.shape = shape;
            this.X = X;
            this.Y = Y;
            this.W = W;
            this.H = H;
        }
    }
}
