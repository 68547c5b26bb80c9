' Builds a list holding the host Revit document and each loaded linked document, numbered by Order
' and keyed by file path. Each entry derives a display name from its file name using two coding
' tables read from an XML file beside the assembly. The tables live in shared fields and are
' filled by the first RevitLinkDocument constructor call. GetDocAndRevitLinkModel always puts the
' host first and skips any link whose path is already listed. DefaultLoad supplies a fixed answer
' to the shared-coordinates save callback.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports System.IO
Imports System.Xml
Imports ProjectXmlAndImge
 
Public Class RevitLinkDocument

	''' <summary>
	''' Shared by every instance: maps attrValue to attrData from the XmProjectCoding section.
	''' </summary>
	Friend Shared mDicIndividualName As Dictionary(Of String, String)
	''' <summary>
	''' Maps attrValue to attrData from the XmProfessionalCoding section; GetIndividualName compares
	''' its keys as integers.
	''' </summary>
	Friend Shared mDicProfessional As Dictionary(Of String, String)

       Public Property linkTypeId As ElementId

       ''' <summary>
       ''' Only the host entry built in GetDocAndRevitLinkModel sets this to False.
       ''' </summary>
       Public Property IsLinkType As Boolean = True
       Public Property Doc As Document
       Private m_DocName As String = ""
       Private m_PathName As String = ""
       Public Property PathName As String
           Get
               Return Me.m_PathName
           End Get
           Set(ByVal value As String)
               ' For example, "C:\p\A_B_C_1_2.rvt" gives DocName "A_B_C_1_2". Only backslashes
               ' count as separators, and assigning Nothing throws.
               If value.LastIndexOf("\") > -1 Then
                   Me.m_DocName = value.Substring(value.LastIndexOf("\") + 1)
               Else
                   Me.m_DocName = value
               End If
               ' Only the last extension is removed, so "a.b.rvt" gives "a.b".
               If Me.m_DocName.LastIndexOf(".") > -1 Then
                   Me.m_DocName = Me.m_DocName.Substring(0, Me.m_DocName.LastIndexOf("."))
               End If
               Me.m_PathName = value
           End Set
       End Property
       Public ReadOnly Property DocName As String
           Get
               Return Me.m_DocName
           End Get
       End Property

       Public ReadOnly Property IndividualName As String
           Get
               ' Recomputed on every read from the current shared tables.
               Return GetIndividualName(Me.DocName, mDicIndividualName, mDicProfessional)
           End Get
       End Property

       Public Property Order As Integer = 0
       Public Overrides Function ToString() As String
           Dim rev As String = Me.DocName
           Return rev
       End Function

	Sub New()
		' GetIndividualCoding assigns both dictionaries before it reads anything, so after one
		' attempt they are never Nothing and no later constructor reads the file again, even if
		' the read failed.
		If mDicIndividualName Is Nothing OrElse mDicProfessional Is Nothing Then
			GetIndividualCoding(mDicIndividualName, mDicProfessional)
		End If
	End Sub

	Private Sub GetIndividualCoding(ByRef dicIndividualCoding As Dictionary(Of String, String), ByRef dicProfessional As Dictionary(Of String, String))
		Dim doc As New XmlDocument()
		Dim docPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\XML\DocumentCoding.XML"

		' Created before the Try, so callers always get non-null dictionaries, possibly empty or
		' only partly filled.
		dicIndividualCoding = New Dictionary(Of String, String)()
		dicProfessional = New Dictionary(Of String, String)()

		Try
			Dim [lib] As New docConfigLib()
			doc = [lib].loadXml(docPath)

			Dim node As XmlNode = doc.SelectSingleNode("/DocumentCoding/XmProjectCoding")
			For Each itemNode As XmlElement In node.ChildNodes
				' A duplicate attrValue makes Add throw; the empty Catch then stops all further
				' reading, including the professional section.
				dicIndividualCoding.Add(itemNode.GetAttribute("attrValue"), itemNode.GetAttribute("attrData"))
			Next

			node = doc.SelectSingleNode("/DocumentCoding/XmProfessionalCoding")
			For Each itemNode As XmlElement In node.ChildNodes
				dicProfessional.Add(itemNode.GetAttribute("attrValue"), itemNode.GetAttribute("attrData"))
			Next
		Catch ex As Exception
		End Try

	End Sub

	Private Function GetIndividualName(projectName As String, dicIndividualCoding As Dictionary(Of String, String), dicProfessional As Dictionary(Of String, String)) As String
		' Both '-' and '_' separate parts, and at least five parts are needed. For example,
		' "P_Q_XM01_3_12" gives part 2 "XM01", level 3 and professional number 12.
		Dim values As String() = projectName.Replace("-", "_").Split("_"c)
		If values.Length <= 4 Then
			Return projectName
		End If

		Dim XmPartOfAftProjectNoOnly As String = values(2)
		Dim AftLevelNo As Integer = 0
		Dim AftProfessionalNo As Integer = 0

		' A part that is not numeric leaves the value at 0.
		Integer.TryParse(values(3), AftLevelNo)
		Integer.TryParse(values(4), AftProfessionalNo)

		Dim XmCoding As String = ""
		Dim ProfessionalCoding As String = ""
		For Each item As KeyValuePair(Of String, String) In dicIndividualCoding
			' A substring match, not an equality test: the first key in enumeration order that
			' occurs anywhere in part 2 wins.
			If XmPartOfAftProjectNoOnly.Contains(item.Key) Then
				XmCoding = item.Value
				Exit For
			End If
		Next

		For Each item As KeyValuePair(Of String, String) In dicProfessional
			' Every key in the professional table must be numeric, or CInt throws out of the
			' IndividualName property.
			If AftProfessionalNo = CInt(item.Key) Then
				ProfessionalCoding = item.Value
				Exit For
			End If
		Next

		' The raw name is returned only when both lookups miss.
		If XmCoding = "" AndAlso ProfessionalCoding = "" Then
			Return projectName
		End If
		' With project code "A", level 3 and professional code "S", the result is "A_3_S". With
		' only "S" found, it is "3_S". The level is printed as the parsed integer, so "03" becomes
		' "3".
		Return If(XmCoding = "", "", XmCoding & "_") & AftLevelNo & If(ProfessionalCoding = "", "", "_" & ProfessionalCoding)

	End Function

End Class
Public Class RevitLinkCommon

	Public Shared Function GetDocAndRevitLinkModel(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application) As List(Of RevitLinkDocument)
           Dim revitDocumentList As New List(Of RevitLinkDocument)()
           ' This first construction is what triggers loading of the coding tables.
           Dim revitDocument As New RevitLinkDocument()
           revitDocument.Doc = doc
           revitDocument.PathName = doc.PathName
           revitDocument.Order = 1
           revitDocument.IsLinkType = False
           revitDocument.linkTypeId = Nothing
           revitDocumentList.Add(revitDocument)
           Dim collector As New FilteredElementCollector(doc)
           ' These are instances, not types, so one linked file placed several times appears
           ' several times here; the path check below keeps only its first instance.
           Dim lstEle As List(Of Element) = collector.OfClass(GetType(RevitLinkInstance)).WhereElementIsNotElementType().ToElements().ToList()
           If lstEle.Count = 0 Then
               Return revitDocumentList
           End If
           Dim linkDoc As Document = Nothing
           For Each itel As Element In lstEle
               If TypeOf itel Is RevitLinkInstance Then
                   Try
                       linkDoc = (DirectCast(itel, RevitLinkInstance)).GetLinkDocument()

                       ' A link that is not loaded returns no document and is left out of the
                       ' list.
                       If linkDoc Is Nothing Then
                           Continue For
                       End If
                       Dim linkTypeId As ElementId = itel.GetTypeId()
                       Dim linkType As RevitLinkType = TryCast(doc.GetElement(linkTypeId), RevitLinkType)
                       Dim strfileName As String = linkDoc.PathName
                       ' The check also covers the host's path, so a link to the host file itself
                       ' is not added.
                       If revitDocumentList.Any(Function(x) x.PathName = strfileName) Then
                           Continue For
                       End If
                       Dim revLinkDoc As New RevitLinkDocument()
                       revLinkDoc.linkTypeId = linkTypeId
                       revLinkDoc.Doc = linkDoc
                       revLinkDoc.PathName = strfileName
                       ' Order counts up from 1 in the order entries are added, with no gaps.
                       revLinkDoc.Order = revitDocumentList.Count + 1
                       revitDocumentList.Add(revLinkDoc)
                   Catch ex As Exception
                       ' A failure on one instance is shown in a message box, and the loop moves
                       ' on to the next instance.
                       MsgBox(ex.Message)
                   End Try
               End If
           Next
           Return revitDocumentList
       End Function
   End Class

   Public Class DefaultLoad
       Implements ISaveSharedCoordinatesCallback
       Public Function GetSaveModifiedLinksOption(ByVal link As RevitLinkType) As SaveModifiedLinksOptions Implements ISaveSharedCoordinatesCallback.GetSaveModifiedLinksOption
           ' False converts to the enumeration value 0.
           Return False
       End Function
   End Class
