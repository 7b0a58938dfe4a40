// Stand-in for the WW.Cad library (WW.Math): points, vectors, 4x4 matrices and bounds with real arithmetic.
using System;

namespace WW.Math
{
    public static class MathUtil
    {
        public const double Epsilon = 1e-9;
        public static bool AreApproxEqual(double a, double b) { return System.Math.Abs(a - b) <= Epsilon * System.Math.Max(1.0, System.Math.Max(System.Math.Abs(a), System.Math.Abs(b))); }
    }

    public struct Size2D
    {
        public double X, Y;
        public Size2D(double x, double y) { X = x; Y = y; }
    }

    public struct Vector2D
    {
        public double X, Y;
        public Vector2D(double x, double y) { X = x; Y = y; }
        public static readonly Vector2D Zero = new Vector2D(0, 0);
        public double GetLength() { return System.Math.Sqrt(X * X + Y * Y); }
        public static Vector2D operator +(Vector2D a, Vector2D b) { return new Vector2D(a.X + b.X, a.Y + b.Y); }
        public static Vector2D operator -(Vector2D a, Vector2D b) { return new Vector2D(a.X - b.X, a.Y - b.Y); }
        public static Vector2D operator -(Vector2D a) { return new Vector2D(-a.X, -a.Y); }
        public static Vector2D operator *(double s, Vector2D a) { return new Vector2D(s * a.X, s * a.Y); }
        public static Vector2D operator *(Vector2D a, double s) { return new Vector2D(s * a.X, s * a.Y); }
        public static Vector2D operator /(Vector2D a, double s) { return new Vector2D(a.X / s, a.Y / s); }
        public override string ToString() { return X + ", " + Y; }
    }

