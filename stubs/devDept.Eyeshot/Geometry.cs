// Stand-in for devDept.Geometry (part of the devDept.Eyeshot library): plain 3D points and vectors.
using System;

namespace devDept.Geometry
{
    public class Point3D
    {
        public double X, Y, Z;
        public Point3D(double x, double y, double z) { X = x; Y = y; Z = z; }
    }

    public class Vector3D
    {
        public double X, Y, Z;
        public Vector3D(double x, double y, double z) { X = x; Y = y; Z = z; }
        /// <summary>The vector from p1 to p2.</summary>
        public Vector3D(Point3D p1, Point3D p2) : this(p2.X - p1.X, p2.Y - p1.Y, p2.Z - p1.Z) { }

        public static Vector3D Cross(Vector3D a, Vector3D b)
        {
            return new Vector3D(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X);
        }

        /// <summary>Setting the length scales the vector (a negative length turns it round).</summary>
        public double Length
        {
            get { return Math.Sqrt(X * X + Y * Y + Z * Z); }
            set { double l = Length; if (l == 0) return; X *= value / l; Y *= value / l; Z *= value / l; }
        }
    }
}
