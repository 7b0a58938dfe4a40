// Stand-in for the WW.Cad library (WW.Cad.IO): ASCII DXF reading and writing of the entities in Entities.cs.
// DWG is refused.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using WW.Cad.Model;
using WW.Cad.Model.Entities;
using WW.Cad.Model.Tables;
using WW.Math;

namespace WW.Cad.IO
{
    internal class DxfTextWriter
    {
        private readonly TextWriter m_w;
        public DxfTextWriter(TextWriter w) { m_w = w; }
        public void Pair(int code, string value) { m_w.WriteLine(code.ToString().PadLeft(3)); m_w.WriteLine(value); }
        public void Pair(int code, int value) { Pair(code, value.ToString(CultureInfo.InvariantCulture)); }
        public void Pair(int code, double value) { Pair(code, value.ToString("R", CultureInfo.InvariantCulture)); }
        public void Point(int code, Point3D p) { Pair(code, p.X); Pair(code + 10, p.Y); Pair(code + 20, p.Z); }
    }

    public static class DxfWriter
    {
        /// <summary>Writes the model as ASCII DXF (binary DXF is not written by this stand-in).</summary>
        public static void Write(string filename, DxfModel model, bool binary)
        {
            // Passing true for binary throws NotSupportedException in this stub, whereas the
            // WW.Cad library's DxfWriter writes binary DXF when asked.
            if (binary) throw new NotSupportedException("Binary DXF is not supported by this stand-in.");
            using (StreamWriter sw = new StreamWriter(filename, false, new System.Text.UTF8Encoding(false))) Write(sw, model);
        }
        public static void Write(string filename, DxfModel model) { Write(filename, model, false); }

        public static void Write(TextWriter tw, DxfModel model)
        {
            DxfTextWriter w = new DxfTextWriter(tw);
            // blocks of the model plus any block an entity refers to, by name
            List<DxfBlock> blocks = new List<DxfBlock>();
            HashSet<string> names = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            Action<DxfBlock> addBlock = null;
            Action<IEnumerable<DxfEntity>> scan = ents =>
            {
                foreach (DxfEntity e in ents)
                {
                    DxfBlock b = e is DxfInsert ? ((DxfInsert)e).Block : e is DxfDimension ? ((DxfDimension)e).Block : null;
                    if (b != null) addBlock(b);
                }
            };
            addBlock = b => { if (names.Add(b.Name)) { blocks.Add(b); scan(b.Entities); } };
            foreach (DxfBlock b in model.Blocks) addBlock(b);
            scan(model.Entities);
            List<string> layers = new List<string> { "0" };
            foreach (DxfLayer l in model.Layers) if (!layers.Contains(l.Name)) layers.Add(l.Name);

            w.Pair(0, "SECTION"); w.Pair(2, "HEADER");
            w.Pair(9, "$ACADVER"); w.Pair(1, "AC1015");
            w.Pair(9, "$INSUNITS"); w.Pair(70, (int)model.Header.InsUnits);
            w.Pair(0, "ENDSEC");

            w.Pair(0, "SECTION"); w.Pair(2, "TABLES");
            w.Pair(0, "TABLE"); w.Pair(2, "LAYER"); w.Pair(70, layers.Count);
            foreach (string name in layers)
            {
                DxfLayer l = model.GetLayer(name, false);
                EntityColor c = l != null ? l.Color : EntityColor.CreateFromColorIndex(7);
                w.Pair(0, "LAYER"); w.Pair(2, name); w.Pair(70, 0);
                w.Pair(62, (l == null || l.Enabled) ? c.ColorIndex : -c.ColorIndex);
                if (c.IsRgb) w.Pair(420, c.Rgb);
                w.Pair(6, "CONTINUOUS");
            }
            w.Pair(0, "ENDTAB");
            w.Pair(0, "ENDSEC");

            w.Pair(0, "SECTION"); w.Pair(2, "BLOCKS");
            foreach (DxfBlock b in blocks)
            {
                w.Pair(0, "BLOCK"); w.Pair(8, "0"); w.Pair(2, b.Name); w.Pair(70, b.IsAnonymous ? 1 : 0);
                w.Point(10, b.BasePoint); w.Pair(3, b.Name); w.Pair(1, "");
                WriteEntities(w, b.Entities);
                w.Pair(0, "ENDBLK"); w.Pair(8, "0");
            }
            w.Pair(0, "ENDSEC");

            w.Pair(0, "SECTION"); w.Pair(2, "ENTITIES");
            WriteEntities(w, model.Entities);
            w.Pair(0, "ENDSEC");
            w.Pair(0, "EOF");
        }

