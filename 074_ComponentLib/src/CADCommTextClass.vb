' RebarChange.CADCommTextClass: the helpers on CAD texts that 015 GarsaFen (RoomAutoEx, 识别装饰表) and 069 CADIntoLibIxreVik
' (WallSetForm, ChangleMCDForm, GirderNameChangeForm) call and the tree lacks; written from those callers. A text's box is
' its DblMbr (the corners that CadLib reads with it); a text whose box is empty is taken at its insertion point.
Imports CadLib

Namespace Global.RebarChange
    Public Class CADCommTextClass
        ''' <summary>Texts whose insertion points lie closer than this (drawing units) stand at the same point.</summary>
        Private Const SamePointTolerance As Double = 1   ' chosen here

        ''' <summary>Moves the insertion point of the text to the middle of its box, so that one string drawn with
        ''' another alignment lands on the same point. A text without a box keeps its point.</summary>
        Public Shared Sub ChangeTextPtToCenter(ByRef text As TextObjectBlock)
            If text Is Nothing OrElse Not HasBox(text) Then Return
            text.X = (text.DblMbr.XMin + text.DblMbr.XMax) / 2
            text.Y = (text.DblMbr.YMin + text.DblMbr.YMax) / 2
        End Sub

        ''' <summary>The shortest distance between the boxes of two texts (0 where they touch or overlap); between
        ''' their insertion points where a text has no box.</summary>
        Public Shared Function GetTextToTextMinLen(ByVal text1 As TextObjectBlock, ByVal text2 As TextObjectBlock) As Double
            If Not HasBox(text1) OrElse Not HasBox(text2) Then
                Return Math.Sqrt((text1.X - text2.X) ^ 2 + (text1.Y - text2.Y) ^ 2)
            End If
            Dim dx As Double = Math.Max(0, Math.Max(text1.DblMbr.XMin - text2.DblMbr.XMax, text2.DblMbr.XMin - text1.DblMbr.XMax))
            Dim dy As Double = Math.Max(0, Math.Max(text1.DblMbr.YMin - text2.DblMbr.YMax, text2.DblMbr.YMin - text1.DblMbr.YMax))
            Return Math.Sqrt(dx * dx + dy * dy)
        End Function

        ''' <summary>Removes from the collection of texts every one that stands at the same insertion point as an
        ''' earlier one; the first stays.</summary>
        Public Shared Sub DeleteTextBySamePoint(ByRef texts As Collection)
            If texts Is Nothing Then Return
            Dim i As Integer = 2
            While i <= texts.Count
                Dim t As TextObjectBlock = TryCast(texts(i), TextObjectBlock)
                Dim same As Boolean = False
                If t IsNot Nothing Then
                    For j As Integer = 1 To i - 1
                        Dim k As TextObjectBlock = TryCast(texts(j), TextObjectBlock)
                        If k IsNot Nothing AndAlso Math.Abs(k.X - t.X) < SamePointTolerance AndAlso Math.Abs(k.Y - t.Y) < SamePointTolerance Then
                            same = True
                            Exit For
                        End If
                    Next
                End If
                If same Then
                    texts.Remove(i)
                Else
                    i += 1
                End If
            End While
        End Sub

        Private Shared Function HasBox(ByVal text As TextObjectBlock) As Boolean
            Return text.DblMbr IsNot Nothing AndAlso (text.DblMbr.XMax > text.DblMbr.XMin OrElse text.DblMbr.YMax > text.DblMbr.YMin)
        End Function
    End Class
End Namespace
