Imports System.IO
Imports System.Data.SqlServerCe
Imports Autodesk.Revit.DB

''' <summary>
''' The files that an installation (AZ) project opens beside the add-in and the model: the installation part's shipped
''' project database template (Data\Default\MainDB.sdf) and configuration (PropertyConfig\AZConfig.xml), which the
''' build copies beside AZCommInit.dll, a configuration of a test's own where its case needs one, and a model saved as
''' a .rvt.
''' </summary>
Public NotInheritable Class AzProjects
    ''' <summary>The folder of the add-in's assemblies (CommInit looks for its files there).</summary>
    Public Shared ReadOnly Property AddInFolder As String
        Get
            Return Path.GetDirectoryName(GetType(AZCommInit.CommInit).Assembly.Location)
        End Get
    End Property

    ''' <summary>The tables of an early project database: its version and its stored files.</summary>
    Public Shared ReadOnly TemplateTables As String() = {
        "create table Proj_DataBase (Version nvarchar(20))",
        "create table Proj_FileStorage (ID int identity(1,1) primary key, FileName nvarchar(200), FileByte image, FileType nvarchar(20), FileVersion nvarchar(20))"}

    ''' <summary>Puts the files that the installation part ships (067's sources) beside the add-in as the build copies
    ''' them, in place of any that a test before wrote there.</summary>
    Public Shared Sub UseShippedFiles()
        Dim shipped As String = Path.GetFullPath(Path.Combine(AddInFolder, "..", "..", "..", "..", "..", "067_AZCommInit", "src"))
        For Each file In {Path.Combine("Data", "Default", "MainDB.sdf"), Path.Combine("PropertyConfig", "AZConfig.xml")}
            IO.File.Copy(Path.Combine(shipped, file), Path.Combine(AddInFolder, file), True)
        Next
    End Sub

    ''' <summary>Writes the add-in's property configuration (kept encrypted, as the program reads it) at the place
    ''' CommInit loads it from.</summary>
    Public Shared Sub WriteConfig(config As XElement)
        Dim file As String = Path.Combine(AddInFolder, "PropertyConfig", "AZConfig.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim xml As New Xml.XmlDocument()
        xml.LoadXml(config.ToString())
        PeltaTia.XmlHelp.SaveEncryptContent(file, xml)
    End Sub

    ''' <summary>Writes an early project database of the given version.</summary>
    Public Shared Sub WriteDatabase(file As String, version As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Using engine As New SqlCeEngine("Data Source=" & file)
            engine.CreateDatabase()
        End Using
        Using cn As New SqlCeConnection("Data Source=" & file)
            cn.Open()
            For Each statement In TemplateTables
                Using cmd As New SqlCeCommand(statement, cn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
            Using cmd As New SqlCeCommand("insert into Proj_DataBase (Version) values (@v)", cn)
                cmd.Parameters.AddWithValue("@v", version)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Saves the model as "&lt;name&gt;.rvt" (or with the extension given) in a folder of its own and opens it
    ''' in a new session.</summary>
    Public Shared Function OpenModel(model As XElement, Optional name As String = "Tower", Optional extension As String = ".rvt") As Document
        Dim folder As String = Path.Combine(Path.GetTempPath(), "az-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        model.Save(Path.Combine(folder, name & extension))
        Dim app As New Autodesk.Revit.ApplicationServices.Application(CStr(model.@version))
        Dim ui As New Autodesk.Revit.UI.UIApplication(app)
        Return app.OpenDocumentFile(Path.Combine(folder, name & extension))
    End Function

    ''' <summary>Runs statements on a database file.</summary>
    Public Shared Sub Execute(file As String, ParamArray statements As String())
        Using cn As New SqlCeConnection("Data Source=" & file)
            cn.Open()
            For Each statement In statements
                Using cmd As New SqlCeCommand(statement, cn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Reads one value from a database file.</summary>
    Public Shared Function Scalar(file As String, query As String) As Object
        Using cn As New SqlCeConnection("Data Source=" & file)
            cn.Open()
            Using cmd As New SqlCeCommand(query, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
    Public Shared Function TableNames(file As String) As List(Of String)
        Dim result As New List(Of String)
        Using cn As New SqlCeConnection("Data Source=" & file)
            cn.Open()
            Using cmd As New SqlCeCommand("select TABLE_NAME from INFORMATION_SCHEMA.TABLES", cn)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        result.Add(r.GetString(0))
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function
End Class