        private static void WriteEntities(DxfTextWriter w, IEnumerable<DxfEntity> ents)
        {
            // DxfImage entities are silently left out in this stub, unlike the library, which
            // writes raster image entities to the DXF.
            foreach (DxfEntity e in ents) if (!(e is DxfImage)) e.Write(w);
        }
    }

    public static class DxfReader
    {
        public static DxfModel Read(string filename)
        {
            // Only ASCII DXF can be read here: a binary DXF file fails the group-code parse below
            // with InvalidDataException, whereas the library's DxfReader also reads binary DXF.
            using (StreamReader sr = new StreamReader(filename, System.Text.Encoding.Default, true)) return Read(sr);
        }

        public static DxfModel Read(TextReader tr)
        {
            // group code / value pairs, split into records that start at code 0
            List<List<KeyValuePair<int, string>>> records = new List<List<KeyValuePair<int, string>>>();
            string codeLine;
            while ((codeLine = tr.ReadLine()) != null)
            {
                if (codeLine.Trim() == "") continue;
                string value = tr.ReadLine();
                if (value == null) break;
                int code;
                if (!int.TryParse(codeLine.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out code))
                    throw new InvalidDataException("Not an ASCII DXF file (bad group code '" + codeLine.Trim() + "').");
                value = value.TrimEnd('\r');
                if (code == 0 || records.Count == 0) records.Add(new List<KeyValuePair<int, string>>());
                records[records.Count - 1].Add(new KeyValuePair<int, string>(code, code == 1 || code == 3 ? value : value.Trim()));
            }

            DxfModel model = new DxfModel();
            string section = null;
            DxfBlock block = null;
            DxfEntity polyline = null;
            List<DxfEntity> all = new List<DxfEntity>();
            foreach (var rec in records)
            {
                string type = rec[0].Key == 0 ? rec[0].Value : "";
                if (type == "SECTION") { section = Value(rec, 2); continue; }
                if (type == "ENDSEC") { section = null; continue; }
                if (type == "EOF") break;
                if (section == "HEADER")
                {
                    for (int i = 0; i < rec.Count - 1; i++)
                        if (rec[i].Key == 9 && rec[i].Value == "$INSUNITS") model.Header.InsUnits = (DrawingUnits)int.Parse(rec[i + 1].Value, CultureInfo.InvariantCulture);
                }
                else if (section == "TABLES" && type == "LAYER")
                {
                    DxfLayer l = model.GetLayer(Value(rec, 2) ?? "0", true);
                    string c = Value(rec, 62);
                    if (c != null) { short ci = (short)int.Parse(c, CultureInfo.InvariantCulture); l.Color = EntityColor.CreateFromColorIndex(System.Math.Abs(ci)); l.Enabled = ci >= 0; }
                    string rgb = Value(rec, 420);
                    if (rgb != null) l.Color = EntityColor.CreateFromRgb(int.Parse(rgb, CultureInfo.InvariantCulture));
                }
                else if (section == "BLOCKS" || section == "ENTITIES")
                {
                    if (type == "BLOCK")
                    {
                        block = new DxfBlock(Value(rec, 2) ?? "");
                        string flags = Value(rec, 70);
                        block.IsAnonymous = flags != null && (int.Parse(flags, CultureInfo.InvariantCulture) & 1) != 0 || block.Name.StartsWith("*");
                        Point3D bp = Point3D.Zero;
                        foreach (var p in rec) if (p.Key == 10 || p.Key == 20 || p.Key == 30) bp = DxfEntity.SetAxis(bp, p.Key, DxfEntity.D(p.Value));
                        block.BasePoint = bp;
                        // model and paper space are not blocks of the model
                        if (!block.Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) && !block.Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase))
                            model.Blocks.Add(block);
                        continue;
                    }
                    if (type == "ENDBLK") { block = null; continue; }
                    if (type == "VERTEX" || type == "SEQEND" || type == "ATTRIB")
                    {
                        if (type == "VERTEX" && polyline != null)
                        {
                            Point3D p = Point3D.Zero; double bulge = 0;
                            foreach (var kv in rec)
                            {
                                if (kv.Key == 10 || kv.Key == 20 || kv.Key == 30) p = DxfEntity.SetAxis(p, kv.Key, DxfEntity.D(kv.Value));
                                else if (kv.Key == 42) bulge = DxfEntity.D(kv.Value);
                            }
                            if (polyline is DxfPolyline3D) ((DxfPolyline3D)polyline).Vertices.Add(new DxfVertex3D(p));
                            else ((DxfPolyline2D)polyline).AddVertex(p, bulge);
                        }
                        if (type == "SEQEND") polyline = null;
                        continue;
                    }
                    DxfEntity e = Create(type, rec);
                    if (e == null) continue;
                    for (int i = 1; i < rec.Count; i++)
                        if (rec[i].Key < 1000 && rec[i].Key != 5 && rec[i].Key != 100 && rec[i].Key != 330) e.ReadCode(rec[i].Key, rec[i].Value, model);
                    if (e is DxfPolyline2D || e is DxfPolyline3D) polyline = e;
                    all.Add(e);
                    if (section == "ENTITIES") model.Entities.Add(e);
                    else if (block != null) block.Entities.Add(e);
                }
            }
            // block references by name, once every block is known
            foreach (DxfEntity e in all)
            {
                if (e is DxfInsert) ((DxfInsert)e).Block = FindBlock(model, ((DxfInsert)e).BlockName);
                else if (e is DxfDimension) ((DxfDimension)e).Block = FindBlock(model, ((DxfDimension)e).BlockName);
            }
            return model;
        }

        private static DxfBlock FindBlock(DxfModel model, string name)
        {
            foreach (DxfBlock b in model.Blocks) if (string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase)) return b;
            return null;
        }

        private static string Value(List<KeyValuePair<int, string>> rec, int code)
        {
            for (int i = 1; i < rec.Count; i++) if (rec[i].Key == code) return rec[i].Value;
            return null;
        }

        private static DxfEntity Create(string type, List<KeyValuePair<int, string>> rec)
        {
            switch (type)
            {
                case "LINE": return new DxfLine();
                case "POINT": return new DxfPoint();
                case "CIRCLE": return new DxfCircle();
                case "ARC": return new DxfArc();
                case "LWPOLYLINE": return new DxfLwPolyline();
                case "POLYLINE":
                    string f = Value(rec, 70);
                    return f != null && (int.Parse(f, CultureInfo.InvariantCulture) & 8) != 0 ? (DxfEntity)new DxfPolyline3D() : new DxfPolyline2D();
                case "TEXT": return new DxfText();
                case "MTEXT": return new DxfMText();
                case "INSERT": return new DxfInsert();
                case "DIMENSION": return new DxfDimension();
                default: return null;   // other entity kinds are skipped by this stand-in
            }
        }
    }

    public static class DwgReader
    {
        /// <summary>
        /// Every call throws NotSupportedException, with the file name in the message, whereas the
        /// library's DwgReader and DwgWriter load and save DWG drawings.
        /// </summary>
        public static DxfModel Read(string filename) { throw new NotSupportedException("DWG is not supported by this stand-in (" + filename + "). Save the drawing as DXF."); }
    }

    public static class DwgWriter
    {
        public static void Write(string filename, DxfModel model) { throw new NotSupportedException("DWG is not supported by this stand-in (" + filename + "). Write DXF instead."); }
    }
}
