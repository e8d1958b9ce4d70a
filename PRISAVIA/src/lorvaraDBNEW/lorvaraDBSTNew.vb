Namespace lorvaraDBNEW
''' <summary>
''' Section table handle held by modGLB (hd1..hd3); nothing reads its members.
''' </summary>
Public Class lorvaraDBSTNew
End Class
End Namespace
