''' <summary>
''' Validates user input and returns a DataValidationResult holding a pass flag and a message. An
''' email fails when empty, when it has surrounding whitespace, or when Utils.isValidEmail rejects
''' it (with an empty message). A cellphone number passes on length alone, counting characters
''' rather than digits, so "+12 345 678" (11 characters) passes.
''' </summary>
Public Class DataValidations

    Shared Function IsValidEmail(email As String) As DataValidationResult
        If String.IsNullOrEmpty(email) Then
            Return New DataValidationResult(False, "Email Empty")
        End If

        If email <> email.Trim Then
            Return New DataValidationResult(False, "Email has spaces before or after")
        End If

        If Utils.isValidEmail(email) Then
            Return New DataValidationResult(True, "Valid")
        Else
            Return New DataValidationResult(False, "")
        End If
    End Function

    Shared Function IsValidCellphoneNumber(cellno As String) As DataValidationResult
        If String.IsNullOrEmpty(cellno) Then
            Return New DataValidationResult(False, "Number Empty")
        End If

        If cellno.Length < 10 Then
            Return New DataValidationResult(False, "Number less than 10 digits")
        End If

        Return New DataValidationResult(True, "Valid")


    End Function
End Class


Public Class DataValidationResult

    Public Property Valid As Boolean
    Public Property Msg As String

    Public Sub New(res As Boolean, m As String)
        Valid = res
        Msg = m
    End Sub

End Class
