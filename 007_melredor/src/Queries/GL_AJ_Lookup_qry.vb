' Loads every GL_AJ_Lookup row by building one query with read-only fast mode switched on, running
' it once and handing back its list.
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Xml.Serialization
Imports AppCore
Imports AppCore.Extensions
Imports melredor.Extensions

Namespace Queries

    Public Class GL_AJ_Lookup_qry
        Inherits MelreDorQuery(Of GL_AJ_Lookup)

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            ' Set in the constructor so it is already on when All calls Run.
            _readonly_fast_mode = True
        End Sub

        Public Shared Function [All](ddx As MelreDorContext) As MelreDorBindingList(Of GL_AJ_Lookup)
            Dim qry As New GL_AJ_Lookup_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class

End Namespace
