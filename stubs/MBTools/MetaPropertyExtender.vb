' Stand-in for the MB.Tools helper library, which can't be had here: only the meta property
' look-up the engine calls. A meta property is an optional public property (or field) of the
' object, found by name at run time, so a host can offer extra settings without an interface change.
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace MB.Tools
    Public Module MetaPropertyExtender
        <Extension()>
        Public Function HasMetaProperty(ByVal obj As Object, ByVal name As String) As Boolean
            Return obj IsNot Nothing AndAlso FindMember(obj, name) IsNot Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing when the object has no such member.
        ''' </summary>
        <Extension()>
        Public Function GetMetaProperty(ByVal obj As Object, ByVal name As String) As Object
            Dim m As MemberInfo = If(obj Is Nothing, Nothing, FindMember(obj, name))
            If TypeOf m Is PropertyInfo Then Return DirectCast(m, PropertyInfo).GetValue(obj, Nothing)
            If TypeOf m Is FieldInfo Then Return DirectCast(m, FieldInfo).GetValue(obj)
            Return Nothing
        End Function

        Private Function FindMember(ByVal obj As Object, ByVal name As String) As MemberInfo
            Const flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            Dim p As PropertyInfo = obj.GetType().GetProperty(name, flags)
            If p IsNot Nothing AndAlso p.CanRead AndAlso p.GetIndexParameters().Length = 0 Then Return p
            Return obj.GetType().GetField(name, flags)
        End Function
    End Module
End Namespace
