// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik's type factories (TypeFactory, TableMCDChangeClass) call: loading a family document,
// in which a first type was made, back into the project without load options.
namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        /// <summary>Loads this family document into <paramref name="targetDocument"/> as
        /// <see cref="LoadFamily(Document, IFamilyLoadOptions)"/> does with no options: a family of that name that is
        /// there already is kept as it is. Gives the family in the target.</summary>
        public Family LoadFamily(Document targetDocument) => LoadFamily(targetDocument, null);
    }
}
