''' <summary>
''' Tree node of the Physician kind that keeps its parent date node through a write-only property
''' and returns it, as a VoiceTreeNode, through IPhysicianTreeNode.
''' </summary>
Public Class PhysicianVoiceTreeNode
    Inherits VoiceTreeNode
    Implements IPhysicianTreeNode

    Sub New()
        MyBase.new(Type.Physician)
    End Sub

    Private _parentDateNode As DateVoiceTreeNode
    WriteOnly Property ParentDateNode() As DateVoiceTreeNode
        Set(ByVal value As DateVoiceTreeNode)
            _parentDateNode = value
        End Set
    End Property
    Function GetParentDateNode() As VoiceTreeNode Implements IPhysicianTreeNode.GetParentDateNode
        Return _parentDateNode
    End Function
End Class
