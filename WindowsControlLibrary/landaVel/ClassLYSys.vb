Namespace landaVel
''' <summary>
'''     平台系统信息维护
''' </summary>
Public Class ClassLYSys


End Class
End Namespace
