' Groups GL postings into one running total per account and VAT number pair, keeping amount, VAT,
' quantity, descriptions and references for each.
Namespace GL
    Public Class GLGrouperAccClass
        Property VatNo As Integer

        Property VatAmount As Decimal = 0

        Property Amount As Decimal = 0

        Property Qty As Decimal = 0

        Property GlAccNo As Integer

        Property Descr As New List(Of String)

        ''' <summary>
        ''' Joins the descriptions with commas after dropping duplicates, so adding "Fuel" twice
        ''' shows it once.
        ''' </summary>
        ReadOnly Property Description As String
            Get
                Dim s As New HashSet(Of String)(Me.Descr)
                Return String.Join(",", s.ToArray)
            End Get
        End Property


        Private references As New HashSet(Of String)
        ''' <summary>
        ''' Null or empty references are ignored; returning Me lets calls be chained.
        ''' </summary>
        Public Function AddReference(r As String) As GLGrouperAccClass
            If Not String.IsNullOrEmpty(r) Then
                references.Add(r)
            End If

            Return Me
        End Function
        ReadOnly Property Reference As String
            Get
                Dim s As New HashSet(Of String)(references)
                Return String.Join(",", s.ToArray)
            End Get
        End Property
    End Class


    Public Class GLGrouperClass
        Sub New()

        End Sub

        Public costsList As New List(Of GLGrouperAccClass)

        ''' <summary>
        ''' Scans costsList for an entry with the same account and VAT number and adds into it, else
        ''' appends a new one; e.g. Add(4000, 100, 1, 15) then Add(4000, 50, 1, 7.5) leave one entry
        ''' of 150 and 22.5, while VAT number 2 would start a second entry.
        ''' </summary>
        Public Function Add(glaccno As Integer, amount As Decimal, vatno As Integer, vatamount As Decimal, Optional d As String = Nothing, Optional qty As Decimal = 0) As GLGrouperAccClass
            For Each c In costsList
                If c.GlAccNo = glaccno And c.VatNo = vatno Then
                    c.Amount += amount
                    c.VatAmount += vatamount
                    c.Qty += qty

                    If Not String.IsNullOrEmpty(d) Then
                        c.Descr.Add(d)
                    End If

                    Return c
                End If
            Next

            Dim a As New GLGrouperAccClass()
            a.GlAccNo = glaccno
            a.VatNo = vatno
            a.Amount = amount
            a.VatAmount = vatamount

            If Not String.IsNullOrEmpty(d) Then
                a.Descr.Add(d)
            End If

            a.Qty += qty
            costsList.Add(a)

            Return a
        End Function
    End Class
End Namespace
