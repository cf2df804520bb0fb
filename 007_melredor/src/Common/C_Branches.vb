' Adds address formatting, a VAT-registration check and lookups by name to branches, and stamps
' the edit date and user on each modified save. findByName returns Nothing on a miss. forName
' instead creates the missing branch, taking its warehouse from the configured default branch.
Imports melredor.Common
Namespace Common
Public Class C_Branches
    Inherits melredor.DD.Common.C_Branches

    Public Overridable ReadOnly Property IsVATregistered As Boolean
        Get
            ' Any non-empty vat string counts as registered, including one made only of spaces.
            If String.IsNullOrEmpty(vat) Then Return False
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Joins the non-empty parts with ", ". For example, add1 "1 Main St", empty add2 and add3, no
    ''' suburb, and a city with town "Town" and zip "1234" gives "1 Main St, Town, 1234". With every
    ''' part empty it returns "No Address".
    ''' </summary>
    Public Function Addressline() As String
        Addressline = ""
        Dim comp As New List(Of String)
        Dim comp2 As New List(Of String)
        comp.Add(add1)
        comp.Add(add2)
        comp.Add(add3)

        If suburbno IsNot Nothing Then
            loadSuburb()
            comp.Add(Suburb.suburb)
        End If
        If cityno IsNot Nothing Then
            loadCity()
            comp.Add(City.town)
            comp.Add(City.zipstreet)
        End If

        For Each s In comp
            If Not String.IsNullOrEmpty(s) Then comp2.Add(s)
        Next

        If comp2.Count = 0 Then
            Addressline = "No Address"
        Else
            Addressline = String.Join(", ", comp2.ToArray)
        End If

    End Function


    Shared Function findByName(ddx As MelreDorContext, branchname As String) As C_Branches
        Dim l As New MelreDorQuery(Of C_Branches)(ddx)
        l.addWhereStringInsensitive("branch_name", branchname)
        l.Run()
        If l.List.Count = 0 Then Return Nothing
        Return l.List(0)
    End Function

    Shared Function forName(ddx As MelreDorContext, branchname As String) As C_Branches
        Dim l As New MelreDorQuery(Of C_Branches)(ddx)
        l.addWhereStringInsensitive("branch_name", branchname)
        l.Run()
        If l.List.Count = 0 Then
            ' Only the warehouse is copied from the default branch; the new branch's other fields
            ' keep their defaults.
            Dim branchdefault = ddx.Load(Of C_Branches)(ddx.Config.Branch_Default_No)
            Dim newbranch As New C_Branches
            newbranch.branch_name = branchname
            newbranch.warehouseno = branchdefault.warehouseno
            ddx.Save(newbranch)
            Return newbranch
        Else
            Return l.List(0)
        End If
    End Function

    ''' <summary>
    ''' Runs on every modified save, so editdate and usereditno always reflect the last change.
    ''' </summary>
    Private Sub C_Branches_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        editdate = DateTime.Now
        usereditno = _ddx.ActiveUserNo
    End Sub
End Class
End Namespace
