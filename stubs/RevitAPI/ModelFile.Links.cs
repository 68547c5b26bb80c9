// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The model file's linked models (040 WelreMex's TestExecute copies a wall into the model a link shows and links it
// again; see DB/Links.LinkedModels.cs). Read in file order: an instance comes after its type. These elements are read
// only (a saved model keeps them as comments, as other elements the file has no form for).
//
//   <RevitLinkType id="50" name="linked.xml" path="linked.xml"/>   a linked model file: a full path, or one relative to
//                                                                  this model file's folder
//   <RevitLinkInstance id="51" type="50"/>                         an instance of the link: its document is that file
//                                                                  opened
using System.IO;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    internal static partial class ModelFile
    {
        /// <summary>The element of a tag read here; null for a tag that is not.</summary>
        private static Element ReadLinks(Document doc, XElement x)
        {
            switch (x.Name.LocalName)
            {
                case "RevitLinkType":
                    var folder = Path.GetDirectoryName(Path.GetFullPath(doc.PathName));
                    return new RevitLinkType { LinkPath = Path.GetFullPath(Path.Combine(folder, (string)x.Attribute("path"))) };
                case "RevitLinkInstance":
                    var type = doc.GetElement(Id(x, "type")) as RevitLinkType
                               ?? throw new Exceptions.InvalidOperationException("The link's type comes after it: " + (string)x.Attribute("id"));
                    var instance = new RevitLinkInstance { LinkDocument = type.OpenLink(doc.Application) };
                    instance.LoadTypeId(type.Id);
                    return instance;
                default: return null;
            }
        }
    }
}
