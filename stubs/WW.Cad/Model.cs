// Stand-in for the WW.Cad library (WW.Cad.Model, .Tables, .Objects): the in-memory DXF model.
using System;
using System.Collections.Generic;
using WW.Cad.Model.Entities;
using WW.Cad.Model.Objects;
using WW.Cad.Model.Tables;

namespace WW.Cad.Model
{
    /// <summary>DXF $INSUNITS values.</summary>
    public enum DrawingUnits
    {
        /// <summary>
        /// DXF defines $INSUNITS codes from 0 to 20, but this stub names only 0 to 10 (Unitless to
        /// Yards). A header code of 11 or more, such as Angstroms, Nanometers or Microns, still
        /// fits in the enum but matches no named member here.
        /// </summary>
        Unitless = 0, Inches = 1, Feet = 2, Miles = 3, Millimeters = 4, Centimeters = 5, Meters = 6,
        Kilometers = 7, Microinches = 8, Mils = 9, Yards = 10
    }

    /// <summary>How a clone treats a layer the target model lacks: keep the source's, or add a copy to the target.</summary>
    public enum ReferenceResolutionType { IgnoreMissing = 0, CloneMissing = 1 }

    public class DxfHeader
    {
        public DrawingUnits InsUnits { get; set; }
    }

    public class DxfModel
    {
        public DxfModel()
        {
            Header = new DxfHeader();
            Entities = new DxfEntityCollection();
            Blocks = new List<DxfBlock>();
            Layers = new List<DxfLayer>();
            Images = new List<DxfImageDef>();
        }
        public DxfHeader Header { get; private set; }
        public DxfEntityCollection Entities { get; private set; }
        public List<DxfBlock> Blocks { get; private set; }
        public List<DxfLayer> Layers { get; private set; }
        public List<DxfImageDef> Images { get; private set; }

        internal DxfLayer GetLayer(string name, bool create)
        {
            foreach (DxfLayer l in Layers) if (string.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase)) return l;
            if (!create) return null;
            DxfLayer nl = new DxfLayer(name);
            Layers.Add(nl);
            return nl;
        }
    }

    /// <summary>Target of entity clones: layers are matched by name in the target model.</summary>
    public class CloneContext
    {
        public CloneContext(DxfModel targetModel, ReferenceResolutionType referenceResolution)
        {
            TargetModel = targetModel;
            ReferenceResolution = referenceResolution;
        }
        public DxfModel TargetModel { get; private set; }
        public ReferenceResolutionType ReferenceResolution { get; private set; }
    }
}

namespace WW.Cad.Model.Tables
{
    public class DxfBlock
    {
        public DxfBlock() : this("") { }
        public DxfBlock(string name) { Name = name; Entities = new DxfEntityCollection(); IsAnonymous = name.StartsWith("*"); }
        public string Name { get; set; }
        public bool IsAnonymous { get; set; }
        public WW.Math.Point3D BasePoint { get; set; }
        public DxfEntityCollection Entities { get; private set; }
    }

    public class DxfLayer
    {
        public DxfLayer(string name) { Name = name; Enabled = true; Color = EntityColor.CreateFromColorIndex(7); }
        public string Name { get; set; }
        public EntityColor Color { get; set; }
        /// <summary>A disabled (off) layer is not drawn.</summary>
        public bool Enabled { get; set; }
    }
}

namespace WW.Cad.Model.Objects
{
    public class DxfImageDef
    {
        public DxfImageDef(DxfModel model) { }
        public string Filename { get; set; }
        public WW.Math.Size2D Size { get; set; }
        public WW.Math.Size2D DefaultPixelSize { get; set; }
        public bool ImageIsLoaded { get; set; }
    }
}
