' Defines the exceptions the data layer raises, most carrying the failing entity's name and id
' through the DatabaseException base. Subclasses add detail for specific failures: a constraint
' name, a null column, or the table and field chain of a foreign-key violation, which HumanMsg
' turns into user-facing text. ExtractUsingTemplate pulls a fragment out of a driver message
' between two markers, and IsRelevent decides whether a Firebird exception is a connection
' failure. Several types derive straight from Exception, so handlers for DatabaseException do not
' catch them.
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' if the source will be null the this text will be added in the message when the message is produced to the user (not as part of the code)
''' </summary>
''' <remarks></remarks>
Public Class DatabaseException
    Inherits Exception
    ''' <summary>
    ''' SQL text for the failure; no constructor here sets it, so it stays Nothing unless a caller
    ''' assigns it.
    ''' </summary>
    Public SQL As String

    Public EntityName As String

    Public EntityId As Object

    ''' <summary>
    ''' Stores the entity name and id next to the message and inner exception, so handlers can
    ''' report which record failed.
    ''' </summary>
    Public Sub New(ByVal msg As String, innerexception As Exception, ename As String, eid As Object)
        MyBase.New(msg, innerexception)
        EntityName = ename
        EntityId = eid
    End Sub

    ''' <summary>
    ''' Returns the trimmed text between the first start marker and the next end marker after it.
    ''' For example, start "constraint ", end " on table" and message "violation of FOREIGN KEY
    ''' constraint FK_X on table T" give FK_X.
    ''' </summary>
    Public Shared Function ExtractUsingTemplate(templateStart As String, templateEnd As String, message As String) As String

        ' Positions come from the lowered copy, which makes the match case-insensitive. The text
        ' itself is cut from the original, so its casing is kept.
        Dim original_message As String = message
        message = message.ToLowerInvariant
        templateStart = templateStart.ToLowerInvariant
        templateEnd = templateEnd.ToLowerInvariant
        Dim starts As Integer = message.IndexOf(templateStart)
        ' A missing start marker returns Nothing, not an empty string.
        If starts < 0 Then Return Nothing

        Dim index1 As Integer = starts + templateStart.Length
        Dim index2 As Integer = message.IndexOf(templateEnd, index1)
        ' A missing end marker takes everything to the end of the message.
        If index2 < 0 Then
            index2 = message.Length
        End If
        Dim txt As String = original_message.Substring(index1, index2 - index1)
        Return txt.Trim
    End Function

End Class

Public Class DatabaseConstraintException
    Inherits DatabaseException
    ''' <summary>
    ''' Name of the violated constraint, added to the entity details from the base class.
    ''' </summary>
    Public ConstraintName As String

    Public Sub New(ByVal msg As String, innerexception As Exception, ename As String, eid As Object, cname As String)
        MyBase.New(msg, innerexception, ename, eid)
        Me.ConstraintName = cname
    End Sub

End Class

