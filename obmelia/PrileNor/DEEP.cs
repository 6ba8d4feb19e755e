/*
 * Pairs a string position with a double value; the constructor sets both, and the properties allow
 * any later change without checks.
 */
namespace obmelia.PrileNor
{
    public class DEEP
    {
        private string _position;
        public string position { get { return _position; } set { _position = value; } }

        private double _value;
        public double value { get { return _value; } set { _value = value; } }
        public DEEP(string position,double value)
        {
            this.position = position;
            this.value = value;
        }
    }
}
