// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen names: the application's ViewPrinting event (a view is about to be printed). Nothing prints here,
// so the event is never raised.
using System;

namespace Autodesk.Revit.DB.Events
{
    public partial class ViewPrintingEventArgs : EventArgs
    {
        public View View { get; internal set; }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
#pragma warning disable CS0067
        public event EventHandler<Autodesk.Revit.DB.Events.ViewPrintingEventArgs> ViewPrinting;
#pragma warning restore CS0067
    }
}
