using Microsoft.VisualBasic.ApplicationServices;

namespace CopyApp.My
{
    /// <summary>
    /// The My.Application of this console program (the decompiled Module1 reads its command line through it).
    /// </summary>
    internal static class MyProject
    {
        private static readonly ConsoleApplicationBase application = new ConsoleApplicationBase();

        internal static ConsoleApplicationBase Application
        {
            get { return application; }
        }
    }
}
