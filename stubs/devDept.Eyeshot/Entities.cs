// Stand-in for devDept.Eyeshot.Entities (part of the devDept.Eyeshot library): lines, arcs, composite curves
// and solids as plain polygon meshes; a solid less a convex cutter (a box) is cut for real. Nothing is rendered.
using System;
using System.Collections.Generic;
using System.Linq;
using devDept.Geometry;

namespace devDept.Eyeshot.Entities
{
    public abstract class Entity { }

    /// <summary>A curve given by points along it (an arc by its tessellation), start to end.</summary>
    public interface ICurve
    {
        IList<Point3D> Points { get; }
    }

    public class Line : Entity, ICurve
    {
        public Point3D StartPoint, EndPoint;
        public Line(double x1, double y1, double z1, double x2, double y2, double z2)
        {
            StartPoint = new Point3D(x1, y1, z1); EndPoint = new Point3D(x2, y2, z2);
        }
        public IList<Point3D> Points { get { return new[] { StartPoint, EndPoint }; } }
    }

    /// <summary>The circular arc from p1 through p2 to p3.</summary>
    public class Arc : Entity, ICurve
    {
        readonly List<Point3D> m_points = new List<Point3D>();
        public Arc(Point3D p1, Point3D p2, Point3D p3, bool flag)
        {
            // Circle through three points, in the plane they span.
            Vector3D a = new Vector3D(p2, p1), b = new Vector3D(p2, p3), n = Vector3D.Cross(a, b);
            double n2 = n.X * n.X + n.Y * n.Y + n.Z * n.Z;
            if (n2 == 0) { m_points.Add(p1); m_points.Add(p3); return; }
            Vector3D t1 = Vector3D.Cross(b, n), t2 = Vector3D.Cross(n, a);
            double ka = (a.X * a.X + a.Y * a.Y + a.Z * a.Z) / (2 * n2), kb = (b.X * b.X + b.Y * b.Y + b.Z * b.Z) / (2 * n2);
            Point3D c = new Point3D(p2.X + ka * t1.X + kb * t2.X, p2.Y + ka * t1.Y + kb * t2.Y, p2.Z + ka * t1.Z + kb * t2.Z);
            Vector3D u = new Vector3D(c, p1), w = Vector3D.Cross(new Vector3D(n.X, n.Y, n.Z) { Length = 1 }, u);
            double ang = Angle(u, w, new Vector3D(c, p3));
            if (Angle(u, w, new Vector3D(c, p2)) > ang) { w = new Vector3D(-w.X, -w.Y, -w.Z); ang = Angle(u, w, new Vector3D(c, p3)); }
            const int steps = 16;
            for (int i = 0; i <= steps; i++)
            {
                double t = ang * i / steps, cs = Math.Cos(t), sn = Math.Sin(t);
                m_points.Add(new Point3D(c.X + cs * u.X + sn * w.X, c.Y + cs * u.Y + sn * w.Y, c.Z + cs * u.Z + sn * w.Z));
            }
        }
        static double Angle(Vector3D u, Vector3D w, Vector3D v)
        {
            double r = Math.Atan2(w.X * v.X + w.Y * v.Y + w.Z * v.Z, u.X * v.X + u.Y * v.Y + u.Z * v.Z);
            return r < 0 ? r + 2 * Math.PI : r;
        }
        public IList<Point3D> Points { get { return m_points; } }
    }

    public class CompositeCurve : Entity, ICurve
    {
        public readonly List<ICurve> CurveList;
        public CompositeCurve(IEnumerable<ICurve> curves) { CurveList = curves.ToList(); }
        /// <summary>The points of all curves joined, each shared end point once.</summary>
        public IList<Point3D> Points
        {
            get
            {
                var pts = new List<Point3D>();
                foreach (var c in CurveList)
                    foreach (var p in c.Points)
                        if (pts.Count == 0 || !Same(pts[pts.Count - 1], p)) pts.Add(p);
                if (pts.Count > 1 && Same(pts[0], pts[pts.Count - 1])) pts.RemoveAt(pts.Count - 1);
                return pts;
            }
        }
        static bool Same(Point3D a, Point3D b) { return Math.Abs(a.X - b.X) + Math.Abs(a.Y - b.Y) + Math.Abs(a.Z - b.Z) < 1e-9; }
    }

