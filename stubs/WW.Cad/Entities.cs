// Stand-in for the WW.Cad library (WW.Cad.Model.Entities): the DXF entities the parts use, with their
// DXF group codes (read and write), cloning and the geometry used for bounds and plain GDI drawing.
using System;
using System.Collections.Generic;
using System.Globalization;
using WW.Cad.Drawing;
using WW.Cad.IO;
using WW.Cad.Model.Objects;
using WW.Cad.Model.Tables;
using WW.Math;

namespace WW.Cad.Model.Entities
{
    public class DxfEntityCollection : List<DxfEntity> { }

    public enum ImageDisplayFlags { None = 0, ShowImage = 1, ShowImageWhenNotAlignedWithScreen = 2, UseClippingBoundary = 4, TransparencyIsOn = 8 }

    /// <summary>Entity colour: ByLayer (default), ByBlock, an AutoCAD colour index or an RGB value.</summary>
    public struct EntityColor
    {
        private short m_index; private int m_rgb; private bool m_isRgb, m_set;
        public static readonly EntityColor ByLayer = CreateFromColorIndex(256);
        public static readonly EntityColor ByBlock = CreateFromColorIndex(0);
        public short ColorIndex { get { return m_set ? m_index : (short)256; } }
        public bool IsByLayer { get { return !m_isRgb && ColorIndex == 256; } }
        public bool IsByBlock { get { return !m_isRgb && ColorIndex == 0; } }
        internal bool IsRgb { get { return m_isRgb; } }
        internal int Rgb { get { return m_rgb; } }
        public static EntityColor CreateFromColorIndex(short index) { EntityColor c = new EntityColor(); c.m_index = index; c.m_set = true; return c; }
        public static EntityColor CreateFromRgb(int rgb) { EntityColor c = CreateFromColorIndex(7); c.m_rgb = rgb & 0xFFFFFF; c.m_isRgb = true; return c; }

        /// <summary>The colour as ARGB (an index colour as drawn on a white background).</summary>
        public int ToArgb() { return m_isRgb ? (int)(0xFF000000u | (uint)m_rgb) : IndexToColor(ColorIndex, false).ToArgb(); }

        internal static System.Drawing.Color IndexToColor(int index, bool blackBackground)
        {
            switch (index)
            {
                case 1: return System.Drawing.Color.Red;
                case 2: return System.Drawing.Color.Yellow;
                case 3: return System.Drawing.Color.Lime;
                case 4: return System.Drawing.Color.Cyan;
                case 5: return System.Drawing.Color.Blue;
                case 6: return System.Drawing.Color.Magenta;
                case 8: return System.Drawing.Color.Gray;
                case 9: return System.Drawing.Color.LightGray;
                // Every index from 10 to 255 falls to black or white here, while the AutoCAD
                // colour index gives each of those numbers its own colour.
                default: return blackBackground ? System.Drawing.Color.White : System.Drawing.Color.Black;
            }
        }
    }

    public static class EntityColors
    {
        public static readonly EntityColor ByLayer = EntityColor.ByLayer;
        public static readonly EntityColor ByBlock = EntityColor.ByBlock;
        public static readonly EntityColor Red = EntityColor.CreateFromColorIndex(1);
        public static readonly EntityColor Yellow = EntityColor.CreateFromColorIndex(2);
        public static readonly EntityColor Green = EntityColor.CreateFromColorIndex(3);
        public static readonly EntityColor Cyan = EntityColor.CreateFromColorIndex(4);
        public static readonly EntityColor Blue = EntityColor.CreateFromColorIndex(5);
        public static readonly EntityColor Magenta = EntityColor.CreateFromColorIndex(6);
        public static readonly EntityColor White = EntityColor.CreateFromColorIndex(7);
    }

    public abstract class DxfEntity
    {
        protected DxfEntity() { Visible = true; Color = EntityColor.ByLayer; }

        /// <summary>The DXF entity name, e.g. "LINE", "INSERT", "DIMENSION".</summary>
        public abstract string EntityType { get; }
        public bool Visible { get; set; }
        public EntityColor Color { get; set; }
        public DxfLayer Layer { get; set; }

