' Types for the JSON bodies of the token endpoint: Auth reads access_token from a success reply
' and deserializes the error shape when a refresh gets a 401.
Namespace LightspeedRetail
'{"access_token ":"xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx",
'"expires_in":2678400,
'"token_type":"bearer",
'"scope":""}
Public Class LighspeedRetail_Auth_Response
    Public Property access_token As String
    ''' <summary>
    ''' Nullable, so a reply without expires_in leaves Nothing instead of 0.
    ''' </summary>
    Public Property expires_in As Nullable(Of Long)
    Public Property token_type As String
    Public Property scope As String
End Class

'{"httpCode":"401",
'"httpMessage":"Unauthorized",
'"message":"OAuth token invalid",
'"errorClass":"OauthTokenInvalidException"}

Public Class LighspeedRetail_error_response
    Public Property httpCode As String
    Public Property httpMessage As String
    Public Property message As String
    Public Property errorClass As String
End Class
End Namespace
