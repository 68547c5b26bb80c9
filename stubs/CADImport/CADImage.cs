// Stand-in for the CAD Import .NET library (namespace CADImport): the drawing (CADImage), its layouts, layers, text
// styles, line types and the converter that holds them. Written from the callers (015, 024, 072, 074) and from 071.
//
// What it reads: ASCII DXF (DxfReader.cs). What it does not read: DWG. CreateImageByExtension gives for a .dwg name an
// image whose LoadFromFile throws NotSupportedException; the callers treat that as a failed load (072/074
// DwgToDXFClass catch it, show the message and return False; 015/024 let it reach the command). Binary DXF is not
// read either. For any other extension CreateImageByExtension gives Nothing.
using System;
using System.Collections.Generic;
using System.IO;

namespace CADImport
{
    public partial class CADLayer
    {
        internal int Color = 7;          // DXF 62; negative = layer off
        internal int Flags;              // DXF 70
        internal string LineTypeName = "Continuous";

        public string Name { get; set; }
    }

    /// <summary>A text style (DXF STYLE).</summary>
    [Serializable]
    public partial class CADStyle
    {
        internal ulong Handle;
        internal int Flags;
        internal double FixedHeight;
        internal double WidthFactor = 1.0;
        internal double Oblique;
        internal string BigFont = string.Empty;

        internal string Name { get; set; }
        /// <summary>The font file (DXF 3), e.g. txt.shx or simsun.ttf.</summary>
        internal string PrimaryFont { get; set; }
    }

    /// <summary>A line type (DXF LTYPE): its dash pattern in Lines.</summary>
    internal partial class CADLineType
    {
        internal string Description = string.Empty;

        public CADLineType()
        {
            Lines = new SGLines();
        }

        internal string Name { get; set; }
        internal SGLines Lines { get; private set; }
    }

    /// <summary>A layout: the model space or the paper space, and the entities drawn in it.</summary>
    public partial class CADLayout
    {
        private readonly CADCollection<CADEntity> entities = new CADCollection<CADEntity>();

        internal string Name { get; set; }

        public CADCollection<CADEntity> Entities
        {
            get { return entities; }
        }

        public int Count
        {
            get { return entities.Count; }
        }

        /// <summary>The extents of the loaded entities (BadRect when there are none).</summary>
        public DRect Box
        {
            get
            {
                DRect r = DRect.BadRect;
                foreach (CADEntity e in entities) r.Expand(e.Box);
                return r;
            }
        }
    }

    /// <summary>Holds the tables and blocks of a drawing, and loads entities (works out their extents).</summary>
    public partial class CADConverter
    {
        private readonly Dictionary<string, CADLayer> layerNames = new Dictionary<string, CADLayer>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, CADBlock> blockNames = new Dictionary<string, CADBlock>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, CADStyle> styleNames = new Dictionary<string, CADStyle>(StringComparer.OrdinalIgnoreCase);
        internal readonly CADCollection<CADLayer> Layers = new CADCollection<CADLayer>();
        internal readonly CADCollection<CADBlock> Blocks = new CADCollection<CADBlock>();
        internal readonly CADCollection<CADStyle> Styles = new CADCollection<CADStyle>();
        internal readonly CADCollection<CADLineType> LineTypes = new CADCollection<CADLineType>();

        public CADConverter()
        {
            SHXFonts = new CADCollection<ap.ShxFont>();
        }

        /// <summary>Shape fonts for texts in .shx styles. Shape files are not read here, so it stays empty.</summary>
        public CADCollection<ap.ShxFont> SHXFonts { get; private set; }

        public void Loads(CADEntity entity)
        {
            if (entity != null) entity.Loaded(this);
        }

        /// <summary>The layer of this name; one is made when the table lacks it (as CAD programs do).</summary>
        internal CADLayer LayerByName(string name)
        {
            if (string.IsNullOrEmpty(name)) name = "0";
            CADLayer layer;
            if (!layerNames.TryGetValue(name, out layer))
            {
                layer = new CADLayer { Name = name };
                AddLayer(layer);
            }
            return layer;
        }

        internal void AddLayer(CADLayer layer)
        {
            if (layerNames.ContainsKey(layer.Name)) return;
            layerNames.Add(layer.Name, layer);
            Layers.Add(layer);
        }

        internal void AddBlock(CADBlock block)
        {
            if (blockNames.ContainsKey(block.Name)) return;
            blockNames.Add(block.Name, block);
            Blocks.Add(block);
        }

        internal CADBlock BlockByName(string name)
        {
            CADBlock block;
            return name != null && blockNames.TryGetValue(name, out block) ? block : null;
        }

        internal void AddStyle(CADStyle style)
        {
            if (styleNames.ContainsKey(style.Name)) return;
            styleNames.Add(style.Name, style);
            Styles.Add(style);
        }

        internal CADStyle StyleByName(string name)
        {
            CADStyle style;
            return styleNames.TryGetValue(string.IsNullOrEmpty(name) ? "Standard" : name, out style) ? style : null;
        }
    }

    /// <summary>A drawing read from a file.</summary>
    public partial class CADImage
    {
        private readonly CADConverter converter = new CADConverter();
        private readonly CADCollection<CADLayout> layouts = new CADCollection<CADLayout>();

        public CADImage()
        {
            layouts.Add(new CADLayout { Name = "Model" });
            layouts.Add(new CADLayout { Name = "Layout1" });
            CurrentLayout = layouts[0];
        }

        /// <summary>The reader for the file's extension: .dxf (and .dwg, which is refused on load); Nothing otherwise.</summary>
        public static CADImage CreateImageByExtension(string fileName)
        {
            string ext = Path.GetExtension(fileName ?? string.Empty).ToLowerInvariant();
            if (ext == ".dxf") return new CADImage();
            if (ext == ".dwg") return new DWGImage();
            return null;
        }

        internal CADConverter Converter
        {
            get { return converter; }
        }

        /// <summary>The layout shown: the model space, unless set otherwise.</summary>
        public CADLayout CurrentLayout { get; internal set; }

        internal CADLayout ModelLayout { get { return layouts[0]; } }
        internal CADLayout PaperLayout { get { return layouts[1]; } }

        /// <summary>The extents of the current layout.</summary>
        public DRect Extents
        {
            get { return CurrentLayout.Box; }
        }

        public virtual void LoadFromFile(string fileName)
        {
            new DxfReader(this).Read(File.ReadAllBytes(fileName));
            foreach (CADBlock block in converter.Blocks) converter.Loads(block);
            foreach (CADLayout layout in layouts)
            {
                foreach (CADEntity e in layout.Entities) converter.Loads(e);
            }
        }
    }

    /// <summary>A .dwg drawing: DWG is not read here, so loading one always fails.</summary>
    internal partial class DWGImage : CADImage
    {
        public override void LoadFromFile(string fileName)
        {
            throw new NotSupportedException("不能读取DWG文件，请在CAD中另存为DXF文件后再导入。(DWG is not read: save the drawing as DXF.) " + fileName);
        }
    }
}