        public virtual DxfEntity Clone(CloneContext cloneContext)
        {
            DxfEntity e = (DxfEntity)MemberwiseClone();
            e.CopyDeep();
            if (Layer != null && cloneContext != null && cloneContext.TargetModel != null)
            {
                DxfLayer l = cloneContext.TargetModel.GetLayer(Layer.Name, false);
                if (l == null && cloneContext.ReferenceResolution == ReferenceResolutionType.CloneMissing)
                {
                    l = new DxfLayer(Layer.Name) { Color = Layer.Color, Enabled = Layer.Enabled };
                    cloneContext.TargetModel.Layers.Add(l);
                }
                if (l != null) e.Layer = l;
            }
            return e;
        }
        protected virtual void CopyDeep() { }

        // ---- DXF group codes ----
        internal static double D(string v) { return double.Parse(v.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture); }
        internal static int I(string v) { return (int)D(v); }
        internal static Point3D SetAxis(Point3D p, int code, double v)
        {
            switch (code / 10) { case 1: p.X = v; break; case 2: p.Y = v; break; case 3: p.Z = v; break; }
            return p;
        }
        /// <summary>Reads one group code of this entity; codes 10-39 ending in n go to point n.</summary>
        internal virtual void ReadCode(int code, string value, DxfModel model)
        {
            switch (code)
            {
                case 8: Layer = model.GetLayer(value, true); break;
                case 62: Color = EntityColor.CreateFromColorIndex((short)I(value)); break;
                case 420: Color = EntityColor.CreateFromRgb(I(value)); break;
                case 60: Visible = I(value) == 0; break;
                default:
                    if (code >= 10 && code < 40) SetPoint(code % 10, SetAxis(GetPoint(code % 10), code, D(value)));
                    else ReadValue(code, value);
                    break;
            }
        }
        internal virtual Point3D GetPoint(int n) { return Point3D.Zero; }
        internal virtual void SetPoint(int n, Point3D p) { }
        internal virtual void ReadValue(int code, string value) { }

        internal virtual void Write(DxfTextWriter w)
        {
            w.Pair(0, EntityType);
            w.Pair(8, Layer != null ? Layer.Name : "0");
            if (Color.IsRgb) { w.Pair(62, Color.ColorIndex); w.Pair(420, Color.Rgb); }
            else if (!Color.IsByLayer) w.Pair(62, Color.ColorIndex);
            if (!Visible) w.Pair(60, 1);
            WriteData(w);
        }
        internal abstract void WriteData(DxfTextWriter w);

        // ---- geometry for bounds and drawing ----
        internal void Render(RenderSink sink, Matrix4D m, EntityColor byBlock)
        {
            if (!Visible || (Layer != null && !Layer.Enabled)) return;
            EntityColor c = Color.IsByBlock ? byBlock : Color;
            if (c.IsByLayer) c = Layer != null ? Layer.Color : EntityColor.CreateFromColorIndex(7);
            sink.CurrentColor = c.IsRgb ? System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(c.Rgb)) : EntityColor.IndexToColor(c.ColorIndex, sink.BlackBackground);
            RenderGeometry(sink, m, c);
        }
        internal abstract void RenderGeometry(RenderSink sink, Matrix4D m, EntityColor own);

