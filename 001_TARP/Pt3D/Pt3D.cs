/*
 * Holds three public, mutable float values with no validation or behavior.
 */
namespace TARP
{
    public class Pt3D
    {
        public float X;
        public float Y;
        public float Z;
    }
}
