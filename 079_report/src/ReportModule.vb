Imports SqlDB
Imports CadLib

''' <summary>
''' The report library's connections, written from its callers (absent from the first commit):
''' DllAddClass sets them before a report window opens, and the windows and views read them by name.
''' g_db is the open project's database, db the program's system database (index types), cadobj
''' the drawing that a double-clicked row is located in.
''' </summary>
Public Module ReportModule
    Public g_db As DbClass
    Public db As DbClass
    Public cadobj As CadCore
End Module
