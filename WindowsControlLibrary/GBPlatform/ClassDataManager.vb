' Keeps one ClassSendMsgToTerminal instance per manager and has no other members.
Namespace GBPlatform
Public Class ClassDataManager
    Dim smtt As ClassSendMsgToTerminal = New ClassSendMsgToTerminal()
End Class
End Namespace
