' Holds the grant flag for one extra right key of an access record, and moves it through the
' generic transport dictionary helpers with property change events suspended while loading.
Namespace Common
Public Class C_Security_Access_Extra
    Inherits Global.melredor.DD.Common.C_Security_Access_Extra
    Implements ITransportableDictionary

#Region "ITransportableDictionary"


    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary

        Return DDbase.TransportDictionary(Me)

    End Function

    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        Me.SuspendPropertyChangeEvent()
        DDbase.BaseLoadFromTransportableDictionary(Of C_Security_Access_Extra)(Me, d)
        Me.ResumePropertyChangeEvent()

    End Sub
#End Region

End Class

End Namespace