    /// <summary>A solid as a polygon mesh: vertices and faces (vertex index lists).</summary>
    public class Solid : Entity
    {
        public readonly List<Point3D> Vertices = new List<Point3D>();
        public readonly List<int[]> Faces = new List<int[]>();

        /// <summary>Sweeps the closed outline along the vector: bottom, top and one side face per outline edge.</summary>
        public static Solid Extrude(CompositeCurve outline, double tolerance, Vector3D amount, bool cap)
        {
            var s = new Solid();
            var pts = outline.Points;
            int n = pts.Count;
            // Faces run counter-clockwise seen from outside: an outline turning the other way round the sweep is taken backwards.
            var nw = Newell(pts);
            if (nw.X * amount.X + nw.Y * amount.Y + nw.Z * amount.Z < 0) pts = pts.Reverse().ToList();
            foreach (var p in pts) s.Vertices.Add(new Point3D(p.X, p.Y, p.Z));
            foreach (var p in pts) s.Vertices.Add(new Point3D(p.X + amount.X, p.Y + amount.Y, p.Z + amount.Z));
            if (cap)
            {
                s.Faces.Add(Enumerable.Range(0, n).Reverse().ToArray());
                s.Faces.Add(Enumerable.Range(n, n).ToArray());
            }
            for (int i = 0; i < n; i++)
                s.Faces.Add(new[] { i, (i + 1) % n, n + (i + 1) % n, n + i });
            return s;
        }

        /// <summary>Turns the solid by the angle (radians) about the axis through the origin.</summary>
        public void Rotate(double angle, Vector3D axis)
        {
            var k = new Vector3D(axis.X, axis.Y, axis.Z) { Length = 1 };
            double c = Math.Cos(angle), s = Math.Sin(angle);
            foreach (var p in Vertices)
            {
                var v = new Vector3D(p.X, p.Y, p.Z);
                var kxv = Vector3D.Cross(k, v);
                double kv = k.X * v.X + k.Y * v.Y + k.Z * v.Z;
                p.X = v.X * c + kxv.X * s + k.X * kv * (1 - c);
                p.Y = v.Y * c + kxv.Y * s + k.Y * kv * (1 - c);
                p.Z = v.Z * c + kxv.Z * s + k.Z * kv * (1 - c);
            }
        }

        /// <summary>Boolean difference a - b for a convex b (a box cutter): the parts of a's faces outside b and,
        /// turned round, the parts of b's faces inside a, as one solid.</summary>
        public static T[] Difference<T>(Solid a, Solid b) where T : Solid, new()
        {
            const double eps = 1e-6;
            var r = new T();
            var bPlanes = b.Polygons().Select(Plane).ToList();
            foreach (var f in a.Polygons())
            {
                var fn = Plane(f).Item1;
                var rest = f;
                foreach (var pl in bPlanes)
                {
                    List<Point3D> front, back;
                    if (!Split(rest, pl, eps, out front, out back))
                    {
                        // On b's face: kept where a lies on the other side of it, dropped where both lie behind it.
                        if (Dot(fn, pl.Item1) > 0) continue;
                        front = rest; back = null;
                    }
                    r.AddFace(front);
                    rest = back;
                    if (rest == null) break;
                }
            }
            var aPlanes = a.Polygons().Select(Plane).ToList();
            foreach (var g in b.Polygons())
            {
                var pieces = new List<List<Point3D>> { g };
                foreach (var pl in aPlanes)
                    pieces = pieces.SelectMany(q =>
                    {
                        List<Point3D> front, back;
                        return Split(q, pl, eps, out front, out back) ? new[] { front, back }.Where(x => x != null) : new[] { q };
                    }).ToList();
                foreach (var q in pieces)
                    if (a.Winding(new Point3D(q.Average(p => p.X), q.Average(p => p.Y), q.Average(p => p.Z))) > 0.75)
                        r.AddFace(Enumerable.Reverse(q).ToList());
            }
            return new[] { r };
        }

