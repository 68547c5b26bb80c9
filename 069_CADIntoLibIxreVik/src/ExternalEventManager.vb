''' <summary>
''' The kinds of work that the expansion-joint window (ExpansionJointChangeFrm) hands to the Revit event (PubModule.m_RevitHandler)
''' and takes back in its ChangeModel; written from that caller. CACHESETMODEL is the code that PublicMethod.LayerVisibleAndTagCreate
''' reads as "show the drawing as the 显示 box says" (2), as the other conversion windows raise it.
''' </summary>
Public Class ExternalEventManager
    Public Enum enumEventType
        ''' <summary>show or hide the drawing's layers as the window's 显示 box says</summary>
        CACHESETMODEL = 2
        ''' <summary>load the joint families when the model has no joint type</summary>
        LOADFAMILY = 3   ' chosen here
        ''' <summary>keep the window's settings in the model's data storage</summary>
        CACHEUIDATATOSQL = 4   ' chosen here
    End Enum
End Class
