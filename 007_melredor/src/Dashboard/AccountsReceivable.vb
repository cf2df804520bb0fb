' Accounts-receivable dashboard built on CommonDashboard's constructor, whose serialization pair
' currently writes an empty dictionary and reads nothing back.
Imports AppCore.Utils


Namespace Dashboard
    Public Class AccountsReceivable : Inherits CommonDashboard


        ''' <summary>
        ''' The returned bytes hold only an empty dictionary, whatever state the instance has.
        ''' </summary>
        Public Function ToSerialized() As Byte()
            Dim dct = New Dictionary(Of String, System.Runtime.Serialization.ISerializable)
            Return AppCore.UtilClasses2.SerializeBinary(dct)
        End Function

        Public Sub LoadFromSerialized(dta As Byte())

        End Sub

        Public UpdateProgress As String

        Public Sub New(ddx As MelreDorContext, scd As IDictionary(Of String, Object), branchno As Integer?)
            MyBase.New(ddx, scd, branchno)
        End Sub


    End Class
End Namespace