    public struct Vector3D
    {
        public double X, Y, Z;
        public Vector3D(double x, double y, double z) { X = x; Y = y; Z = z; }
        public static readonly Vector3D Zero = new Vector3D(0, 0, 0);
        public static readonly Vector3D XAxis = new Vector3D(1, 0, 0);
        public static readonly Vector3D YAxis = new Vector3D(0, 1, 0);
        public static readonly Vector3D ZAxis = new Vector3D(0, 0, 1);
        public double GetLength() { return System.Math.Sqrt(X * X + Y * Y + Z * Z); }
        public static Vector3D operator +(Vector3D a, Vector3D b) { return new Vector3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z); }
        public static Vector3D operator -(Vector3D a, Vector3D b) { return new Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z); }
        public static Vector3D operator -(Vector3D a) { return new Vector3D(-a.X, -a.Y, -a.Z); }
        public static Vector3D operator *(double s, Vector3D a) { return new Vector3D(s * a.X, s * a.Y, s * a.Z); }
        public static Vector3D operator *(Vector3D a, double s) { return new Vector3D(s * a.X, s * a.Y, s * a.Z); }
        public override string ToString() { return X + ", " + Y + ", " + Z; }
    }

    public struct Point2D
    {
        public double X, Y;
        public Point2D(double x, double y) { X = x; Y = y; }
        public Point2D(Point2D p) { X = p.X; Y = p.Y; }
        public static implicit operator Point3D(Point2D p) { return new Point3D(p.X, p.Y, 0); }
        public static readonly Point2D Zero = new Point2D(0, 0);
        public static Vector2D operator -(Point2D a, Point2D b) { return new Vector2D(a.X - b.X, a.Y - b.Y); }
        public static Point2D operator +(Point2D a, Vector2D v) { return new Point2D(a.X + v.X, a.Y + v.Y); }
        public static Point2D operator -(Point2D a, Vector2D v) { return new Point2D(a.X - v.X, a.Y - v.Y); }
        public static bool operator ==(Point2D a, Point2D b) { return a.X == b.X && a.Y == b.Y; }
        public static bool operator !=(Point2D a, Point2D b) { return !(a == b); }
        public static explicit operator System.Drawing.Point(Point2D p) { return new System.Drawing.Point((int)System.Math.Round(p.X), (int)System.Math.Round(p.Y)); }
        public static bool AreApproxEqual(Point2D a, Point2D b) { return MathUtil.AreApproxEqual(a.X, b.X) && MathUtil.AreApproxEqual(a.Y, b.Y); }
        /// <summary>True when each coordinate differs by at most tolerance.</summary>
        public static bool AreApproxEqual(Point2D a, Point2D b, double tolerance) { return System.Math.Abs(a.X - b.X) <= tolerance && System.Math.Abs(a.Y - b.Y) <= tolerance; }
        public override bool Equals(object o) { return o is Point2D && (Point2D)o == this; }
        public override int GetHashCode() { return X.GetHashCode() ^ (Y.GetHashCode() * 31); }
        public override string ToString() { return X + ", " + Y; }
    }

    public struct Point3D
    {
        public double X, Y, Z;
        public Point3D(double x, double y, double z) { X = x; Y = y; Z = z; }
        public Point3D(Point2D p, double z) { X = p.X; Y = p.Y; Z = z; }
        public static readonly Point3D Zero = new Point3D(0, 0, 0);
        public static Vector3D operator -(Point3D a, Point3D b) { return new Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z); }
        public static Point3D operator +(Point3D a, Vector3D v) { return new Point3D(a.X + v.X, a.Y + v.Y, a.Z + v.Z); }
        public static Point3D operator -(Point3D a, Vector3D v) { return new Point3D(a.X - v.X, a.Y - v.Y, a.Z - v.Z); }
        public static bool operator ==(Point3D a, Point3D b) { return a.X == b.X && a.Y == b.Y && a.Z == b.Z; }
        public static bool operator !=(Point3D a, Point3D b) { return !(a == b); }
        public static explicit operator Point2D(Point3D p) { return new Point2D(p.X, p.Y); }
        public static bool AreApproxEqual(Point3D a, Point3D b) { return MathUtil.AreApproxEqual(a.X, b.X) && MathUtil.AreApproxEqual(a.Y, b.Y) && MathUtil.AreApproxEqual(a.Z, b.Z); }
        public override bool Equals(object o) { return o is Point3D && (Point3D)o == this; }
        public override int GetHashCode() { return X.GetHashCode() ^ (Y.GetHashCode() * 31) ^ (Z.GetHashCode() * 17); }
        public override string ToString() { return X + ", " + Y + ", " + Z; }
    }

    /// <summary>Row-major 4x4 matrix acting on column vectors (translation in M03, M13, M23).</summary>
    public struct Matrix4D
    {
        public double M00, M01, M02, M03, M10, M11, M12, M13, M20, M21, M22, M23, M30, M31, M32, M33;

        public Matrix4D(double m00, double m01, double m02, double m03, double m10, double m11, double m12, double m13,
                        double m20, double m21, double m22, double m23, double m30, double m31, double m32, double m33)
        {
            M00 = m00; M01 = m01; M02 = m02; M03 = m03; M10 = m10; M11 = m11; M12 = m12; M13 = m13;
            M20 = m20; M21 = m21; M22 = m22; M23 = m23; M30 = m30; M31 = m31; M32 = m32; M33 = m33;
        }

        public static readonly Matrix4D Identity = new Matrix4D(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1);

        double[] ToArray() { return new[] { M00, M01, M02, M03, M10, M11, M12, M13, M20, M21, M22, M23, M30, M31, M32, M33 }; }
        static Matrix4D FromArray(double[] a) { return new Matrix4D(a[0], a[1], a[2], a[3], a[4], a[5], a[6], a[7], a[8], a[9], a[10], a[11], a[12], a[13], a[14], a[15]); }

        public static Matrix4D operator *(Matrix4D a, Matrix4D b)
        {
            double[] x = a.ToArray(), y = b.ToArray(), r = new double[16];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    for (int k = 0; k < 4; k++) r[i * 4 + j] += x[i * 4 + k] * y[k * 4 + j];
            return FromArray(r);
        }

        public static Point3D operator *(Matrix4D m, Point3D p) { return m.Transform(p); }

        public Matrix4D GetInverse()
        {
            double[] a = ToArray(), inv = Identity.ToArray();
            for (int c = 0; c < 4; c++)
            {
                int piv = c;
                for (int r = c + 1; r < 4; r++) if (System.Math.Abs(a[r * 4 + c]) > System.Math.Abs(a[piv * 4 + c])) piv = r;
                if (a[piv * 4 + c] == 0) throw new InvalidOperationException("Matrix is singular.");
                for (int k = 0; k < 4; k++)
                {
                    double t = a[c * 4 + k]; a[c * 4 + k] = a[piv * 4 + k]; a[piv * 4 + k] = t;
                    t = inv[c * 4 + k]; inv[c * 4 + k] = inv[piv * 4 + k]; inv[piv * 4 + k] = t;
                }
                double d = a[c * 4 + c];
                for (int k = 0; k < 4; k++) { a[c * 4 + k] /= d; inv[c * 4 + k] /= d; }
                for (int r = 0; r < 4; r++)
                {
                    if (r == c) continue;
                    double f = a[r * 4 + c];
                    if (f == 0) continue;
                    for (int k = 0; k < 4; k++) { a[r * 4 + k] -= f * a[c * 4 + k]; inv[r * 4 + k] -= f * inv[c * 4 + k]; }
                }
            }
            return FromArray(inv);
        }

        public Point3D Transform(Point3D p)
        {
            return new Point3D(M00 * p.X + M01 * p.Y + M02 * p.Z + M03, M10 * p.X + M11 * p.Y + M12 * p.Z + M13, M20 * p.X + M21 * p.Y + M22 * p.Z + M23);
        }
        public Point2D Transform(Point2D p) { return new Point2D(M00 * p.X + M01 * p.Y + M03, M10 * p.X + M11 * p.Y + M13); }
        public Vector3D Transform(Vector3D v) { return new Vector3D(M00 * v.X + M01 * v.Y + M02 * v.Z, M10 * v.X + M11 * v.Y + M12 * v.Z, M20 * v.X + M21 * v.Y + M22 * v.Z); }
        public Vector2D Transform(Vector2D v) { return new Vector2D(M00 * v.X + M01 * v.Y, M10 * v.X + M11 * v.Y); }
        public Point2D TransformTo2D(Point2D p) { return Transform(p); }
        public Point2D TransformTo2D(Point3D p) { Point3D r = Transform(p); return new Point2D(r.X, r.Y); }
        public Point2D TransformTo2D(System.Drawing.Point p) { return Transform(new Point2D(p.X, p.Y)); }
    }

    public static class Transformation4D
    {
        public static Matrix4D Translation(Vector3D v) { return Translation(v.X, v.Y, v.Z); }
        public static Matrix4D Translation(double x, double y, double z) { Matrix4D m = Matrix4D.Identity; m.M03 = x; m.M13 = y; m.M23 = z; return m; }
        public static Matrix4D Scaling(double s) { return Scaling(s, s, s); }
        public static Matrix4D Scaling(double x, double y, double z) { Matrix4D m = Matrix4D.Identity; m.M00 = x; m.M11 = y; m.M22 = z; return m; }
        public static Matrix4D RotateZ(double angle)
        {
            Matrix4D m = Matrix4D.Identity; double c = System.Math.Cos(angle), s = System.Math.Sin(angle);
            m.M00 = c; m.M01 = -s; m.M10 = s; m.M11 = c; return m;
        }
    }

    /// <summary>Axis-aligned box; empty until the first point is added.</summary>
    public class Bounds3D
    {
        private Point3D m_min, m_max;
        private bool m_initialized;

        public Bounds3D() { }
        public Bounds3D(Point3D p1, Point3D p2) { Update(p1); Update(p2); }
        public Bounds3D(double x1, double y1, double z1, double x2, double y2, double z2) : this(new Point3D(x1, y1, z1), new Point3D(x2, y2, z2)) { }

        public bool Initialized { get { return m_initialized; } }
        public Point3D Min { get { return m_min; } }
        public Point3D Max { get { return m_max; } }
        public Point3D Corner1 { get { return m_min; } }
        public Point3D Corner2 { get { return m_max; } }
        public Point3D Center { get { return new Point3D((m_min.X + m_max.X) / 2, (m_min.Y + m_max.Y) / 2, (m_min.Z + m_max.Z) / 2); } }
        public Vector3D Delta { get { return m_max - m_min; } }

        public void Reset() { m_initialized = false; m_min = m_max = Point3D.Zero; }

        public void Update(Point3D p)
        {
            if (!m_initialized) { m_min = m_max = p; m_initialized = true; return; }
            m_min = new Point3D(System.Math.Min(m_min.X, p.X), System.Math.Min(m_min.Y, p.Y), System.Math.Min(m_min.Z, p.Z));
            m_max = new Point3D(System.Math.Max(m_max.X, p.X), System.Math.Max(m_max.Y, p.Y), System.Math.Max(m_max.Z, p.Z));
        }

        public void Update(Bounds3D b) { if (b != null && b.m_initialized) { Update(b.m_min); Update(b.m_max); } }
    }
}

