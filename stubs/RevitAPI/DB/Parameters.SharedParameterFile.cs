// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The shared parameter file that Application.OpenSharedParameterFile opens: the file that SharedParametersFilename
// names (the host's option), read in the host's tab-separated layout (*GROUP/GROUP and *PARAM/PARAM lines). What the
// add-ins create in it (groups, definitions) is held in the DefinitionFile handed out; the file itself is not written.
// The indexed properties Item of the shared parameter groups and of the document's categories as Visual Basic reads
// them, `Groups(name)`, `Settings.Categories(builtInCategory)` (their default member; C# callers use get_Item,
// Elements.EncryptionClass.cs). Without it Visual Basic takes such a call for the n-th item of the collection.
using System;
using System.Collections.Generic;
using System.IO;

namespace Autodesk.Revit.DB
{
    public partial class DefinitionGroups
    {
        /// <summary>The group of that name, or null.</summary>
        [System.Runtime.CompilerServices.IndexerName("ItemByName")]
        public DefinitionGroup this[string name] => get_Item(name);
    }

    public partial class Categories
    {
        /// <summary>The category of that built-in category.</summary>
        [System.Runtime.CompilerServices.IndexerName("ItemByBuiltIn")]
        public Category this[BuiltInCategory categoryId] => get_Item(categoryId);
    }

    public partial class DefinitionFile
    {
        /// <summary>The definition file read from <paramref name="path"/>; null when no file is set or it is not there,
        /// as the host answers without one.</summary>
        internal static DefinitionFile Open(string path)
        {
            if (string.IsNullOrEmpty(path) || !File.Exists(path)) return null;
            var file = new DefinitionFile();
            var groups = new Dictionary<string, DefinitionGroup>();
            foreach (var line in File.ReadAllLines(path))
            {
                var f = line.Split('\t');
                if (f[0] == "GROUP" && f.Length >= 3)
                {
                    var g = new DefinitionGroup(f[2]);
                    groups[f[1]] = g;
                    file.Groups.Items.Add(g);
                }
                else if (f[0] == "PARAM" && f.Length >= 6 && groups.TryGetValue(f[5], out var group))
                {
                    var options = new ExternalDefinitionCreationOptions(f[2], TypeOf(f[3]))
                    {
                        GUID = Guid.TryParse(f[1], out var guid) ? guid : Guid.Empty,
                        Visible = f.Length < 7 || f[6] != "0",
                        UserModifiable = f.Length < 9 || f[8] != "0"
                    };
                    group.Definitions.Create(options);
                }
            }
            return file;
        }

        private static ParameterType TypeOf(string dataType)
        {
            switch (dataType)
            {
                case "TEXT": return ParameterType.Text;
                case "INTEGER": return ParameterType.Integer;
                case "NUMBER": return ParameterType.Number;
                case "LENGTH": return ParameterType.Length;
                case "AREA": return ParameterType.Area;
                case "VOLUME": return ParameterType.Volume;
                case "ANGLE": return ParameterType.Angle;
                case "YESNO": return ParameterType.YesNo;
                default: return ParameterType.Invalid;
            }
        }
    }
}
