''' <summary>
''' Tree node of the Date kind that keeps its parent handler node through a write-only property and
''' returns it, typed as VoiceTreeNode, through IDateTreeNode.
''' </summary>
Public Class DateVoiceTreeNode
    Inherits VoiceTreeNode
    Implements IDateTreeNode

    Sub New()
        MyBase.new(Type.Date)
    End Sub

    Private _parentHandlerNode As HandlerVoiceTreeNode
    WriteOnly Property ParentHandlerNode() As HandlerVoiceTreeNode
        Set(ByVal value As HandlerVoiceTreeNode)
            _parentHandlerNode = value
        End Set
    End Property
    Function GetParentHandlerNode() As VoiceTreeNode Implements IDateTreeNode.GetParentHandlerNode
        Return _parentHandlerNode
    End Function
End Class