        IEnumerable<List<Point3D>> Polygons() { return Faces.Select(f => f.Select(i => Vertices[i]).ToList()); }

        void AddFace(List<Point3D> poly)
        {
            if (poly == null || poly.Count < 3) return;
            Faces.Add(Enumerable.Range(Vertices.Count, poly.Count).ToArray());
            foreach (var p in poly) Vertices.Add(new Point3D(p.X, p.Y, p.Z));
        }

        /// <summary>How many times the surface winds round the point: 1 inside, 0 outside.</summary>
        double Winding(Point3D q)
        {
            double sum = 0;
            foreach (var f in Polygons())
                for (int i = 1; i + 1 < f.Count; i++)
                {
                    Vector3D u = new Vector3D(q, f[0]), v = new Vector3D(q, f[i]), w = new Vector3D(q, f[i + 1]);
                    double lu = u.Length, lv = v.Length, lw = w.Length;
                    sum += 2 * Math.Atan2(Dot(u, Vector3D.Cross(v, w)), lu * lv * lw + Dot(u, v) * lw + Dot(u, w) * lv + Dot(v, w) * lu);
                }
            return sum / (4 * Math.PI);
        }

        static double Dot(Vector3D a, Vector3D b) { return a.X * b.X + a.Y * b.Y + a.Z * b.Z; }

        static Vector3D Newell(IList<Point3D> poly)
        {
            var n = new Vector3D(0, 0, 0);
            for (int i = 0; i < poly.Count; i++)
            {
                Point3D p = poly[i], q = poly[(i + 1) % poly.Count];
                n.X += (p.Y - q.Y) * (p.Z + q.Z); n.Y += (p.Z - q.Z) * (p.X + q.X); n.Z += (p.X - q.X) * (p.Y + q.Y);
            }
            return n;
        }

        /// <summary>The polygon's plane: unit normal (by its turning) and offset.</summary>
        static Tuple<Vector3D, double> Plane(List<Point3D> poly)
        {
            var n = Newell(poly);
            n.Length = 1;
            return Tuple.Create(n, Dot(n, new Vector3D(poly[0].X, poly[0].Y, poly[0].Z)));
        }

        /// <summary>Cuts a convex polygon by the plane into its parts in front and behind (null where none);
        /// false when it lies in the plane.</summary>
        static bool Split(List<Point3D> poly, Tuple<Vector3D, double> pl, double eps, out List<Point3D> front, out List<Point3D> back)
        {
            var d = poly.Select(p => Dot(pl.Item1, new Vector3D(p.X, p.Y, p.Z)) - pl.Item2).ToList();
            front = new List<Point3D>(); back = new List<Point3D>();
            if (d.All(x => Math.Abs(x) <= eps)) return false;
            for (int i = 0; i < poly.Count; i++)
            {
                int j = (i + 1) % poly.Count;
                if (d[i] >= -eps) front.Add(poly[i]);
                if (d[i] <= eps) back.Add(poly[i]);
                if ((d[i] > eps && d[j] < -eps) || (d[i] < -eps && d[j] > eps))
                {
                    double t = d[i] / (d[i] - d[j]);
                    Point3D p = poly[i], q = poly[j];
                    var x = new Point3D(p.X + t * (q.X - p.X), p.Y + t * (q.Y - p.Y), p.Z + t * (q.Z - p.Z));
                    front.Add(x); back.Add(x);
                }
            }
            if (!d.Any(x => x > eps)) front = null;
            if (!d.Any(x => x < -eps)) back = null;
            return true;
        }
    }
}
