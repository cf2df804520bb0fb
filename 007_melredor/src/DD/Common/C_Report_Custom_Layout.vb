' Maps one row of C_REPORT_CUSTOM_LAYOUT, keyed by the integer customrptlayoutno, holding two text
' fields and a binary blob in bits. The setters pass each value through PropertyModify and call
' PropertyHasChanged only when the stored value changes. _FromDictionary and _FromSQLReader fill
' the backing fields directly for bulk loading, and _ToDictionary reads them back out. None of
' these bulk paths raise change notices.
Imports System.Runtime.Serialization
Imports melredor.Utils

Namespace DD.Common
<Serializable(), DataContract()> _
Public Class C_Report_Custom_Layout
    Inherits DDbase

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_REPORT_CUSTOM_LAYOUT"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' Wraps customrptlayoutno as Object for the base class; a value CInt cannot convert
            ' throws, and valid writes go through the tracked setter.
            Return customrptlayoutno
        End Get
        Set(ByVal value As Object)
            customrptlayoutno = CInt(value)
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "customrptlayoutno"
        End Get
    End Property

    Public ReadOnly Property customrptlayoutno_NiceID() As String
        Get
            Return customrptlayoutno.ToString()
        End Get
    End Property

    Private _customrptlayoutno As Integer
    <DataMember()> _
    Public Overridable Property customrptlayoutno() As Integer
        Get
            Return _customrptlayoutno
        End Get
        Set(ByVal value As Integer)
            Dim PropertyHasChanged As Boolean = False


            value = PropertyModify("customrptlayoutno", value)

            ' Equal values raise no notice; a new object starts at 0, so assigning 0 leaves it
            ' untouched.
            If Not _customrptlayoutno = value Then
                PropertyHasChanged = True
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _customrptlayoutno = value


                Me.PropertyHasChanged("customrptlayoutno")
            End If
        End Set
    End Property

    Private _name As String 'Varchar(255)
    <DataMember()> _
    Public Overridable Property name() As String   'Varchar(255)
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            Dim PropertyHasChanged As Boolean = False

            ' Text over the Varchar(255) width is cut to 255 characters, and the cut by itself
            ' marks a change, so an over-long value raises the notice even when its first 255
            ' characters match the stored name.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                PropertyHasChanged = True
            End If

            value = PropertyModify("name", value)

            If value Is Nothing Then
                If Not _name Is Nothing Then PropertyHasChanged = True
            Else
                If Not value.Equals(_name) Then
                    PropertyHasChanged = True
                End If
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _name = value


                Me.PropertyHasChanged("name")
            End If
        End Set
    End Property

    Private _report As String 'Varchar(255)
    <DataMember()> _
    Public Overridable Property report() As String   'Varchar(255)
        Get
            Return _report
        End Get
        Set(ByVal value As String)
            Dim PropertyHasChanged As Boolean = False

            ' As with name, over-long text is cut to 255 characters and always counts as changed.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                PropertyHasChanged = True
            End If

            value = PropertyModify("report", value)

            If value Is Nothing Then
                If Not _report Is Nothing Then PropertyHasChanged = True
            Else
                If Not value.Equals(_report) Then
                    PropertyHasChanged = True
                End If
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _report = value


                Me.PropertyHasChanged("report")
            End If
        End Set
    End Property

    Private _bits() As Byte 'Blob
    <DataMember()> _
    Public Overridable Property bits() As Byte()  'Blob
        Get
            Return _bits
        End Get
        Set(ByVal value() As Byte)
            Dim PropertyHasChanged As Boolean = False

            value = PropertyModify("bits", value)

            PropertyHasChanged = True 'Implicitly true, no other way to compare anyways


            ' Every assignment stores the value and raises the notice, even the same array again
            ' or Nothing over Nothing.
            If PropertyHasChanged = True Then
                'Continue to set the property

                _bits = value


                Me.PropertyHasChanged("bits")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Name-to-type table handed to SanitizeDictionary when _FromDictionary is called with sanitize
    ''' set.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(4)

        dict("customrptlayoutno") = GetType(Integer)
        dict("name") = GetType(String)
        dict("report") = GetType(String)
        dict("bits") = GetType(Byte())

        Return dict
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied, and DBNull clears a field, so customrptlayoutno
    ''' becomes 0. There is no truncation, PropertyModify or notice, so text longer than 255
    ''' characters is stored as given.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing

        If dict.TryGetValue("customrptlayoutno", value) Then
            If value Is DBNull.Value Then
                _customrptlayoutno = Nothing
            Else
                _customrptlayoutno = value
            End If
        End If

        If dict.TryGetValue("name", value) Then
            If value Is DBNull.Value Then
                _name = Nothing
            Else
                _name = value
            End If
        End If

        If dict.TryGetValue("report", value) Then
            If value Is DBNull.Value Then
                _report = Nothing
            Else
                _report = value
            End If
        End If

        If dict.TryGetValue("bits", value) Then
            If value Is DBNull.Value Then
                _bits = Nothing
            Else
                ' The array is assigned by reference, so later changes to the caller's bytes show
                ' through in this object.
                _bits = value
            End If
        End If

    End Sub
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)

        dict("customrptlayoutno") = _customrptlayoutno
        dict("name") = _name
        dict("report") = _report
        ' The dictionary holds the same bits array instance, so editing its bytes edits this
        ' object without any notice.
        dict("bits") = _bits

        Return dict
    End Function

    ''' <summary>
    ''' Reads only the columns listed in colidx, by ordinal. The blob is taken with GetValue and
    ''' converted to Byte() on assignment, so a non-binary value throws.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("customrptlayoutno", idx) Then
            If reader.IsDBNull(idx) Then
                _customrptlayoutno = Nothing
            Else
                _customrptlayoutno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                _name = Nothing
            Else
                _name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("report", idx) Then
            If reader.IsDBNull(idx) Then
                _report = Nothing
            Else
                _report = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("bits", idx) Then
            If reader.IsDBNull(idx) Then
                _bits = Nothing
            Else
                _bits = reader.GetValue(idx)
            End If
        End If

    End Sub


End Class
End Namespace
