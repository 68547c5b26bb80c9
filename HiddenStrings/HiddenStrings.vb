' These classes stand for the obfuscator's string table, which is absent: the code calls its decoders
' with an integer key (X.Y(4326)), and neither the decoder classes nor the encoded data are in the tree.
' Every member here gives back no text of its own: an empty string, whatever the key. Nothing is decoded
' and no plain text stands in for a key. Each class and member is one that the callers name (058, 021,
' 016, 027, 052, 013, 031, 061), in the namespace they name it in.
' The last part holds the obfuscator's runtime hook that 033 calls from its static constructors; it does
' nothing.

#Region "Global namespace"

Public NotInheritable Class StringTable
    Public Shared Function GetString(ByVal key As Integer) As String
        Return String.Empty
    End Function
    Public Shared Function GetText(ByVal key As Integer) As String
        Return String.Empty
    End Function
    Public Shared Function [Get](ByVal key As Integer) As String
        Return String.Empty
    End Function

    Public NotInheritable Class Decoder
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class

    Public NotInheritable Class Store
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class

    ' Entries that the callers (058) read by a name instead of a key; they give back no text either.
    Public Shared ReadOnly Property BaseLine As String = String.Empty
    Public Shared ReadOnly Property Border As String = String.Empty
    Public Shared ReadOnly Property ElevationP As String = String.Empty
    Public Shared ReadOnly Property IDS_桁滂板 As String = String.Empty
    Public Shared ReadOnly Property MjzyMJZJ As String = String.Empty
    Public Shared ReadOnly Property MjzyZwmjXs As String = String.Empty
    Public Shared ReadOnly Property RailClosed As String = String.Empty
    Public Shared ReadOnly Property SupportingCableAxis As String = String.Empty
    Public Shared ReadOnly Property UpHeight As String = String.Empty
    Public Shared ReadOnly Property sCKB As String = String.Empty
    Public Shared ReadOnly Property sJY As String = String.Empty
    Public Shared ReadOnly Property sLXGL As String = String.Empty
    Public Shared ReadOnly Property sLXQQ As String = String.Empty
    Public Shared ReadOnly Property sLXTJX As String = String.Empty
    Public Shared ReadOnly Property sLXYD As String = String.Empty
    Public Shared ReadOnly Property sPDB As String = String.Empty
    Public Shared ReadOnly Property sTJB As String = String.Empty
    Public Shared ReadOnly Property sTYTG As String = String.Empty
    Public Shared ReadOnly Property sWDX As String = String.Empty
    Public Shared ReadOnly Property sWQM_00 As String = String.Empty
    Public Shared ReadOnly Property sWQM_01 As String = String.Empty
    Public Shared ReadOnly Property sWQM_02 As String = String.Empty
    Public Shared ReadOnly Property sWQM_03 As String = String.Empty
    Public Shared ReadOnly Property sWQM_04 As String = String.Empty
    Public Shared ReadOnly Property sWQM_05 As String = String.Empty
    Public Shared ReadOnly Property sWQM_06 As String = String.Empty
    Public Shared ReadOnly Property sWQM_07 As String = String.Empty
    Public Shared ReadOnly Property sWQM_08 As String = String.Empty
    Public Shared ReadOnly Property sWQM_11 As String = String.Empty
    Public Shared ReadOnly Property sWQM_12 As String = String.Empty
    Public Shared ReadOnly Property sWQM_15 As String = String.Empty
    Public Shared ReadOnly Property sWQM_16 As String = String.Empty
    Public Shared ReadOnly Property sWQM_17 As String = String.Empty
    Public Shared ReadOnly Property sWQM_18 As String = String.Empty
    Public Shared ReadOnly Property sWQM_19 As String = String.Empty
    Public Shared ReadOnly Property sWQM_20 As String = String.Empty
    Public Shared ReadOnly Property sWQM_21 As String = String.Empty
    Public Shared ReadOnly Property sWQM_22 As String = String.Empty
    Public Shared ReadOnly Property sYTB As String = String.Empty
    Public Shared ReadOnly Property sYX As String = String.Empty
    Public Shared ReadOnly Property slx1 As String = String.Empty
    Public Shared ReadOnly Property slx14 As String = String.Empty
    Public Shared ReadOnly Property tzBoard As String = String.Empty
    Public Shared ReadOnly Property tzBoardJG As String = String.Empty
    Public Shared ReadOnly Property tzBoardScale As String = String.Empty
    Public Shared ReadOnly Property tzGPole As String = String.Empty
    Public Shared ReadOnly Property tzJJThickness As String = String.Empty
    Public Shared ReadOnly Property tzJLQGJ As String = String.Empty
    Public Shared ReadOnly Property tzJLQScale As String = String.Empty
    Public Shared ReadOnly Property tzLJY As String = String.Empty
    Public Shared ReadOnly Property tzLJYScale As String = String.Empty
    Public Shared ReadOnly Property tzLiang As String = String.Empty
    Public Shared ReadOnly Property tzLiangScale As String = String.Empty
    Public Shared ReadOnly Property tzMCD As String = String.Empty
    Public Shared ReadOnly Property tzMCDScale As String = String.Empty
    Public Shared ReadOnly Property tzPL As String = String.Empty
    Public Shared ReadOnly Property tzPLScale As String = String.Empty
    Public Shared ReadOnly Property tzPTDL As String = String.Empty
    Public Shared ReadOnly Property tzPole As String = String.Empty
    Public Shared ReadOnly Property tzQLBQ As String = String.Empty
    Public Shared ReadOnly Property tzQLBQScale As String = String.Empty
    Public Shared ReadOnly Property tzSBJC As String = String.Empty
    Public Shared ReadOnly Property tzSBJCScale As String = String.Empty
    Public Shared ReadOnly Property tzSWBHeight As String = String.Empty
    Public Shared ReadOnly Property tzSWBYZ As String = String.Empty
    Public Shared ReadOnly Property tzSWJJHeight As String = String.Empty
    Public Shared ReadOnly Property tzSWJJScale As String = String.Empty
    Public Shared ReadOnly Property tzSteps As String = String.Empty
    Public Shared ReadOnly Property tzStepsJG As String = String.Empty
    Public Shared ReadOnly Property tzStepsScale As String = String.Empty
    Public Shared ReadOnly Property tzTxjcHeiti As String = String.Empty
    Public Shared ReadOnly Property tzTxjcScale As String = String.Empty
    Public Shared ReadOnly Property tzTxjcql As String = String.Empty
    Public Shared ReadOnly Property tzYJSJ As String = String.Empty
    Public Shared ReadOnly Property tzYJSJScale As String = String.Empty
    Public Shared ReadOnly Property tzYTBGJ As String = String.Empty
    Public Shared ReadOnly Property tzYTBScale As String = String.Empty
    Public Shared ReadOnly Property tzYZB As String = String.Empty
    Public Shared ReadOnly Property tzYZGTQLGJ As String = String.Empty
    Public Shared ReadOnly Property tzYZGTQLScale As String = String.Empty
    Public Shared ReadOnly Property tzYZKTB As String = String.Empty
    Public Shared ReadOnly Property tzYZKTBScale As String = String.Empty
    Public Shared ReadOnly Property tzYZL As String = String.Empty
    Public Shared ReadOnly Property tzYZLT As String = String.Empty
    Public Shared ReadOnly Property tzYZNEQ As String = String.Empty
    Public Shared ReadOnly Property tzYZNEQScale As String = String.Empty
    Public Shared ReadOnly Property tzYZQ As String = String.Empty
    Public Shared ReadOnly Property tzYZQGJ As String = String.Empty
    Public Shared ReadOnly Property tzYZQScale As String = String.Empty
    Public Shared ReadOnly Property tzYZYTB As String = String.Empty
    Public Shared ReadOnly Property tzYZYTBGJ As String = String.Empty
    Public Shared ReadOnly Property tzYZYTBScale As String = String.Empty
    Public Shared ReadOnly Property tzYZZ As String = String.Empty
    Public Shared ReadOnly Property tzZJCL As String = String.Empty
    Public Shared ReadOnly Property tzZJCLScale As String = String.Empty
    Public Shared ReadOnly Property tzZMScale As String = String.Empty
    Public Shared ReadOnly Property tzZMtj As String = String.Empty
    Public Shared ReadOnly Property tzZMtjScale As String = String.Empty
    Public Shared ReadOnly Property tzZZ As String = String.Empty
    Public Shared ReadOnly Property tzZZGJ As String = String.Empty
    Public Shared ReadOnly Property tzZZM As String = String.Empty
    Public Shared ReadOnly Property tzZZScale As String = String.Empty
    Public Shared ReadOnly Property tzZZTC As String = String.Empty
    Public Shared ReadOnly Property tzZZTCScale As String = String.Empty
    Public Shared ReadOnly Property tzZd As String = String.Empty
    Public Shared ReadOnly Property tzZdScale As String = String.Empty
