// Stand-in for ADOX.Catalog (Microsoft ADO Ext., a COM library of Windows). Its one called member, Create, makes a new
// database through an OLE DB provider; the Microsoft Jet/ACE providers that make Access (.mdb) files are Windows-only
// and there is no OLE DB here, so Create says so instead of making a file.
using System;

namespace ADOX
{
    public class Catalog
    {
        /// <summary>Creates the database that the connection string names, e.g.
        /// "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\out.mdb".</summary>
        public object Create(string ConnectString)
        {
            throw new NotSupportedException(
                "No OLE DB provider is available here, so this database can't be created: " + ConnectString);
        }
    }
}
