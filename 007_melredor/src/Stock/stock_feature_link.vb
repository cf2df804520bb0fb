' Stock items carry named features with text values through link rows. Users edit only Name and
' feature_value. Save on the list turns that text into shared records: it deletes links with no
' value, reuses or creates a Stock_Feature matched by name and a Stock_Feature_Value matched by
' value text, and only then saves the links. Loading a link, or changing its valueno, copies the
' stored value text back into feature_value.
Imports melredor.Common

Namespace Stock
Public Class Stock_Feature_Link
    Inherits DD.Stock.Stock_Feature_Link
    Implements IDetailObject(Of Stmaster)

    Public Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        setStock(ob)
    End Sub


    ''' <summary>
    ''' Reads give "" and writes are dropped while no feature is attached. Links made through AddNew
    ''' always have a feature, supplied by the AddingNew handler.
    ''' </summary>
    Public Property Name As String
        Get
            If Stockfeature Is Nothing Then Return ""
            Return Stockfeature.name
        End Get
        Set(value As String)
            If Stockfeature Is Nothing Then Return
            Stockfeature.name = value
        End Set
    End Property

    Private Sub Stock_Feature_Link_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "valueno" AndAlso valueno.HasValue Then
            loadValue(False, False)
            feature_value = Value.feature_value
        End If
    End Sub

End Class

Public Class propStock_Feature_Link
    Inherits MelreDorDetailBindingList(Of Stmaster, Stock_Feature_Link)

    Sub New(ByVal stm As Stmaster)
        MyBase.New("stockno", stm, Nothing)
    End Sub

    Public Overloads Sub Save(ddx As MelreDorContext)
        If Not _loaded Then Exit Sub

        Dim feats = ddx.All(Of Stock_Feature)()
        Dim foundfeat As Boolean

        'delete unspecified feature values
        Dim torem As New List(Of Stock_Feature_Link)
        ' Deletion is deferred to a second loop so the list isn't changed while it is being
        ' enumerated. It also leaves every remaining feature_value non-empty for the matching
        ' below.
        For Each skf In Me
            If String.IsNullOrEmpty(skf.feature_value) Then
                torem.Add(skf)
            End If
        Next
        For Each skf In torem
            DeleteItem(ddx, skf)
        Next

        For Each skf In Me
            foundfeat = False
            'select existing feature if specified
            For Each Stock_Feature In feats
                ' Names match ignoring case and outer spaces, and the loop doesn't stop early, so
                ' the last matching feature wins. That feature is renamed to the link's spelling,
                ' e.g. a stored " colour" becomes "Colour".
                If If(Stock_Feature.name, "").Trim.ToLowerInvariant = If(skf.Name, "").Trim.ToLowerInvariant Then
                    Stock_Feature.name = skf.Name
                    skf.setStockfeature(Stock_Feature)
                    foundfeat = True
                End If
            Next
            If foundfeat Then
                ddx.Save(skf.Stockfeature)
            Else
                Dim Stock_Feature = New Stock_Feature
                Stock_Feature.name = skf.Name
                ddx.Save(Stock_Feature)
                skf.setStockfeature(Stock_Feature)
            End If

            'select feature value if specified
            foundfeat = False
            ' Values are loaded first so text saved earlier is found instead of duplicated.
            skf.Stockfeature.Values.Load(ddx, False)
            For Each Stock_Feature_Value In skf.Stockfeature.Values
                If Stock_Feature_Value.feature_value IsNot Nothing AndAlso Stock_Feature_Value.feature_value.Trim.ToLowerInvariant = skf.feature_value.Trim.ToLowerInvariant Then
                    Stock_Feature_Value.feature_value = skf.feature_value
                    skf.setValue(Stock_Feature_Value)
                    foundfeat = True
                End If
            Next
            If foundfeat Then
                ddx.Save(skf.Value)
            Else
                Dim Stock_Feature_Value = New Stock_Feature_Value
                Stock_Feature_Value.feature_value = skf.feature_value
                skf.Stockfeature.Values.Add(Stock_Feature_Value)
                skf.Stockfeature.Values.Save(ddx)
                skf.setValue(Stock_Feature_Value)
            End If


        Next
        ' Links are saved last, once their feature and value records exist.
        MyBase.Save(ddx)
    End Sub

    Private Sub propStock_Feature_Link_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles Me.AddingNew
        ' Each new link gets its own unsaved feature so Name can be set at once; AddFeature(name,
        ' value) depends on this.
        Dim Stock_Feature_Link = New Stock_Feature_Link
        Dim Stock_Feature = New Stock_Feature
        Stock_Feature_Link.setStockfeature(Stock_Feature)
        e.NewObject = Stock_Feature_Link
    End Sub


    ''' <summary>
    ''' Returns the existing link for featureno if there is one, so repeated calls never add a
    ''' second link.
    ''' </summary>
    Function AddFeature(ddx As MelreDorContext, featureno As Integer) As Stock_Feature_Link

        For Each link In Me
            If link.stockfeatureno = featureno Then Return link
        Next
        Dim Stock_Feature = ddx.Load(Of Stock_Feature)(featureno)
        Dim Stock_Feature_Link = New Stock_Feature_Link
        Stock_Feature_Link._ddx = ddx
        Stock_Feature_Link.setStockfeature(Stock_Feature)
        Add(Stock_Feature_Link)
        Return Stock_Feature_Link
    End Function


    ''' <summary>
    ''' Names match ignoring case but not spaces, and the last match wins. The value text is only
    ''' stored here; Save resolves it into records.
    ''' </summary>
    Function AddFeature(name As String, value As String) As Stock_Feature_Link
        Dim skf As Stock_Feature_Link = Nothing
        For Each Stock_Feature_Link In Me
            If Stock_Feature_Link.Stockfeature.name.ToLower = name.ToLower Then skf = Stock_Feature_Link
        Next
        If skf Is Nothing Then
            skf = AddNew()
            skf.Name = name
        End If
        skf.feature_value = value
        Return skf
    End Function

    Private Sub propStock_Feature_Link_AfterLoad() Handles Me.AfterLoad
        For Each Stock_Feature_Link In Me
            If Stock_Feature_Link.valueno.HasValue Then
                Stock_Feature_Link.loadValue(False, False)
                Stock_Feature_Link.feature_value = Stock_Feature_Link.Value.feature_value
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps the first link for each feature number and deletes the rest, e.g. links with feature
    ''' numbers 3, 5, 3 lose only the third.
    ''' </summary>
    Sub RemoveDuplicated(ddx As MelreDorContext)
        Dim lst As New List(Of Integer)
        Dim dups As New List(Of Stock_Feature_Link)
        For Each p In Me
            If lst.Contains(p.stockfeatureno) Then
                dups.Add(p)
            Else
                lst.Add(p.stockfeatureno)
            End If
        Next
        For Each d In dups
            DeleteItem(ddx, d)
        Next
    End Sub

End Class
End Namespace
