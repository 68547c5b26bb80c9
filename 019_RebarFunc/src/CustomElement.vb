' RebarFunc.CustomElement: the host side of the engine's ICustomElementBase (028): an element of the Revit model as the
' rebar engine knows it; absent from the tree, written from its callers (027 CalculateDocument: New CustomElement(inst,
' id, className), .Level, .SetPlatformObj; 031 RebarCalCopy/RebarInfoCopy through CustomElementManager) with only the
' members that they use.
Imports Autodesk.Revit.DB
Imports RebarEngine

''' <summary>
''' 自定义构件: the model's element (Elem), its id and its component class (类别), the storey it stands on (Level) and
''' the element record that the host made for it (SetPlatformObj: a DB.CInstance or CSymble).
''' </summary>
Public Class CustomElement
    Implements ICustomElementBase

    Private ReadOnly mElem As Element
    Private ReadOnly mId As Integer
    Private ReadOnly mClassName As String
    Private mPlatformObj As Object

    Public Sub New(elem As Element, id As Integer, className As String)
        mElem = elem
        mId = id
        mClassName = If(className, "")
    End Sub

    Public ReadOnly Property Elem As Object Implements ICustomElementBase.Elem
        Get
            Return mElem
        End Get
    End Property

    Public ReadOnly Property Id As Integer Implements ICustomElementBase.Id
        Get
            Return mId
        End Get
    End Property

    Public ReadOnly Property ClassName As String Implements ICustomElementBase.ClassName
        Get
            Return mClassName
        End Get
    End Property

    ''' <summary>The storey of the element; Nothing where the element stands on none.</summary>
    Public Property Level As CalLevel

    ''' <summary>Keeps the element record that the host made for the element.</summary>
    Public Sub SetPlatformObj(obj As Object)
        mPlatformObj = obj
    End Sub
End Class