        internal static List<Point3D> ArcPoints(Point3D center, double r, double a0, double a1)
        {
            while (a1 <= a0) a1 += 2 * System.Math.PI;
            int n = System.Math.Max(8, (int)((a1 - a0) / (2 * System.Math.PI) * 72));
            List<Point3D> pts = new List<Point3D>();
            for (int i = 0; i <= n; i++)
            {
                double a = a0 + (a1 - a0) * i / n;
                pts.Add(new Point3D(center.X + r * System.Math.Cos(a), center.Y + r * System.Math.Sin(a), center.Z));
            }
            return pts;
        }
        internal static double Rad(string deg) { return D(deg) * System.Math.PI / 180.0; }
        internal static double Deg(double rad) { return rad * 180.0 / System.Math.PI; }
    }

    public class DxfLine : DxfEntity
    {
        public DxfLine() { }
        public DxfLine(Point3D start, Point3D end) { Start = start; End = end; }
        public DxfLine(Point2D start, Point2D end) : this(new Point3D(start, 0), new Point3D(end, 0)) { }
        public override string EntityType { get { return "LINE"; } }
        public Point3D Start { get; set; }
        public Point3D End { get; set; }
        internal override Point3D GetPoint(int n) { return n == 0 ? Start : End; }
        internal override void SetPoint(int n, Point3D p) { if (n == 0) Start = p; else if (n == 1) End = p; }
        internal override void WriteData(DxfTextWriter w) { w.Point(10, Start); w.Point(11, End); }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own) { s.Polyline(new List<Point3D> { m.Transform(Start), m.Transform(End) }, false); }
    }

    public class DxfPoint : DxfEntity
    {
        public DxfPoint() { }
        public DxfPoint(Point3D position) { Position = position; }
        public override string EntityType { get { return "POINT"; } }
        public Point3D Position { get; set; }
        internal override Point3D GetPoint(int n) { return Position; }
        internal override void SetPoint(int n, Point3D p) { if (n == 0) Position = p; }
        internal override void WriteData(DxfTextWriter w) { w.Point(10, Position); }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own) { Point3D p = m.Transform(Position); s.Polyline(new List<Point3D> { p, p }, false); }
    }

    public class DxfCircle : DxfEntity
    {
        public DxfCircle() { }
        public DxfCircle(Point3D center, double radius) { Center = center; Radius = radius; }
        public override string EntityType { get { return "CIRCLE"; } }
        public Point3D Center { get; set; }
        public double Radius { get; set; }
        internal override Point3D GetPoint(int n) { return Center; }
        internal override void SetPoint(int n, Point3D p) { if (n == 0) Center = p; }
        internal override void ReadValue(int code, string v) { if (code == 40) Radius = D(v); }
        internal override void WriteData(DxfTextWriter w) { w.Point(10, Center); w.Pair(40, Radius); }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            s.Polyline(ArcPoints(Center, Radius, 0, 2 * System.Math.PI).ConvertAll(p => m.Transform(p)), true);
        }
    }

    /// <summary>Arc; angles in radians (DXF stores degrees).</summary>
    public class DxfArc : DxfCircle
    {
        public DxfArc() { }
        public DxfArc(Point3D center, double radius, double startAngle, double endAngle) : base(center, radius) { StartAngle = startAngle; EndAngle = endAngle; }
        public override string EntityType { get { return "ARC"; } }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }
        internal override void ReadValue(int code, string v)
        {
            if (code == 50) StartAngle = Rad(v); else if (code == 51) EndAngle = Rad(v); else base.ReadValue(code, v);
        }
        internal override void WriteData(DxfTextWriter w) { base.WriteData(w); w.Pair(50, Deg(StartAngle)); w.Pair(51, Deg(EndAngle)); }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            s.Polyline(ArcPoints(Center, Radius, StartAngle, EndAngle).ConvertAll(p => m.Transform(p)), false);
        }
    }

    public class DxfLwPolyline : DxfEntity
    {
        public class Vertex
        {
            public Vertex() { }
            public Vertex(Point2D position) { Position = position; }
            public Vertex(double x, double y) { Position = new Point2D(x, y); }
            public Point2D Position { get; set; }
            public double Bulge { get; set; }
        }
        public class VertexCollection : List<Vertex>
        {
            public void Add(Point2D position) { Add(new Vertex(position)); }
        }

        public DxfLwPolyline() { Vertices = new VertexCollection(); }
        public override string EntityType { get { return "LWPOLYLINE"; } }
        public VertexCollection Vertices { get; private set; }
        public bool Closed { get; set; }
        public double Elevation { get; set; }
        protected override void CopyDeep()
        {
            VertexCollection old = Vertices; Vertices = new VertexCollection();
            foreach (Vertex v in old) Vertices.Add(new Vertex(v.Position) { Bulge = v.Bulge });
        }
        internal override void ReadCode(int code, string v, DxfModel model)
        {
            switch (code)
            {
                case 10: Vertices.Add(new Vertex(D(v), 0)); break;
                case 20: if (Vertices.Count > 0) Vertices[Vertices.Count - 1].Position = new Point2D(Vertices[Vertices.Count - 1].Position.X, D(v)); break;
                case 42: if (Vertices.Count > 0) Vertices[Vertices.Count - 1].Bulge = D(v); break;
                case 70: Closed = (I(v) & 1) != 0; break;
                case 38: Elevation = D(v); break;
                default: base.ReadCode(code, v, model); break;
            }
        }
        internal override void WriteData(DxfTextWriter w)
        {
            w.Pair(90, Vertices.Count); w.Pair(70, Closed ? 1 : 0);
            if (Elevation != 0) w.Pair(38, Elevation);
            foreach (Vertex v in Vertices) { w.Pair(10, v.Position.X); w.Pair(20, v.Position.Y); if (v.Bulge != 0) w.Pair(42, v.Bulge); }
        }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            List<Point3D> pts = new List<Point3D>();
            for (int i = 0; i < Vertices.Count; i++)
            {
                Point3D a = new Point3D(Vertices[i].Position, Elevation);
                bool last = i == Vertices.Count - 1;
                if (last && !Closed) { pts.Add(a); break; }
                Point3D b = new Point3D(Vertices[last ? 0 : i + 1].Position, Elevation);
                AddBulgeSegment(pts, a, b, Vertices[i].Bulge);
            }
            s.Polyline(pts.ConvertAll(p => m.Transform(p)), Closed);
        }
        /// <summary>Adds a (without b) and, for a bulge, the arc points between a and b.</summary>
        internal static void AddBulgeSegment(List<Point3D> pts, Point3D a, Point3D b, double bulge)
        {
            if (bulge == 0) { pts.Add(a); return; }
            double theta = 4 * System.Math.Atan(bulge), chord = (b - a).GetLength();
            if (chord == 0) { pts.Add(a); return; }
            double r = chord / (2 * System.Math.Sin(theta / 2));
            double mx = (a.X + b.X) / 2, my = (a.Y + b.Y) / 2, d = r * System.Math.Cos(theta / 2);
            double nx = -(b.Y - a.Y) / chord, ny = (b.X - a.X) / chord;
            Point3D c = new Point3D(mx + nx * d, my + ny * d, a.Z);
            double a0 = System.Math.Atan2(a.Y - c.Y, a.X - c.X);
            int n = System.Math.Max(4, (int)(System.Math.Abs(theta) / (2 * System.Math.PI) * 72));
            double rr = System.Math.Abs(r);
            for (int i = 0; i < n; i++)
            {
                double ang = a0 + theta * i / n;
                pts.Add(new Point3D(c.X + rr * System.Math.Cos(ang), c.Y + rr * System.Math.Sin(ang), a.Z));
            }
        }
    }

    public class DxfVertex2D
    {
        public DxfVertex2D() { }
        public DxfVertex2D(Point2D position) { Position = position; }
        public Point2D Position { get; set; }
        public double Bulge { get; set; }
    }
    public class DxfVertex3D
    {
        public DxfVertex3D() { }
        public DxfVertex3D(Point3D position) { Position = position; }
        public Point3D Position { get; set; }
    }

    /// <summary>Old-style POLYLINE (2D); its VERTEX records follow it in the file.</summary>
    public class DxfPolyline2D : DxfEntity
    {
        public DxfPolyline2D() { Vertices = new List<DxfVertex2D>(); }
        public override string EntityType { get { return "POLYLINE"; } }
        public List<DxfVertex2D> Vertices { get; private set; }
        public bool Closed { get; set; }
        protected override void CopyDeep() { Vertices = Vertices.ConvertAll(v => new DxfVertex2D(v.Position) { Bulge = v.Bulge }); }
        internal override void ReadValue(int code, string v) { if (code == 70) Closed = (I(v) & 1) != 0; }
        internal virtual void AddVertex(Point3D p, double bulge) { Vertices.Add(new DxfVertex2D((Point2D)p) { Bulge = bulge }); }
        internal override void WriteData(DxfTextWriter w)
        {
            w.Pair(66, 1); w.Point(10, Point3D.Zero); w.Pair(70, Closed ? 1 : 0);
            foreach (DxfVertex2D v in Vertices) { w.Pair(0, "VERTEX"); w.Pair(8, Layer != null ? Layer.Name : "0"); w.Point(10, new Point3D(v.Position, 0)); if (v.Bulge != 0) w.Pair(42, v.Bulge); }
            w.Pair(0, "SEQEND");
        }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            List<Point3D> pts = new List<Point3D>();
            for (int i = 0; i < Vertices.Count; i++)
            {
                bool last = i == Vertices.Count - 1;
                Point3D a = new Point3D(Vertices[i].Position, 0);
                if (last && !Closed) { pts.Add(a); break; }
                DxfLwPolyline.AddBulgeSegment(pts, a, new Point3D(Vertices[last ? 0 : i + 1].Position, 0), Vertices[i].Bulge);
            }
            s.Polyline(pts.ConvertAll(p => m.Transform(p)), Closed);
        }
    }

    /// <summary>Old-style POLYLINE with the 3D flag (70 bit 8).</summary>
    public class DxfPolyline3D : DxfEntity
    {
        public DxfPolyline3D() { Vertices = new List<DxfVertex3D>(); }
        public override string EntityType { get { return "POLYLINE"; } }
        public List<DxfVertex3D> Vertices { get; private set; }
        public bool Closed { get; set; }
        protected override void CopyDeep() { Vertices = Vertices.ConvertAll(v => new DxfVertex3D(v.Position)); }
        internal override void ReadValue(int code, string v) { if (code == 70) Closed = (I(v) & 1) != 0; }
        internal override void WriteData(DxfTextWriter w)
        {
            w.Pair(66, 1); w.Point(10, Point3D.Zero); w.Pair(70, 8 | (Closed ? 1 : 0));
            foreach (DxfVertex3D v in Vertices) { w.Pair(0, "VERTEX"); w.Pair(8, Layer != null ? Layer.Name : "0"); w.Point(10, v.Position); w.Pair(70, 32); }
            w.Pair(0, "SEQEND");
        }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            s.Polyline(Vertices.ConvertAll(v => m.Transform(v.Position)), Closed);
        }
    }

    /// <summary>Single-line text; rotation in radians.</summary>
    public class DxfText : DxfEntity
    {
        public DxfText() { Height = 1; }
        public DxfText(string text, Point3D position, double height) { Text = text; AlignmentPoint1 = position; Height = height; }
        public override string EntityType { get { return "TEXT"; } }
        public string Text { get; set; }
        public double Height { get; set; }
        public double Rotation { get; set; }
        public Point3D AlignmentPoint1 { get; set; }
        public Point3D AlignmentPoint2 { get; set; }
        public int HorizontalAlignment { get; set; }
        public int VerticalAlignment { get; set; }
        internal override Point3D GetPoint(int n) { return n == 0 ? AlignmentPoint1 : AlignmentPoint2; }
        internal override void SetPoint(int n, Point3D p) { if (n == 0) AlignmentPoint1 = p; else if (n == 1) AlignmentPoint2 = p; }
        internal override void ReadValue(int code, string v)
        {
            switch (code)
            {
                case 1: Text = v; break;
                case 40: Height = D(v); break;
                case 50: Rotation = Rad(v); break;
                case 72: HorizontalAlignment = I(v); break;
                case 73: VerticalAlignment = I(v); break;
            }
        }
        internal override void WriteData(DxfTextWriter w)
        {
            w.Point(10, AlignmentPoint1); w.Pair(40, Height); w.Pair(1, Text ?? "");
            if (Rotation != 0) w.Pair(50, Deg(Rotation));
            if (HorizontalAlignment != 0 || VerticalAlignment != 0) { w.Pair(72, HorizontalAlignment); w.Point(11, AlignmentPoint2); w.Pair(73, VerticalAlignment); }
        }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            bool aligned = HorizontalAlignment != 0 || VerticalAlignment != 0;
            double width = RenderSink.TextWidth(Text, Height);
            // Only horizontal codes 1, 2 and 4 move the text here. In DXF, code 72 values 3
            // (aligned) and 5 (fit) stretch the text between the first and second alignment
            // points, but this stub draws it unstretched from the second point.
            double shift = !aligned ? 0 : (HorizontalAlignment == 1 || HorizontalAlignment == 4) ? width / 2 : HorizontalAlignment == 2 ? width : 0;
            Vector3D dir = new Vector3D(System.Math.Cos(Rotation), System.Math.Sin(Rotation), 0), up = new Vector3D(-dir.Y, dir.X, 0);
            // VerticalAlignment only decides whether the second point is used: the baseline always
            // sits on that point. DXF code 73 values 1, 2 and 3 instead put the bottom, middle or
            // top of the text there.
            Point3D baseLeft = (aligned ? AlignmentPoint2 : AlignmentPoint1) - shift * dir;
            s.Text(Text, m, baseLeft + Height * up, dir, up, Height);
        }
    }

    /// <summary>Multi-line text; drawn from its insertion point as the top-left corner.</summary>
    public class DxfMText : DxfEntity
    {
        public DxfMText() { Height = 1; AttachmentPoint = 1; }
        public DxfMText(string text, Point3D insertionPoint, double height) : this() { Text = text; InsertionPoint = insertionPoint; Height = height; }
        public override string EntityType { get { return "MTEXT"; } }
        public string Text { get; set; }
        public double Height { get; set; }
        public double Rotation { get; set; }
        public double ReferenceRectangleWidth { get; set; }
        public int AttachmentPoint { get; set; }
        public Point3D InsertionPoint { get; set; }
        private string m_chunks;
        internal override Point3D GetPoint(int n) { return InsertionPoint; }
        internal override void SetPoint(int n, Point3D p) { if (n == 0) InsertionPoint = p; }
        internal override void ReadValue(int code, string v)
        {
            switch (code)
            {
                case 3: m_chunks += v; break;
                case 1: Text = m_chunks + v; m_chunks = null; break;
                case 40: Height = D(v); break;
                case 41: ReferenceRectangleWidth = D(v); break;
                case 50: Rotation = Rad(v); break;
                case 71: AttachmentPoint = I(v); break;
            }
        }
        internal override void WriteData(DxfTextWriter w)
        {
            w.Point(10, InsertionPoint); w.Pair(40, Height); w.Pair(41, ReferenceRectangleWidth); w.Pair(71, AttachmentPoint);
            string t = Text ?? "";
            while (t.Length > 250) { w.Pair(3, t.Substring(0, 250)); t = t.Substring(250); }
            w.Pair(1, t);
            if (Rotation != 0) w.Pair(50, Deg(Rotation));
        }
        internal string PlainText()
        {
            string t = (Text ?? "").Replace("\\P", "\n");
            // Only codes that end in a semicolon are removed, so toggles such as \L or \O stay in
            // the shown text: "{\Lword}" becomes "\Lword". AutoCAD reads those toggles as
            // underline and overline switches.
            t = System.Text.RegularExpressions.Regex.Replace(t, @"\\[A-Za-z][^;\\{}]*;", "");
            return t.Replace("{", "").Replace("}", "");
        }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            Vector3D dir = new Vector3D(System.Math.Cos(Rotation), System.Math.Sin(Rotation), 0), up = new Vector3D(-dir.Y, dir.X, 0);
            // AttachmentPoint and ReferenceRectangleWidth do not change the drawing here. In DXF,
            // code 71 picks which of nine points (1 top left to 9 bottom right) sits at the
            // insertion point, and lines wrap at the reference width.
            s.Text(PlainText(), m, InsertionPoint, dir, up, Height);
        }
    }

    /// <summary>Block reference; rotation in radians.</summary>
    public class DxfInsert : DxfEntity
    {
        public DxfInsert() { ScaleFactor = new Vector3D(1, 1, 1); }
        public DxfInsert(DxfBlock block, Point3D insertionPoint) : this() { Block = block; InsertionPoint = insertionPoint; }
        public override string EntityType { get { return "INSERT"; } }
        public DxfBlock Block { get; set; }
        public Point3D InsertionPoint { get; set; }
        public Vector3D ScaleFactor { get; set; }
        public double Rotation { get; set; }
        internal string BlockName;
        internal override Point3D GetPoint(int n) { return InsertionPoint; }
        internal override void SetPoint(int n, Point3D p) { if (n == 0) InsertionPoint = p; }
        internal override void ReadValue(int code, string v)
        {
            Vector3D s = ScaleFactor;
            switch (code)
            {
                case 2: BlockName = v; break;
                case 41: s.X = D(v); break;
                case 42: s.Y = D(v); break;
                case 43: s.Z = D(v); break;
                case 50: Rotation = Rad(v); break;
            }
            ScaleFactor = s;
        }
        internal override void WriteData(DxfTextWriter w)
        {
            w.Pair(2, Block != null ? Block.Name : BlockName); w.Point(10, InsertionPoint);
            w.Pair(41, ScaleFactor.X); w.Pair(42, ScaleFactor.Y); w.Pair(43, ScaleFactor.Z);
            if (Rotation != 0) w.Pair(50, Deg(Rotation));
        }
        public Matrix4D BasicBlockInsertionTransformation
        {
            get
            {
                Point3D bp = Block != null ? Block.BasePoint : Point3D.Zero;
                return Transformation4D.Translation(InsertionPoint - Point3D.Zero) * Transformation4D.RotateZ(Rotation)
                    * Transformation4D.Scaling(ScaleFactor.X, ScaleFactor.Y, ScaleFactor.Z) * Transformation4D.Translation(Point3D.Zero - bp);
            }
        }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            if (Block == null || s.Depth > 32) return;
            Matrix4D mi = m * BasicBlockInsertionTransformation;
            s.Depth++;
            foreach (DxfEntity e in Block.Entities) e.Render(s, mi, own);
            s.Depth--;
        }
    }

    public class DxfDimensionStyleOverrides
    {
        /// <summary>Text height used by GenerateBlock; 0 = the default 2.5.</summary>
        public double TextHeight { get; set; }
    }

    /// <summary>Dimension: its look is the entities of its (anonymous) block, drawn in model coordinates.</summary>
    public class DxfDimension : DxfEntity
    {
        public DxfDimension() { DimensionStyleOverrides = new DxfDimensionStyleOverrides(); }
        public override string EntityType { get { return "DIMENSION"; } }
        public DxfBlock Block { get; set; }
        public DxfDimensionStyleOverrides DimensionStyleOverrides { get; private set; }
        /// <summary>DXF code 70 low bits: 0 linear (rotated), 1 aligned, 2 angular, 3 diameter, 4 radial, ...</summary>
        public int DimensionType { get; set; }
        public string Text { get; set; }
        public double Rotation { get; set; }
        public Point3D DimensionLineLocation { get; set; }
        public Point3D TextMiddlePoint { get; set; }
        public Point3D ExtensionLine1StartPoint { get; set; }
        public Point3D ExtensionLine2StartPoint { get; set; }
        internal string BlockName;
        private int m_flags;
        protected override void CopyDeep()
        {
            DxfDimensionStyleOverrides o = new DxfDimensionStyleOverrides { TextHeight = DimensionStyleOverrides.TextHeight };
            DimensionStyleOverrides = o;
        }
        internal override Point3D GetPoint(int n)
        {
            return n == 0 ? DimensionLineLocation : n == 1 ? TextMiddlePoint : n == 3 ? ExtensionLine1StartPoint : n == 4 ? ExtensionLine2StartPoint : Point3D.Zero;
        }
        internal override void SetPoint(int n, Point3D p)
        {
            if (n == 0) DimensionLineLocation = p; else if (n == 1) TextMiddlePoint = p;
            else if (n == 3) ExtensionLine1StartPoint = p; else if (n == 4) ExtensionLine2StartPoint = p;
        }
        internal override void ReadValue(int code, string v)
        {
            switch (code)
            {
                case 1: Text = v; break;
                case 2: BlockName = v; break;
                case 50: Rotation = Rad(v); break;
                case 70: m_flags = I(v); DimensionType = m_flags & 7; break;
            }
        }
        internal override void WriteData(DxfTextWriter w)
        {
            w.Pair(2, Block != null ? Block.Name : BlockName); w.Point(10, DimensionLineLocation); w.Point(11, TextMiddlePoint);
            w.Pair(70, (m_flags & ~7) | DimensionType); if (!string.IsNullOrEmpty(Text)) w.Pair(1, Text);
            w.Point(13, ExtensionLine1StartPoint); w.Point(14, ExtensionLine2StartPoint);
            if (Rotation != 0) w.Pair(50, Deg(Rotation));
        }

        /// <summary>Rebuilds the block: extension lines, dimension line and measurement text (linear and aligned
        /// dimensions; other kinds get only their text).</summary>
        public void GenerateBlock()
        {
            if (Block == null) return;
            Block.Entities.Clear();
            double h = DimensionStyleOverrides.TextHeight > 0 ? DimensionStyleOverrides.TextHeight : 2.5;
            Point3D p1 = ExtensionLine1StartPoint, p2 = ExtensionLine2StartPoint, dl = DimensionLineLocation;
            string measure = "";
            Point3D textAt = TextMiddlePoint;
            if (DimensionType == 0 || DimensionType == 1)
            {
                Vector3D d = DimensionType == 1 ? p2 - p1 : new Vector3D(System.Math.Cos(Rotation), System.Math.Sin(Rotation), 0);
                double len = d.GetLength();
                if (len > 0)
                {
                    d = d * (1 / len);
                    Vector3D v1 = p1 - dl, v2 = p2 - dl;
                    Point3D q1 = dl + (v1.X * d.X + v1.Y * d.Y + v1.Z * d.Z) * d, q2 = dl + (v2.X * d.X + v2.Y * d.Y + v2.Z * d.Z) * d;
                    Block.Entities.Add(new DxfLine(p1, q1));
                    Block.Entities.Add(new DxfLine(p2, q2));
                    Block.Entities.Add(new DxfLine(q1, q2));
                    measure = (q2 - q1).GetLength().ToString("0.##", CultureInfo.InvariantCulture);
                    if (textAt == Point3D.Zero) textAt = new Point3D((q1.X + q2.X) / 2, (q1.Y + q2.Y) / 2, (q1.Z + q2.Z) / 2);
                }
            }
            string text = string.IsNullOrEmpty(Text) ? measure : Text.Replace("<>", measure);
            // The block gets no arrowheads here, while AutoCAD by default ends the dimension line
            // of a dimension with arrowheads.
            if (text != "") Block.Entities.Add(new DxfMText(text, textAt + new Vector3D(-RenderSink.TextWidth(text, h) / 2, h / 2, 0), h));
        }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            if (Block == null) return;
            foreach (DxfEntity e in Block.Entities) e.Render(s, m, own);
        }
    }

    /// <summary>Raster image reference (kept in memory and drawn; not read from or written to DXF here).</summary>
    public class DxfImage : DxfEntity
    {
        public DxfImage() { XAxis = Vector3D.XAxis; YAxis = Vector3D.YAxis; }
        public override string EntityType { get { return "IMAGE"; } }
        public DxfImageDef ImageDef { get; set; }
        public Point3D InsertionPoint { get; set; }
        /// <summary>One pixel's width along X, one pixel's height along Y, in drawing units.</summary>
        public Vector3D XAxis { get; set; }
        public Vector3D YAxis { get; set; }
        public ImageDisplayFlags ImageDisplayFlags { get; set; }
        /// <summary>The clip boundary is the whole image (the only boundary this stand-in draws).</summary>
        public void SetDefaultBoundaryVertices() { }
        internal override void WriteData(DxfTextWriter w) { }
        internal override void RenderGeometry(RenderSink s, Matrix4D m, EntityColor own)
        {
            if (ImageDef == null) return;
            Vector3D u = ImageDef.Size.X * XAxis, v = ImageDef.Size.Y * YAxis;
            s.Image(ImageDef.Filename, m.Transform(InsertionPoint), m.Transform(InsertionPoint + u), m.Transform(InsertionPoint + v), m.Transform(InsertionPoint + u + v));
        }
    }
}