''' <summary>
''' Derives from Exception rather than DatabaseException, so it carries no entity name or id.
''' </summary>
Public Class DatabaseNotFoundException
    Inherits System.Exception

    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub

    Public Sub New()

    End Sub
End Class

''' <summary>
''' Holds the constraint and table of a foreign-key failure, plus optional Source, Ref and Ref2
''' fields that callers fill in. HumanMsg uses those fields to describe the link.
''' </summary>
Public Class DatabaseForeignKeyException
    Inherits DatabaseException
    Public ForeignKey As String
    Public Table As String
    Public Property RefTable As String
    Public Property RefField As String

    Public Property RefTablePrimaryKey As String
    ''' <summary>
    ''' value of the SourceField
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SourceTable As String
    Public Property SourceField As String
    Public Property SourceFieldValue As String
    Public Property Ref2Table As String
    Public Property Ref2Field As String
    Public Sub New(ByVal msg As String, innerexception As Exception, ename As String, eid As Object, cname As String, tname As String)
        MyBase.New(msg, innerexception, ename, eid)
        ' IsMissing starts True, and nothing in this class changes it.
        IsMissing = True
        Me.ForeignKey = cname
        Me.Table = tname
    End Sub
    Public Property IsMissing As Boolean
    ''' <summary>
    ''' Builds the user-facing text from whichever fields are set and falls back to the raw message
    ''' when SourceField is empty.
    ''' </summary>
    Public Function HumanMsg() As String
        Dim msg As String
        With Me
            ' The branch depends on a case-sensitive search of the message. Any other text is
            ' treated as a reference that blocks altering or deleting the record.
            If .Message.Contains("Foreign key reference target does not exist") Then
                If String.IsNullOrEmpty(.SourceField) Then
                    msg = .Message
                Else


                    ' in cases of this nature
                    ' when trying to insert the value 24 in table Sample.CnyCode
                    ' and the value does not exist in the target table
                    ' the user is likely to understand the problem
                    msg = String.Format("Field value provided for {0} does not exist in the target table {1} reference in table {2} ",
                                        .SourceField _
                                         , .RefTable _
                                         , .Table _
                                         )

                End If
            Else
                msg = "Could not alter or delete this record to protect data integrity"
                msg &= vbCrLf & "This means that there are other records that uses this record"
                msg &= vbCrLf
                ' The chain form needs both the source value and the referenced key, and it prints
                ' SourceFieldValue for both the source and the Ref2 line. With INV, CUST, 7,
                ' CUSTOMER, ID, ORDERS, CUST and 12 it gives INV.CUST#7, linked to, CUSTOMER.ID#7,
                ' via, ORDERS.CUST#12.
                If Not String.IsNullOrEmpty(SourceFieldValue) And Not String.IsNullOrEmpty(RefTablePrimaryKey) Then
                    msg &= vbCrLf & String.Format("{0}.{1}#{2}", SourceTable, SourceField, SourceFieldValue)
                    msg &= vbCrLf & "linked to"
                    msg &= vbCrLf & String.Format("{0}.{1}#{2}", Ref2Table, Ref2Field, SourceFieldValue)
                    msg &= vbCrLf & "via"
                    msg &= vbCrLf & String.Format("{0}.{1}#{2}", RefTable, RefField, RefTablePrimaryKey)
                Else
                    ' Otherwise only the fields that are set are listed, and the constraint name
                    ' always ends the message.
                    If Not String.IsNullOrEmpty(SourceTable) Then
                        msg &= vbCrLf & "SourceTable: " & SourceTable
                    End If
                    If Not String.IsNullOrEmpty(SourceField) Then
                        msg &= vbCrLf & "SourceField: " & SourceField
                    End If
                    If Not String.IsNullOrEmpty(SourceFieldValue) Then
                        msg &= vbCrLf & "SourceFieldValue: " & SourceFieldValue
                    End If
                    If Not String.IsNullOrEmpty(RefTable) Then
                        msg &= vbCrLf & "RefTable: " & RefTable
                    End If
                    If Not String.IsNullOrEmpty(RefField) Then
                        msg &= vbCrLf & "RefField: " & RefField
                    End If
                    If Not String.IsNullOrEmpty(RefTablePrimaryKey) Then
                        msg &= vbCrLf & "RefTablePrimaryKey: " & RefTablePrimaryKey
                    End If
                    msg &= vbCrLf & "Technical reason: " & .ForeignKey
                End If
            End If
        End With
        Return msg
    End Function

End Class

Public Class DatabaseNullException
    Inherits DatabaseException
    ''' <summary>
    ''' Name of the column that received a null.
    ''' </summary>
    Public nullcolumn As String

    Public Sub New(ByVal msg As String, innerexception As Exception, ename As String, eid As Object, cname As String)
        MyBase.New(msg, innerexception, ename, eid)
        Me.nullcolumn = cname
    End Sub
End Class

Public Class DatabaseDeadlockException
    Inherits DatabaseException
    Public Sub New(ByVal msg As String, innerexception As Exception, ename As String, eid As Object)
        MyBase.New(msg, innerexception, ename, eid)
    End Sub
End Class

''' <summary>
''' Derives from Exception, not DatabaseException, so it carries no entity details.
''' </summary>
Public Class DatabaseConnectionFailureException
    Inherits System.Exception
    ''' <summary>
    ''' will translate to a friendly and meaningfull msg
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(exfb As FbException)
        ' Keeps the driver's message and wraps the FbException as the inner exception.
        MyBase.New(exfb.Message, exfb)
    End Sub
    Public Sub New()
        MyBase.New("Could not connect to server")
    End Sub
    ''' <summary>
    ''' True for SQLSTATE 08006 or 08001, the standard connection-failure classes, or when the
    ''' message reports an unreachable host.
    ''' </summary>
    Public Shared Function IsRelevent(exfb As FbException) As Boolean
        If exfb.SQLSTATE = "08006" Then Return True
        If exfb.SQLSTATE = "08001" Then Return True
        If exfb.Message.Contains("Unable to complete network request to host") Then Return True
        Return False
    End Function
End Class

Public Class DatabaseReadOnlyException
    Inherits Exception
    Public Sub New()
        MyBase.New("Database is readonly. possibly archived data")
    End Sub
End Class

''' <summary>
''' Declares no members of its own, so it carries only what Exception provides.
''' </summary>
Public Class LoadMethodNotCalledException : Inherits Exception

End Class

Public Class SmartIntegrityFailException : Inherits Exception
    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub
End Class

Public Class InvalidBizException
    Inherits System.Exception
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub
    Public Sub New(msg As String, inex As Exception)
        MyBase.New(msg, inex)
    End Sub
End Class

Public Class SINumberTooLargeException
    Inherits System.Exception
    Public Property FieldName As String

    Public Sub New(fname As String)
        ' The field name goes into both the message and FieldName, so handlers need not parse the
        ' text.
        MyBase.New(String.Format("Number Larger Than Supported - {0}", fname))
        FieldName = fname
    End Sub
End Class

Public Class UnableToCalcStockLevels
    Inherits System.Exception
    Public Sub New(msg As String, inner As Exception)
        ' The fixed prefix marks the failure in the message, and the cause stays in the inner
        ' exception.
        MyBase.New(String.Format("UnableToCalcStockLevels - {0}", msg), inner)
    End Sub
End Class

''' <summary>
''' Deriving from InvalidBizException lets handlers for that type catch this one too.
''' </summary>
Public Class GLAccountDefaultNotSet : Inherits InvalidBizException
    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub
End Class
