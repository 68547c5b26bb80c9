' Holds the add-in's shared state as public module fields that any code in the project can read or
' change. This covers Revit document and application handles, numeric and string condition values,
' run flags, counters, study-version limits, and the collections the calculation command fills
' during setup. Module fields live for the whole Revit session, so values survive between command
' runs until something overwrites them. Fields declared without New stay Nothing until assigned.
Option Explicit On
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Data.Common
Imports System.Linq.Expressions
Imports CptLib
Imports SqlDB
Imports System.Data.SqlClient
Imports ComponentLib
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Data.SqlTypes
Imports System.Windows.Documents
Imports ComponentProper
Imports System.IO.Packaging
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports System.Security.Cryptography

Imports CadLib.LineClass
Imports CadLib.VectorClass
Imports CadLib.SolidClass
Imports RevitTranCxSolid
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Visual

Imports System.Data.SqlServerCe
Imports AxEWDRAWLib

Imports GrapX = GraphicsMathLib.VectorClass
Imports BaseControlLib.Progress
Imports System.Windows.Controls
Imports System.ComponentModel
Imports Autodesk.Revit.DB.Electrical
Imports UIFrameworkServices
Imports Line_IES = CadLib.LineClass.Line_IES
Imports RevitEWDrawConversionLib
Imports Line_IES_Up = CadLib.LineClass.Line_IES_Up
Imports CADLib.ArcClass
Imports Arc_IES = CadLib.ArcClass.Arc_IES
Imports Arc_IES_Up = CadLib.ArcClass.Arc_IES_Up
Imports CADLib.RectangleClass
Imports CADLib.RectangleClass.Rectangle_IES_Up
Imports Line_IES_Ori = GraphicsMathLib.LineClass.Line_IES_Ori
Imports GraphicsMathLib.LineClass
Imports CADLib.SolidClass.Prism_IES_Up
Imports CADLib.SolidClass.Prism
Imports Solid_IES = CadLib.SolidClass.Solid_IES
Imports GraphicsMathLib.BaseMath
Imports Material = Autodesk.Revit.DB.Material
Imports CADLib.Modify.ModifyST
Imports ComponentLib.CEFunc

