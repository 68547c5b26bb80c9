' Converts objects to and from JSON with DataContractJsonSerializer, encoding the text as UTF-8 in
' both directions.
Imports System.Runtime.Serialization.Json
Imports System.IO
Imports System.Text

Friend Class JsonHelper
    Public Shared Function JsonToT(Of T)(json As String) As T
        Dim serializer = New DataContractJsonSerializer(GetType(T))
        Dim stream As MemoryStream = New MemoryStream(Encoding.UTF8.GetBytes(json))
        stream.Position = 0
        Return serializer.ReadObject(stream)
    End Function

    Public Shared Function TtoJson(Of T)(obj As T) As String
        Dim serializer As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
        Dim msObj As MemoryStream = New MemoryStream()
        serializer.WriteObject(msObj, obj)
        Dim json() As Byte = New Byte(CInt(msObj.Length - 1)) {}
        ' Writing leaves the stream at its end, so it is rewound before all Length bytes are
        ' copied out.
        msObj.Position = 0
        msObj.Read(json, 0, CInt(msObj.Length))
        Dim strJson = Encoding.UTF8.GetString(json)
        Return strJson
    End Function
End Class