namespace WW.Math.Geometry
{
    /// <summary>A segment from Start to End (equal when both ends are equal).</summary>
    public struct Segment2D
    {
        public Point2D Start, End;
        public Segment2D(Point2D start, Point2D end) { Start = start; End = end; }
        public double GetLength() { return (End - Start).GetLength(); }
        public Point2D GetCenter() { return new Point2D((Start.X + End.X) / 2, (Start.Y + End.Y) / 2); }
        /// <summary>The point of the segment nearest to p.</summary>
        public Point2D GetClosestPoint(Point2D p)
        {
            Vector2D d = End - Start; double l2 = d.X * d.X + d.Y * d.Y;
            double t = l2 == 0 ? 0 : System.Math.Max(0, System.Math.Min(1, ((p.X - Start.X) * d.X + (p.Y - Start.Y) * d.Y) / l2));
            return Start + t * d;
        }
    }

    /// <summary>An infinite line through Origin along Direction.</summary>
    public struct Line2D
    {
        public Point2D Origin;
        public Vector2D Direction;
        public Line2D(Point2D origin, Vector2D direction) { Origin = origin; Direction = direction; }

        /// <summary>The foot of the perpendicular from p onto the line.</summary>
        public Point2D GetClosestPoint(Point2D p)
        {
            double l2 = Direction.X * Direction.X + Direction.Y * Direction.Y;
            if (l2 == 0) return Origin;
            return Origin + (((p.X - Origin.X) * Direction.X + (p.Y - Origin.Y) * Direction.Y) / l2) * Direction;
        }
        public double GetDistance(Point2D p) { return (p - GetClosestPoint(p)).GetLength(); }

