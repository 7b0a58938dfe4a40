// Stand-in for the WW.Cad library (WW.Cad.Drawing, WW.Cad.Drawing.GDI, WW.Cad.Base): model bounds and a plain
// GDI+ drawing of lines, polylines, arcs, circles, text, inserts, dimensions and images.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using WW.Cad.Model;
using WW.Cad.Model.Entities;
using WW.Math;

namespace WW.Cad.Drawing
{
    /// <summary>Receives the geometry of entities, already transformed.</summary>
    internal abstract class RenderSink
    {
        public System.Drawing.Color CurrentColor;
        public bool BlackBackground;
        public int Depth;
        public abstract void Polyline(List<Point3D> pts, bool closed);
        public abstract void Text(string text, Matrix4D m, Point3D topLeft, Vector3D dir, Vector3D up, double height);
        public virtual void Image(string file, Point3D p00, Point3D p10, Point3D p01, Point3D p11) { Polyline(new List<Point3D> { p00, p10, p11, p01 }, true); }

        /// <summary>Rough text width: 0.6 of the height per character of the longest line.</summary>
        public static double TextWidth(string text, double height)
        {
            int n = 0;
            foreach (string l in (text ?? "").Split('\n')) n = System.Math.Max(n, l.Length);
            return 0.6 * height * n;
        }

        public void RenderModel(DxfModel model, Matrix4D m)
        {
            if (model == null) return;
            foreach (DxfEntity e in model.Entities) e.Render(this, m, EntityColor.CreateFromColorIndex(7));
        }
    }

    internal class BoundsSink : RenderSink
    {
        public readonly Bounds3D Bounds;
        public BoundsSink(Bounds3D b) { Bounds = b; }
        public override void Polyline(List<Point3D> pts, bool closed) { foreach (Point3D p in pts) Bounds.Update(p); }
        public override void Text(string text, Matrix4D m, Point3D topLeft, Vector3D dir, Vector3D up, double height)
        {
            string[] lines = (text ?? "").Split('\n');
            Vector3D w = TextWidth(text, height) * dir, h = (height * 1.5 * lines.Length) * up;
            foreach (Point3D p in new[] { topLeft, topLeft + w, topLeft - h, topLeft + w - h }) Bounds.Update(m.Transform(p));
        }
    }

    /// <summary>An entity found by EntitySelector; Parent is the insert it was drawn through (Nothing at top level).</summary>
    public class RenderedEntityInfo
    {
        public DxfEntity Entity { get; internal set; }
        public RenderedEntityInfo Parent { get; internal set; }
    }

    /// <summary>Finds the top-level entities drawn within a distance (in target units) of a point.</summary>
    public static class EntitySelector
    {
        private class HitSink : RenderSink
        {
            public Point2D Point; public double Distance; public bool Hit;
            public override void Polyline(List<Point3D> pts, bool closed)
            {
                for (int i = 0; i < pts.Count; i++)
                {
                    if (i == pts.Count - 1 && !closed && pts.Count > 1) break;
                    Point3D a = pts[i], b = pts[(i + 1) % pts.Count];
                    double dx = b.X - a.X, dy = b.Y - a.Y, l2 = dx * dx + dy * dy;
                    double t = l2 == 0 ? 0 : System.Math.Max(0, System.Math.Min(1, ((Point.X - a.X) * dx + (Point.Y - a.Y) * dy) / l2));
                    double ex = a.X + t * dx - Point.X, ey = a.Y + t * dy - Point.Y;
                    if (ex * ex + ey * ey <= Distance * Distance) Hit = true;
                }
            }
            /// <summary>
            /// An empty body: text gives no hit in this stub, so text and multi-line text are never
            /// selected here, unlike the library, whose selection also reaches text.
            /// </summary>
            public override void Text(string text, Matrix4D m, Point3D topLeft, Vector3D dir, Vector3D up, double height) { }
        }

        public static IList<RenderedEntityInfo> GetEntitiesCloseToPoint(DxfModel model, GraphicsConfig config, Matrix4D transform, Point2D point, double distance)
        {
            var found = new List<RenderedEntityInfo>();
            if (model == null) return found;
            foreach (DxfEntity e in model.Entities)
            {
                var sink = new HitSink { Point = point, Distance = distance };
                e.Render(sink, transform, EntityColor.CreateFromColorIndex(7));
                if (sink.Hit) found.Add(new RenderedEntityInfo { Entity = e });
            }
            return found;
        }
    }

    public class GraphicsConfig
    {
        public GraphicsConfig(System.Drawing.Color backColor) { BackColor = backColor; }
        public System.Drawing.Color BackColor { get; private set; }
        public static readonly GraphicsConfig WhiteBackground = new GraphicsConfig(System.Drawing.Color.White);
        public static readonly GraphicsConfig WhiteBackgroundCorrectForBackColor = new GraphicsConfig(System.Drawing.Color.White);
        public static readonly GraphicsConfig BlackBackground = new GraphicsConfig(System.Drawing.Color.Black);
        internal bool IsDark { get { return BackColor.GetBrightness() < 0.5f; } }
    }

    /// <summary>Bounds of a model's entities in model coordinates.</summary>
    public class BoundsCalculator
    {
        public BoundsCalculator() { Bounds = new Bounds3D(); }
        public Bounds3D Bounds { get; private set; }
        public void GetBounds(DxfModel model) { GetBounds(model, Matrix4D.Identity); }
        public void GetBounds(DxfModel model, Matrix4D transform)
        {
            Bounds = new Bounds3D();
            new BoundsSink(Bounds).RenderModel(model, transform);
        }
    }

