' Nine near-identical Revit external commands, each a one-step shortcut into a built-in Revit
' annotation tool: aligned, linear, angular, radial, diameter and arc-length dimensions, spot
' elevation, spot slope and spot coordinate. Each Execute looks up the id of one built-in postable
' command and posts it to the UI application, then returns. Revit runs the posted command only
' after Execute has returned, so the user works in Revit's own tool rather than in code here. The
' classes share no state and do not depend on each other, so any one can be registered or removed
' alone.
Imports Autodesk.Revit.DB.Structure

Imports Autodesk.Revit.UI

Imports Autodesk.Revit.UI.Selection

Imports Autodesk.Revit.Attributes

Imports Autodesk.Revit.DB

Imports Autodesk.Revit.DB.Architecture


Imports Autodesk.Revit.ApplicationServices



Imports System.Runtime.InteropServices


''' <summary>
''' Manual transaction mode opens no transaction for this command, and none is needed, because the
''' document is only changed later by the posted tool. NoCommandData keeps the journal from
''' recording command data for replay.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class AlignedDimensionClass
    Implements IExternalCommand
    ''' <summary>
    ''' Execute ignores the selection and message arguments and does not touch the document itself;
    ''' its only effect is to queue one built-in command.
    ''' </summary>
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Despite its name, revitVersion holds the command id for the built-in aligned dimension
        ' tool, which is a fixed member of the PostableCommand enumeration.
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.AlignedDimension)
        ' PostCommand only queues the tool. It starts once control returns to Revit, so code
        ' placed after this line runs before the user has placed any dimension.
        commandData.Application.PostCommand(revitVersion)
        ' Succeeded is returned whatever the user later does in the posted tool, including
        ' cancelling it.
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class LinearDimensionClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Only this enumeration member changes between the classes. Adding another shortcut means
        ' copying a class and changing this value.
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.LinearDimension)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class AngularDimensionClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.AngularDimension)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class RadialDimensionClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.RadialDimension)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class DiameterDimensionClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.DiameterDimension)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class ArcLengthDimensionClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ArcLengthDimension)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpotElevationClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.SpotElevation)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpotSlopeClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.SpotSlope)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpotCoordinateClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim revitVersion As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.SpotCoordinate)
        commandData.Application.PostCommand(revitVersion)
        Return Result.Succeeded
    End Function
End Class