        /// <summary>True when the line crosses the segment (its ends lie on both sides, or on the line).</summary>
        public static bool Intersects(Line2D line, Segment2D segment)
        {
            double a = Side(line, segment.Start), b = Side(line, segment.End);
            return a * b <= 0 && !(a == 0 && b == 0 && line.Direction.GetLength() == 0);
        }
        static double Side(Line2D l, Point2D p) { return l.Direction.X * (p.Y - l.Origin.Y) - l.Direction.Y * (p.X - l.Origin.X); }

        /// <summary>The point where the line meets the segment's line.</summary>
        public static Point2D GetIntersection(Line2D line, Segment2D segment) { return GetIntersection(line, new Line2D(segment.Start, segment.End - segment.Start)); }

        /// <summary>The point where the two lines cross; parallel lines have none and throw.</summary>
        public static Point2D GetIntersection(Line2D a, Line2D b)
        {
            double d = a.Direction.X * b.Direction.Y - a.Direction.Y * b.Direction.X;
            if (System.Math.Abs(d) < MathUtil.Epsilon) throw new System.ArgumentException("The lines are parallel.");
            Vector2D w = b.Origin - a.Origin;
            double t = (w.X * b.Direction.Y - w.Y * b.Direction.X) / d;
            return a.Origin + t * a.Direction;
        }
    }
}
