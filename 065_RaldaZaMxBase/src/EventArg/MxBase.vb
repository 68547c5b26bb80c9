' Defines event-argument classes that carry MxDrawXLib entities, a block base-point flag, a
' command id, progress text and a tip message. Each captures its values in the constructor and
' exposes them through read-only properties, except Cancel, which stays writable.
Imports MxDrawXLib

Namespace EventArg

    Public Class MxGraphicEventArgs
        Inherits EventArgs

        Private ReadOnly _graphicEntity As MxDrawEntity
        Public ReadOnly Property GraphicEntity As MxDrawEntity
            Get
                Return _graphicEntity
            End Get
        End Property

        Public Sub New(ByVal graphicEntity As MxDrawEntity)
            _graphicEntity = graphicEntity
        End Sub

        ''' <summary>
        ''' Block references are stored through the same MxDrawEntity field, so GraphicEntity serves
        ''' both overloads.
        ''' </summary>
        Public Sub New(graphicEntity As MxDrawBlockReference)
            _graphicEntity = CType(graphicEntity, MxDrawEntity)
        End Sub
    End Class

    Public Class BlockRecordChangedEvntArgs
        Inherits EventArgs

        Private ReadOnly _blockBasePointChange As Boolean
        Public ReadOnly Property BlockBasePointChange As Boolean
            Get
                Return _blockBasePointChange
            End Get
        End Property

        Public Sub New(ByVal blockBasePointChange As Boolean)
            _blockBasePointChange = blockBasePointChange
        End Sub
    End Class

    Public Class CommandRunningEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' The only settable member, so a handler can report back through the same instance it
        ''' received.
        ''' </summary>
        Public Property Cancel As Boolean
        Private ReadOnly _commandId As Short
        ''' <summary>
        ''' Returns the command id given to the constructor under a different name.
        ''' </summary>
        Public ReadOnly Property CommandType As Short
            Get
                Return _commandId
            End Get
        End Property
        Public Sub New(ByVal commandId As Short)
            _commandId = commandId
        End Sub
    End Class

    Public Class MxSetProgressEventArgs
        Inherits EventArgs

        Private ReadOnly _caption As String = ""
        Public ReadOnly Property Caption As String
            Get
                Return _caption
            End Get
        End Property

        Private ReadOnly _description As String = ""
        Public ReadOnly Property Description As String
            Get
                Return _description
            End Get
        End Property

        ''' <summary>
        ''' Friend limits construction to this assembly. Trim throws on a Nothing argument, and a
        ''' successful call always replaces the empty-string initializers.
        ''' </summary>
        Friend Sub New(ByVal caption As String, ByVal description As String)
            _caption = caption.Trim()
            _description = description.Trim()
        End Sub
    End Class

    Public Class TipMsgChangedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Not ReadOnly, but only the constructor assigns it.
        ''' </summary>
        Private _newTimpMsg As String
        Public ReadOnly Property NewTipMsg As String
            Get

                Return _newTimpMsg
            End Get
        End Property

        Public Sub New(newTipMsg As String)
            _newTimpMsg = newTipMsg
        End Sub
    End Class

End Namespace
