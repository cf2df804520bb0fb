' Maps a type's full name to its security-object row, creating the row on first use. Both forType
' overloads reduce to forName, which checks the context cache first, then queries by name, and
' finally caches whatever it returns.
Imports System.ComponentModel
Imports System.Linq

Namespace Common
Public Class C_Security_Object
    Inherits melredor.DD.Common.C_Security_Object

    Public Shared Function forType(ByVal ctx As MelreDorContext, ByVal ob As Object) As C_Security_Object
        Dim name = ob.GetType().FullName
        Return forName(ctx, name)
    End Function

    Public Shared Function forType(Of T)(ctx As MelreDorContext) As C_Security_Object
        Dim name = GetType(T).FullName
        Return forName(ctx, name)
    End Function

    Public Shared Function forName(ByVal ctx As MelreDorContext, ByVal name As String) As C_Security_Object
        Dim result As C_Security_Object = Nothing
        If ctx.CacheTryGet(result, "__security_objects", name) Then Return result

        Dim vt As BindingList(Of C_Security_Object) = ctx.AllWhereProp(Of C_Security_Object)("name", name)
        ' An unknown name gets a new row that is marked as a form.
        If vt.Count = 0 Then
            result = New C_Security_Object()
            result.name = name
            result.is_form = True
        Else
            result = vt(0)
        End If
        ' The row is saved whether it is new or found, so an existing row is written again on each
        ' cache miss.
        ctx.BeginSave
        ctx.Save(result)
        ctx.EndSave
        ctx.CacheSet(result, "__security_objects", name)
        Return result
    End Function
End Class
End Namespace
