using Autodesk.Revit.DB;

namespace EncryptionClass
{
    /// <summary>
    /// Load options for putting an encrypted or decrypted family back into the project: the family already
    /// there is always replaced, with the parameter values the family document carries. Written from its callers
    /// (EncryptionEvent); the first commit lacks the class.
    /// </summary>
    public class FamilyLoadOptionsClass : IFamilyLoadOptions
    {
        public bool OnFamilyFound(bool familyInUse, out bool overwriteParameterValues)
        {
            overwriteParameterValues = true;
            return true;
        }

        public bool OnSharedFamilyFound(Family sharedFamily, bool familyInUse, out FamilySource source, out bool overwriteParameterValues)
        {
            source = FamilySource.Family;
            overwriteParameterValues = true;
            return true;
        }
    }
}