End Class

Public NotInheritable Class EmbedLanguage
    Public Shared Function GetString(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class MessageModule
    Public Shared Function CalcSecondSolid(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class ReadXmlGiveItem
    Public Shared Function exxxybTd60RZp92(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class EncodedStrings
    Public Shared Function GetText(ByVal key As Integer) As String
        Return String.Empty
    End Function
    Public Shared Function GetString(ByVal key As Integer) As String
        Return String.Empty
    End Function

    Public NotInheritable Class StringDecoder
        Public Shared Function Decode(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Class

Public NotInheritable Class ModelingModule_one_strings
    Public Shared Function getString(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class BaoWenLng
    Public Shared Function GetMsg(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class StringDecoder
    Public Shared Function GetString(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class ProtectedStrings
    Public Shared Function GetString(ByVal key As Integer) As String
        Return String.Empty
    End Function

    Public NotInheritable Class StringTable
        Public Shared Function [Get](ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Class

Public NotInheritable Class Tools
    Public Shared Function ReadStrFromXmlNode(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class LDMSearchString
    Public Shared Function GetStringByLDMID(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class EncryptedStrings
    Public Shared Function Decrypt(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class MerLangCR
    Public Shared Function GetString(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class GlobalResource
    Public Shared Function GetWordById(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class StringDecryptor
    Public Shared Function Decrypt(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class theDoor
    Public Shared Function ol99ukmDA(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class Root
    Public Shared Function GetUnionTypeName2(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class ProjectShared
    ' Read as m_str.Item(key).
    Public Shared ReadOnly m_str As New Entries()

    Public NotInheritable Class Entries
        Public ReadOnly Property Item(ByVal key As Integer) As String
            Get
                Return String.Empty
            End Get
        End Property
    End Class
End Class

Public NotInheritable Class cptChinese
    Public Shared Function GetChineseVal(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class MsgClass
    Public Shared Function MsgStrC(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

Public NotInheritable Class DictionaryHelper
    Public Shared Function GetString(ByVal key As Integer) As String
        Return String.Empty
    End Function
End Class

#End Region

#Region "Named namespaces"

Namespace btFy13pd5uf4WC4h18
    Public NotInheritable Class kgbOBx7BanbFa22Hp9
        Public Shared Function ol99ukmDA(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace Operation
    Public NotInheritable Class kgbOBx7BanbFa22Hp9
        Public Shared Function ol99ukmDA(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace StringResources
    Public NotInheritable Class StringTable
        Public Shared Function ol99ukmDA(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class

    Public NotInheritable Class Decoder
        Public Shared Function [Get](ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class

    Public NotInheritable Class StringDecoder
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace ResourceStrings
    Public NotInheritable Class Strings
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Shared Function ol99ukmDA(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class

    Public NotInheritable Class StringTable
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace StringPool
    Public NotInheritable Class Table
        Public Shared Function Decode(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace language
    Public NotInheritable Class Keyword
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace StringProtection
    Public NotInheritable Class StringDecoder
        Public Shared Function Decode(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace StringStore
    Public NotInheritable Class StringTable
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace ProtectedText
    Public NotInheritable Class StringTable
        Public Shared Function [Get](ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace StringEncoding
    Public NotInheritable Class EncodedStrings
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace ProjectXmlAndImge
    Public NotInheritable Class ImgeMethod
        Public Shared Function GetName(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace BTCptLib
    Public NotInheritable Class DecEncrypt
        Public Shared Function Decrypt(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace PubConvertClass
    Public NotInheritable Class Convert1
        Public Shared Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

Namespace cpExp
    Public NotInheritable Class sysInterface
        Public Shared Function GetSysMenuParamFBH(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace

#End Region

#Region "Decoders that the callers call by a bare name"

Namespace HiddenStrings
    ' 058 and 061 call these with a key and no class name (a project-level Import of HiddenStrings reaches
    ' them, after everything else the files name). Each gives back no text.
    Public Module BareNames
        Public Function ol99ukmDA(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function LINQ_XString(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function GetString(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function GetText(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function Ds(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function GetResString(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function g_lclstring(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function LanguageHandle(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function ft中(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function ReadString(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function BeginText(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function ChangeStrToWord(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function AN(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function g_strPoleWallAreaRoomDataType(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function g_strGirderAreaRoomDataType(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function g_strBoardAreaRoomDataType(ByVal key As Integer) As String
            Return String.Empty
        End Function
        Public Function GetMessageByID(ByVal key As Integer) As String
            Return String.Empty
        End Function
    End Module
End Namespace

#End Region

#Region "Runtime hook"

Namespace vJiGl01UUJfXfNWas3
    ' The obfuscator's start-up hook (033's static constructors call it). Its work belonged to the
    ' obfuscator, whose runtime is absent; it does nothing.
    Public NotInheritable Class DyyVDbaRvM1YfIq9il
        Public Shared Sub vEB6drODu()
        End Sub
    End Class
End Namespace

#End Region