    public static class PaperSizes
    {
        /// <summary>Paper size in hundredths of an inch (portrait).</summary>
        public static PaperSize GetPaperSize(PaperKind kind)
        {
            switch (kind)
            {
                case PaperKind.A3: return new PaperSize("A3", 1169, 1654);
                case PaperKind.A4: return new PaperSize("A4", 827, 1169);
                case PaperKind.Letter: return new PaperSize("Letter", 850, 1100);
                default: throw new NotSupportedException("Paper kind " + kind + " is not known to this stand-in.");
            }
        }
    }
}

namespace WW.Cad.Drawing.GDI
{
    internal class GdiSink : RenderSink
    {
        private readonly Graphics m_g;
        public GdiSink(Graphics g) { m_g = g; }
        public override void Polyline(List<Point3D> pts, bool closed)
        {
            if (pts.Count == 0) return;
            PointF[] p = pts.ConvertAll(q => new PointF((float)q.X, (float)q.Y)).ToArray();
            using (Pen pen = new Pen(CurrentColor))
            {
                if (p.Length == 1 || (p.Length == 2 && p[0] == p[1])) { m_g.FillRectangle(new SolidBrush(CurrentColor), p[0].X, p[0].Y, 1, 1); return; }
                if (closed) m_g.DrawPolygon(pen, p); else m_g.DrawLines(pen, p);
            }
        }
        public override void Text(string text, Matrix4D m, Point3D topLeft, Vector3D dir, Vector3D up, double height)
        {
            if (string.IsNullOrEmpty(text)) return;
            Point3D o = m.Transform(topLeft);
            Vector3D d = m.Transform(dir), u = m.Transform(height * up);
            float px = (float)u.GetLength();
            if (px < 1 || px > 5000 || float.IsNaN(px)) return;
            var state = m_g.Save();
            m_g.TranslateTransform((float)o.X, (float)o.Y);
            m_g.RotateTransform((float)(System.Math.Atan2(d.Y, d.X) * 180 / System.Math.PI));
            // Every string is drawn in the generic sans-serif face here, whatever the entity's
            // text style, whereas AutoCAD draws text in the font that its text style names.
            using (Font f = new Font(FontFamily.GenericSansSerif, px * 1.35f, GraphicsUnit.Pixel))
            using (Brush b = new SolidBrush(CurrentColor))
                m_g.DrawString(text, f, b, -px * 0.2f, -px * 0.25f);
            m_g.Restore(state);
        }
        public override void Image(string file, Point3D p00, Point3D p10, Point3D p01, Point3D p11)
        {
            // image rows run top-down: its top-left is the insertion point plus the Y axis
            if (file != null && System.IO.File.Exists(file))
            {
                try
                {
                    using (Image img = System.Drawing.Image.FromFile(file))
                        m_g.DrawImage(img, new[] { new PointF((float)p01.X, (float)p01.Y), new PointF((float)p11.X, (float)p11.Y), new PointF((float)p00.X, (float)p00.Y) });
                    return;
                }
                catch (Exception) { }
            }
            base.Image(file, p00, p10, p01, p11);
        }
    }

    /// <summary>Draws a model with GDI+ through To2DTransform (model to screen pixels).</summary>
    public class GDIGraphics3D
    {
        private readonly GraphicsConfig m_config;
        private DxfModel m_model;
        public GDIGraphics3D(GraphicsConfig config) { m_config = config ?? GraphicsConfig.WhiteBackground; To2DTransform = Matrix4D.Identity; }
        public Matrix4D To2DTransform { get; set; }
        public void CreateDrawables(DxfModel model) { m_model = model; }
        public void Draw(Graphics graphics, Rectangle drawingBounds) { Draw(graphics, drawingBounds, To2DTransform); }
        public void Draw(Graphics graphics, Rectangle drawingBounds, Matrix4D transform)
        {
            var state = graphics.Save();
            graphics.SetClip(drawingBounds);
            new GdiSink(graphics) { BlackBackground = m_config.IsDark }.RenderModel(m_model, transform);
            graphics.Restore(state);
        }
        /// <summary>Fills bounds with the bounds of the drawables (transformed by modelTransform).</summary>
        public void BoundingBox(Bounds3D bounds) { BoundingBox(bounds, Matrix4D.Identity); }
        public void BoundingBox(Bounds3D bounds, Matrix4D modelTransform) { new BoundsSink(bounds).RenderModel(m_model, modelTransform); }
    }
}

namespace WW.Cad.Base
{
    public static class DxfUtil
    {
        /// <summary>Uniform scale (the largest that fits) mapping the box from1-from2 into to1-to2, with fromCenter
        /// going to toCenter; a flipped target axis (to2 below to1) flips that axis.</summary>
        public static Matrix4D GetScaleTransform(Point3D from1, Point3D from2, Point3D fromCenter, Point3D to1, Point3D to2, Point3D toCenter)
        {
            double fx = System.Math.Abs(from2.X - from1.X), fy = System.Math.Abs(from2.Y - from1.Y);
            double tx = System.Math.Abs(to2.X - to1.X), ty = System.Math.Abs(to2.Y - to1.Y);
            double s = fx > 0 && fy > 0 ? System.Math.Min(tx / fx, ty / fy) : fx > 0 ? tx / fx : fy > 0 ? ty / fy : 1.0;
            double sx = ((to2.X - to1.X) * (from2.X - from1.X) < 0 ? -s : s);
            double sy = ((to2.Y - to1.Y) * (from2.Y - from1.Y) < 0 ? -s : s);
            return Transformation4D.Translation(toCenter - Point3D.Zero) * Transformation4D.Scaling(sx, sy, s) * Transformation4D.Translation(Point3D.Zero - fromCenter);
        }
    }
}

namespace WW.Cad.Actions
{
    /// <summary>Mouse event data handed to interactors (no member is read by the parts).</summary>
    public class CanonicalMouseEventArgs : EventArgs { }
}
