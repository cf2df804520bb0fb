Namespace DD.Customer

    ''' <summary>
    ''' Row of DB_SERVICE_FEEDBACK keyed by servicefeedbackno: a customer's feedback on a job card,
    ''' taken by an employee, with five criteria scores and follow-up. Setters report only real
    ''' changes; loading from a dictionary or a reader skips that tracking.
    ''' </summary>
    <Serializable()>
    <Runtime.Serialization.DataContract()>
    Public Class Db_Service_Feedback
        Inherits DDbase

        <Runtime.Serialization.IgnoreDataMember()>
        Overrides ReadOnly Property __table() As String
            Get
                Return "DB_SERVICE_FEEDBACK"
            End Get
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Overrides Property __primarykey() As Object
            Get
                Return Me.servicefeedbackno
            End Get
            Set(value As Object)
                Me.servicefeedbackno = CInt(value)
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "servicefeedbackno"
            End Get
        End Property

        Private _servicefeedbackno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property servicefeedbackno() As Integer
            Get
                Return Me._servicefeedbackno
            End Get
            Set(value As Integer)
                value = CType(Me.PropertyModify("servicefeedbackno", value), Integer)
                If Me._servicefeedbackno <> value Then
                    Me._servicefeedbackno = value
                    Me.PropertyHasChanged("servicefeedbackno")
                End If
            End Set
        End Property

        Private _customerno As Integer?
        <Runtime.Serialization.DataMember()>
        Public Overridable Property customerno() As Integer?
            Get
                Return Me._customerno
            End Get
            Set(value As Integer?)
                value = CType(Me.PropertyModify("customerno", value), Integer?)
                If Not Nullable.Equals(Me._customerno, value) Then
                    Me._customerno = value
                    Me.PropertyHasChanged("customerno")
                End If
            End Set
        End Property

        Private _jobcardno As Integer?
        <Runtime.Serialization.DataMember()>
        Public Overridable Property jobcardno() As Integer?
            Get
                Return Me._jobcardno
            End Get
            Set(value As Integer?)
                value = CType(Me.PropertyModify("jobcardno", value), Integer?)
                If Not Nullable.Equals(Me._jobcardno, value) Then
                    Me._jobcardno = value
                    Me.PropertyHasChanged("jobcardno")
                End If
            End Set
        End Property

        Private _employeeno As Integer?
        <Runtime.Serialization.DataMember()>
        Public Overridable Property employeeno() As Integer?
            Get
                Return Me._employeeno
            End Get
            Set(value As Integer?)
                value = CType(Me.PropertyModify("employeeno", value), Integer?)
                If Not Nullable.Equals(Me._employeeno, value) Then
                    Me._employeeno = value
                    Me.PropertyHasChanged("employeeno")
                End If
            End Set
        End Property

        Private _memo As String
        <Runtime.Serialization.DataMember()>
        Public Overridable Property memo() As String
            Get
                Return Me._memo
            End Get
            Set(value As String)
                value = CType(Me.PropertyModify("memo", value), String)
                If Not String.Equals(Me._memo, value) Then
                    Me._memo = value
                    Me.PropertyHasChanged("memo")
                End If
            End Set
        End Property

        Private _datum As Date?
        <Runtime.Serialization.DataMember()>
        Public Overridable Property datum() As Date?
            Get
                Return Me._datum
            End Get
            Set(value As Date?)
                value = CType(Me.PropertyModify("datum", value), Date?)
                If Not Nullable.Equals(Me._datum, value) Then
                    Me._datum = value
                    Me.PropertyHasChanged("datum")
                End If
            End Set
        End Property

        Private _followupdate As Date?
        <Runtime.Serialization.DataMember()>
        Public Overridable Property followupdate() As Date?
            Get
                Return Me._followupdate
            End Get
            Set(value As Date?)
                value = CType(Me.PropertyModify("followupdate", value), Date?)
                If Not Nullable.Equals(Me._followupdate, value) Then
                    Me._followupdate = value
                    Me.PropertyHasChanged("followupdate")
                End If
            End Set
        End Property

        Private _resolved As Boolean
        <Runtime.Serialization.DataMember()>
        Public Overridable Property resolved() As Boolean
            Get
                Return Me._resolved
            End Get
            Set(value As Boolean)
                value = CType(Me.PropertyModify("resolved", value), Boolean)
                If Me._resolved <> value Then
                    Me._resolved = value
                    Me.PropertyHasChanged("resolved")
                End If
            End Set
        End Property

        Private _feedback_complete As Boolean
        <Runtime.Serialization.DataMember()>
        Public Overridable Property feedback_complete() As Boolean
            Get
                Return Me._feedback_complete
            End Get
            Set(value As Boolean)
                value = CType(Me.PropertyModify("feedback_complete", value), Boolean)
                If Me._feedback_complete <> value Then
                    Me._feedback_complete = value
                    Me.PropertyHasChanged("feedback_complete")
                End If
            End Set
        End Property

        Private _criteria1 As Short
        <Runtime.Serialization.DataMember()>
        Public Overridable Property criteria1() As Short
            Get
                Return Me._criteria1
            End Get
            Set(value As Short)
                value = CType(Me.PropertyModify("criteria1", value), Short)
                If Me._criteria1 <> value Then
                    Me._criteria1 = value
                    Me.PropertyHasChanged("criteria1")
                End If
            End Set
        End Property

        Private _criteria2 As Short
        <Runtime.Serialization.DataMember()>
        Public Overridable Property criteria2() As Short
            Get
                Return Me._criteria2
            End Get
            Set(value As Short)
                value = CType(Me.PropertyModify("criteria2", value), Short)
                If Me._criteria2 <> value Then
                    Me._criteria2 = value
                    Me.PropertyHasChanged("criteria2")
                End If
            End Set
        End Property

        Private _criteria3 As Short
        <Runtime.Serialization.DataMember()>
        Public Overridable Property criteria3() As Short
            Get
                Return Me._criteria3
            End Get
            Set(value As Short)
                value = CType(Me.PropertyModify("criteria3", value), Short)
                If Me._criteria3 <> value Then
                    Me._criteria3 = value
                    Me.PropertyHasChanged("criteria3")
                End If
            End Set
        End Property

        Private _criteria4 As Short
        <Runtime.Serialization.DataMember()>
        Public Overridable Property criteria4() As Short
            Get
                Return Me._criteria4
            End Get
            Set(value As Short)
                value = CType(Me.PropertyModify("criteria4", value), Short)
                If Me._criteria4 <> value Then
                    Me._criteria4 = value
                    Me.PropertyHasChanged("criteria4")
                End If
            End Set
        End Property

        Private _criteria5 As Short
        <Runtime.Serialization.DataMember()>
        Public Overridable Property criteria5() As Short
            Get
                Return Me._criteria5
            End Get
            Set(value As Short)
                value = CType(Me.PropertyModify("criteria5", value), Short)
                If Me._criteria5 <> value Then
                    Me._criteria5 = value
                    Me.PropertyHasChanged("criteria5")
                End If
            End Set
        End Property

        Private Shared Function _Fields() As Dictionary(Of String, System.Type)
            Dim d As New Dictionary(Of String, Type)(14)
            d.Add("servicefeedbackno", GetType(Integer))
            d.Add("customerno", GetType(Integer?))
            d.Add("jobcardno", GetType(Integer?))
            d.Add("employeeno", GetType(Integer?))
            d.Add("memo", GetType(String))
            d.Add("datum", GetType(Date?))
            d.Add("followupdate", GetType(Date?))
            d.Add("resolved", GetType(Boolean))
            d.Add("feedback_complete", GetType(Boolean))
            d.Add("criteria1", GetType(Short))
            d.Add("criteria2", GetType(Short))
            d.Add("criteria3", GetType(Short))
            d.Add("criteria4", GetType(Short))
            d.Add("criteria5", GetType(Short))
            Return d
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("servicefeedbackno", o) Then Me._servicefeedbackno = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CInt(o))
            If dict.TryGetValue("customerno", o) Then Me._customerno = If(o Is DBNull.Value OrElse o Is Nothing, New Integer?(), CInt(o))
            If dict.TryGetValue("jobcardno", o) Then Me._jobcardno = If(o Is DBNull.Value OrElse o Is Nothing, New Integer?(), CInt(o))
            If dict.TryGetValue("employeeno", o) Then Me._employeeno = If(o Is DBNull.Value OrElse o Is Nothing, New Integer?(), CInt(o))
            If dict.TryGetValue("memo", o) Then Me._memo = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CStr(o))
            If dict.TryGetValue("datum", o) Then Me._datum = If(o Is DBNull.Value OrElse o Is Nothing, New Date?(), CDate(o))
            If dict.TryGetValue("followupdate", o) Then Me._followupdate = If(o Is DBNull.Value OrElse o Is Nothing, New Date?(), CDate(o))
            If dict.TryGetValue("resolved", o) Then Me._resolved = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CBool(o))
            If dict.TryGetValue("feedback_complete", o) Then Me._feedback_complete = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CBool(o))
            If dict.TryGetValue("criteria1", o) Then Me._criteria1 = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CShort(o))
            If dict.TryGetValue("criteria2", o) Then Me._criteria2 = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CShort(o))
            If dict.TryGetValue("criteria3", o) Then Me._criteria3 = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CShort(o))
            If dict.TryGetValue("criteria4", o) Then Me._criteria4 = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CShort(o))
            If dict.TryGetValue("criteria5", o) Then Me._criteria5 = If(o Is DBNull.Value OrElse o Is Nothing, Nothing, CShort(o))
        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(14)
            dict.Add("servicefeedbackno", Me._servicefeedbackno)
            dict.Add("customerno", Me._customerno)
            dict.Add("jobcardno", Me._jobcardno)
            dict.Add("employeeno", Me._employeeno)
            dict.Add("memo", Me._memo)
            dict.Add("datum", Me._datum)
            dict.Add("followupdate", Me._followupdate)
            dict.Add("resolved", Me._resolved)
            dict.Add("feedback_complete", Me._feedback_complete)
            dict.Add("criteria1", Me._criteria1)
            dict.Add("criteria2", Me._criteria2)
            dict.Add("criteria3", Me._criteria3)
            dict.Add("criteria4", Me._criteria4)
            dict.Add("criteria5", Me._criteria5)
            Return dict
        End Function

        ''' <summary>
        ''' Columns that are not in colidx are skipped and keep their current values.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            Dim o As Object
            If colidx.TryGetValue("servicefeedbackno", i) Then
                o = reader.GetValue(i)
                Me._servicefeedbackno = If(o Is DBNull.Value, Nothing, CInt(o))
            End If
            If colidx.TryGetValue("customerno", i) Then
                o = reader.GetValue(i)
                Me._customerno = If(o Is DBNull.Value, New Integer?(), CInt(o))
            End If
            If colidx.TryGetValue("jobcardno", i) Then
                o = reader.GetValue(i)
                Me._jobcardno = If(o Is DBNull.Value, New Integer?(), CInt(o))
            End If
            If colidx.TryGetValue("employeeno", i) Then
                o = reader.GetValue(i)
                Me._employeeno = If(o Is DBNull.Value, New Integer?(), CInt(o))
            End If
            If colidx.TryGetValue("memo", i) Then
                o = reader.GetValue(i)
                Me._memo = If(o Is DBNull.Value, Nothing, CStr(o))
            End If
            If colidx.TryGetValue("datum", i) Then
                o = reader.GetValue(i)
                Me._datum = If(o Is DBNull.Value, New Date?(), CDate(o))
            End If
            If colidx.TryGetValue("followupdate", i) Then
                o = reader.GetValue(i)
                Me._followupdate = If(o Is DBNull.Value, New Date?(), CDate(o))
            End If
            If colidx.TryGetValue("resolved", i) Then
                o = reader.GetValue(i)
                Me._resolved = If(o Is DBNull.Value, Nothing, CBool(o))
            End If
            If colidx.TryGetValue("feedback_complete", i) Then
                o = reader.GetValue(i)
                Me._feedback_complete = If(o Is DBNull.Value, Nothing, CBool(o))
            End If
            If colidx.TryGetValue("criteria1", i) Then
                o = reader.GetValue(i)
                Me._criteria1 = If(o Is DBNull.Value, Nothing, CShort(o))
            End If
            If colidx.TryGetValue("criteria2", i) Then
                o = reader.GetValue(i)
                Me._criteria2 = If(o Is DBNull.Value, Nothing, CShort(o))
            End If
            If colidx.TryGetValue("criteria3", i) Then
                o = reader.GetValue(i)
                Me._criteria3 = If(o Is DBNull.Value, Nothing, CShort(o))
            End If
            If colidx.TryGetValue("criteria4", i) Then
                o = reader.GetValue(i)
                Me._criteria4 = If(o Is DBNull.Value, Nothing, CShort(o))
            End If
            If colidx.TryGetValue("criteria5", i) Then
                o = reader.GetValue(i)
                Me._criteria5 = If(o Is DBNull.Value, Nothing, CShort(o))
            End If
        End Sub
    End Class
End Namespace