Module PubModule
	''' <summary>
	''' Set by ProjectCalc.Execute at the start of each project run; code that reads them before
	''' that sees Nothing.
	''' </summary>
	Public m_doc As Autodesk.Revit.DB.Document = Nothing
	Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
	Public m_commandData As Autodesk.Revit.UI.ExternalCommandData
	Public m_uiApp As UIApplication
	Public activeTab As Autodesk.Windows.RibbonTab = Nothing
	''' <summary>
	''' Created when the module is first touched and reused by every later run.
	''' </summary>
	Public Pro As New FormProgress
	''' <summary>
	''' Condition values with no initializer start at 0 until assigned.
	''' </summary>
	Public CGCondition As Double
	Public ZJCCondition As Double
	Public GDCGCondition As Double
    Public QTCGCondition As Double
    Public QTCGZJCCondition As Double
    Public MTJCondition As Double
    Public MTJZJCCondition As Double
    Public ZHJSJCGCondition As Double
    Public ZHJSJZJCCondition As Double


    '墙或者梁平台层不长度的模数值
    Public JLCGCondition As String
    Public JLZJCCondition As String
    Public JLCGConditions() As Double
    Public JLZJCConditions() As Double

    Public IsIndividualComponentCalc As Boolean                '是否计算个性化定义的构件 主要用于定义圈梁时需要计算出墙边对齐梁高等
    Public IsZdyParam As Boolean
    Public m_IndividualName As String = ""
    Public times As String = ""
    Public IsAutoShutDown As Boolean = False
    Public IsCompleteCalc As Boolean = False
    Public GirderLTTJParam As Collection
    Public sysPath As String = ""
    Public g_projectdb As SqlDB.DbClass
    Public calcComponentCount As Double
    Public projCalcErrorString As Collection    '记录错误原因。


    Public someCalcComponentCount As Double
    Public stageCalcComponentCount As Double
    Public someCalcErrorComponent As Collection    '部分构件计算时，记录在计算时出现的错误元素。
    Public colIntersetElems As Collection
    Public curCalcRuleName As String
    Public curProvinceMTJZJCIndex As Integer
    ''' <summary>
    ''' Replaced with a new Collection on each project run, keyed by element id string and holding
    ''' the ElementId list from the delete probe.
    ''' </summary>
    Public SketchStairsProfileIDs As Collection             '获取非板楼层中所有草图创建的楼梯的SketchProfileID
    Public SketchRampsProfileIDs As Collection
    Public listOutWallLineData As List(Of CustomCurveData)  'OutWallLineData

    ''' <summary>
    ''' V3D is set during setup and cleared to Nothing when the calculation dialog closes. vBox is
    ''' not cleared and keeps the last section box.
    ''' </summary>
    Public V3D As View3D
    Public vBox As BoundingBoxXYZ

    Public Zrdp As Double

    Public ColLevelTypeInstance As Collection       'element is level,exists space or room;category is levels,BoundaryLines,spaces,seperateLines
    Public colHBLfids As Collection

    Public isClickSingleCalcCmd As Boolean
    Public isClickSingleRoomCalcCmd As Boolean
    Public isCaptionCalc As Boolean
    Public colProjectSettingFeature As Collection
    Public colExistWithoutLevelElems As Collection

    ''' <summary>
    ''' Recomputed from the lock check on every run, whereas isNotShowStudyMSG keeps its value
    ''' across runs once the user ticks the study dialog's checkbox.
    ''' </summary>
    Public IsStudyVersion As Boolean = False
    Public isNotShowStudyMSG As Boolean = False
    Public isNotShowRoomStudyMSG As Boolean = False
    Public isNotShowSomeStudyMSG As Boolean = False
    Public isNotShowStageStudyMSG As Boolean = False

    Public IsUndoUnjoin As Boolean = False              '2022.09.01 add,记录事务组是否回退。
    ''' <summary>
    ''' Long counters that start at 0. As module fields, they keep their values across runs unless
    ''' code resets them.
    ''' </summary>
    Public recordSomeCount As Long = 0    '2024.11.08
	Public recordSomeZdyCount As Long = 0    '2024.12.23
	Public recordSomeZdyQDCount As Long = 0    '2024.12.23
	Public recordCount As Long = 0    '2024.11.08
	Public recordNavisworkCount As Long = 0    '2024.11.08
	Public recordZdyCount As Long = 0    '2024.11.08
	Public recordZdyQDCount As Long = 0    '2024.11.08
    ''' <summary>
    ''' Passed to Elevation.IsExistFloor and to each stage's GetStageElement call.
    ''' </summary>
    Public listProjectLevel As List(Of Element)
    Public listProjectFloorLevel As List(Of Level)

    '本地专业json文件中读取的规则
    Public IsUserDefineRule As Boolean = True           '是否选择用户自定义的规则进行计算，默认为True
    Public isQDDERule As Boolean = True
    Public colClassnameInDB As Collection                  '存储土建所有的构件名称>revit已经存储于数据库中。
    Public colLevelClassnameElem As Collection
    ''' <summary>
    ''' A separate instance from the FloorParamClass field of the same name; this one is created
    ''' once per session.
    ''' </summary>
    Public colDedectionContent As Collection = New Collection
    ''' <summary>
    ''' Starts empty and is replaced by the stage map on each project run, mapping an element id
    ''' string to its stage element.
    ''' </summary>
    Public colStageKeyIsElemId As Collection = New Collection

    ''' <summary>
    ''' These are fields rather than constants, so any code may change these values at run time.
    ''' </summary>
    Public StudyCount As Integer = 2000
    Public StudySomeCount As Integer = 50
End Module
