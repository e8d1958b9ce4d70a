''' <summary>
''' Both base classes here declare no members, so subclasses inherit nothing.
''' </summary>
Public Class Aslab_member_check_base
End Class

Public Class Types_base

End Class
