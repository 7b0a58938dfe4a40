// Stand-in for devDept.Eyeshot.Translators: the OBJ writer writes the viewport's solids as a Wavefront OBJ mesh.
using System.Globalization;
using System.IO;
using System.Linq;
using devDept.Eyeshot.Entities;

namespace devDept.Eyeshot.Translators
{
    /// <summary>
    /// Writes each solid's vertices and faces as OBJ lines, offsetting face indices, from one, past
    /// earlier solids' vertices.
    /// </summary>
    public class WriteOBJ
    {
        readonly ViewportLayout m_viewport;
        readonly string m_fileName;

        public WriteOBJ(ViewportLayout viewport, string fileName, bool flag) { m_viewport = viewport; m_fileName = fileName; }

        public void DoWork()
        {
            var inv = CultureInfo.InvariantCulture;
            using (var w = new StreamWriter(m_fileName))
            {
                int first = 1;
                foreach (var s in m_viewport.Entities.OfType<Solid>())
                {
                    foreach (var p in s.Vertices) w.WriteLine(string.Format(inv, "v {0} {1} {2}", p.X, p.Y, p.Z));
                    foreach (var f in s.Faces) w.WriteLine("f " + string.Join(" ", f.Select(i => (i + first).ToString(inv))));
                    first += s.Vertices.Count;
                }
            }
        }
    }
}
