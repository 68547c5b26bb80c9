''' <summary>
''' The Revit session a command runs in, kept for the windows it opens: InitData takes it from the command's data.
''' </summary>
Public Class RevitData
    Private Shared ReadOnly _revit As New RevitData()

    ''' <summary>The add-in's one record of the session.</summary>
    Public Shared ReadOnly Property Revit As RevitData
        Get
            Return _revit
        End Get
    End Property

    Public Property UIApp As UIApplication
    Public ReadOnly Property App As Autodesk.Revit.ApplicationServices.Application
        Get
            Return UIApp?.Application
        End Get
    End Property
    Public ReadOnly Property UIDoc As UIDocument
        Get
            Return UIApp?.ActiveUIDocument
        End Get
    End Property
    Public ReadOnly Property Doc As Document
        Get
            Return UIDoc?.Document
        End Get
    End Property

    Public Sub InitData(ByVal commandData As ExternalCommandData)
        UIApp = commandData.Application
    End Sub
End Class
