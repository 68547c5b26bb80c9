namespace IWshRuntimeLibrary
{
    /// <summary>
    /// The Windows Script Host shell object, as Module1.CreateLNK uses it: it makes a shortcut for a path.
    /// </summary>
    public interface WshShell
    {
        object CreateShortcut(string PathLink);
    }
}
