''' <summary>
''' Tree node of the Handler kind, set by the base constructor.
''' </summary>
Public Class HandlerVoiceTreeNode
    Inherits VoiceTreeNode
    Implements IHandlerVoiceTreeNode

    Sub New()
        MyBase.new(Type.Handler)
    End Sub
End Class
