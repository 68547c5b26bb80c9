Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors
Imports RevitLib
Imports RebarLib
Imports RebarFunc
Imports RevitGeometryLib
Imports System.Windows.Forms
Imports DevExpress.XtraVerticalGrid
Imports RegexLib
Imports System.Drawing
Imports System.Drawing.Image
Imports DevExpress.XtraEditors.Repository

''' <summary>
''' Shared state for the change-length form. Call init before using form, m_Event or prjParam.
''' </summary>
Public Class ChangeLengthClass
    Public Shared ChangeLengthControl As ChangeLengthControl
    Public Shared form As ChangeLengthForm
    Public Shared m_CommandData As ExternalCommandData
    Public Shared m_Event As ExternalEvent
    Public Shared ChooseStyle As String = "ChooseStyle"
    Public Shared ListChangeRebar As List(Of Element)
    Public Shared ShowRebarIds As List(Of ElementId)

    Public Shared Sub init(CommandData As ExternalCommandData)
        '初始化数据
        m_CommandData = CommandData
        '初始化事件
        ChangeLengthEvent.m_CommandData = CommandData
        Dim doc As Document = m_CommandData.Application.ActiveUIDocument.Document

        '初始化窗体
        form = New ChangeLengthForm()
        form.doc = doc
        form.PictureBox1.BackgroundImageLayout = ImageLayout.Stretch

        '创建事件
        m_Event = ExternalEvent.Create(New ChangeLengthEvent())
        prjParam = New RebarEngine.CustomPrjParamBase()

    End Sub

    Public Shared prjParam As RebarEngine.CustomPrjParamBase = Nothing

    ''' <summary>
    ''' The formula is first rewritten by prjParam from the bar and host values, then evaluated
    ''' against jssMap. The parameter hides the shared prjParam, so callers pass it explicitly.
    ''' </summary>
    Public Shared Function GetCalcValue(Formula As String, jssMap As RebarEngine.JssMapData, GJAndHostInfo As GJAndHostInfo, prjParam As RebarEngine.CustomPrjParamBase) As Double
        Dim newvalue As String = prjParam.ChangeMgdjMultipleD(Formula, GJAndHostInfo.ZJ, GJAndHostInfo.LB, GJAndHostInfo.pCElem.Tqd, GJAndHostInfo.pCElem.Kzdj, GJAndHostInfo.pCElem.JTBFL, GJAndHostInfo.pCElem.HYSZ, GJAndHostInfo.pCElem.SGGC)
        Dim rs As RebarEngine.JssResult = RebarEngine.JSSRegexClass.GetCalcValue(newvalue, jssMap)
        Return rs.Value
    End Function

End Class
