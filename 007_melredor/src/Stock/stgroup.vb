' Defines the stock group entity, a tree of groups linked through parentno, on top of a base
' class. Display, web-name and path strings are built by walking up the parents with loadParent,
' so each level up may trigger a load. forName and forNameDelim find or create groups by name,
' taking a process-wide lock and retrying on deadlock or duplicate-name constraint errors.
' Maintenance relinks every loaded group to its parent and rewrites the stored display columns.
' Images hang off a Stgroups_Image detail list, and a group's transport ID is its ">"-joined path,
' which forNameDelim resolves back by creating any missing groups.
Imports System.Threading

Namespace Stock

    Public Class Stgroups
        Inherits melredor.DD.Stock.Stgroups

        Implements AppCore.IDisplayText, IHasDocImage, IHasDocImageHelperSupport, IDetailObject(Of Stgroups), ITransportable, ITransportableDictionary

        ''' <summary>
        ''' Image tag that HasCoverImage counts; HasDefaultImage does the same with the tag below.
        ''' </summary>
        Public Shared ImageTagCover As String = "cover"
        Public Shared ImageTagDefaultItem As String = "default.item"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Detail rows whose groupno points at this group.
        ''' </summary>
        Public WithEvents Images As New MelreDorDetailBindingList(Of Stgroups, Stgroups_Image)("groupno", Me, Nothing)
        ''' <summary>
        ''' Child groups, found by their parentno pointing at this group.
        ''' </summary>
        Public WithEvents Children As New MelreDorDetailBindingList(Of Stgroups, Stgroups)("parentno", Me, Nothing)

        ''' <summary>
        ''' Seeds a new group with configured defaults. forName calls it before TransferFrom, so a
        ''' parent's values then overwrite these. Only the GL account lookups are guarded; a failure
        ''' there leaves the remaining account fields unset.
        ''' </summary>
        Public Sub Init(ddx As MelreDorContext)
            Me._ddx = ddx
            minimum_markup = ddx.Config.getConfigDecimal("stock.group.new.minimum_markup")
            maksimum_markup = ddx.Config.getConfigDecimal("stock.group.new.maksimum_markup")
            rmonths = ddx.Config.getConfigInt("stock.group.new.rmonths")
            safety = ddx.Config.getConfigInt("stock.group.new.safety")
            Try
                accountno_cos = ddx.Config.GL_CostOfSales
                accountno_sales = ddx.Config.GL_Sales
                accountno_stock = ddx.Config.GL_Stock
                accountno_stockadj = ddx.Config.GL_Stock_Adjustment
            Catch ex As Exception
                'nop. this is used in maintenance where accounts are ofter not set up
            End Try

        End Sub

        ''' <summary>
        ''' Depth by recursion up the parent chain: a root is 1, so C under B under A gives 3.
        ''' </summary>
        Private Function _level(l As Stgroups) As Integer
            If Not l.parentno.HasValue Then Return 1
            l.loadParent(False, False)
            Return _level(l.Parent) + 1
        End Function

        Public Overridable Function Level() As Integer
            Return _level(Me)
        End Function

        Public ReadOnly Property NestedLevel As Integer
            Get
                Return _level(Me)
            End Get
        End Property


        ''' <summary>
        ''' Full path from the root, joined by "&gt;", e.g. "Tools&gt;Hand&gt;Saws"; stored as
        ''' display_text and returned by DisplayText.
        ''' </summary>
        Public Function _display(l As Stgroups) As String
            If Not l.parentno.HasValue Then Return l.description
            l.loadParent(False, False)
            Return _display(l.Parent) & ">" & l.description
        End Function

        ''' <summary>
        ''' Uses web_name when it has non-blank text, else description, then HTML-encodes it. The
        ''' double-space replace is a single pass, so three spaces become two.
        ''' </summary>
        Public Function WebName() As String
            Dim n As String = description
            If Not String.IsNullOrWhiteSpace(web_name) Then n = web_name
            n = Net.WebUtility.HtmlEncode(n)
            n = n.Replace("  ", " ")
            n = n.Trim()
            Return n
        End Function

        ''' <summary>
        ''' Same path shape as _display but built from WebName at each level; with no argument it
        ''' starts at this group.
        ''' </summary>
        Public Function WebDisplayName(Optional l As Stgroups = Nothing) As String
            If l Is Nothing Then l = Me
            Dim n As String = l.WebName()
            If Not l.parentno.HasValue Then Return n
            l.loadParent(False, False)
            Return WebDisplayName(l.Parent) & ">" & n
        End Function

        ''' <summary>
        ''' Returns the chain root first, ending at l: C under B under A gives [A, B, C]. A
        ''' passed-in list is used only when l itself is a root, because the recursive call passes
        ''' Nothing.
        ''' </summary>
        Public Shared Function _path(l As Stgroups, Optional _childs As List(Of Stgroups) = Nothing) As List(Of Stgroups)
            If _childs Is Nothing Then _childs = New List(Of Stgroups)
            If Not l.parentno.HasValue Then
                _childs.Add(l)
                Return _childs
            End If
            l.loadParent(False, False)
            Dim x As List(Of Stgroups) = _path(l.Parent, Nothing)
            x.Add(l)
            Return x
        End Function

        ''' <summary>
        ''' Depth-first preorder over the Children detail lists, loading each from the database; the
        ''' root itself is not included.
        ''' </summary>
        Public Shared Function _descendants(root As Stgroups) As List(Of Stgroups)
            Dim x As New List(Of Stgroups)

            root.Children.Load(Nothing, False)
            For Each r In root.Children
                x.Add(r)
                x.AddRange(_descendants(r))
            Next

            Return x
        End Function

        ''' <summary>
        ''' Follows parents up to the root and returns only the root's description.
        ''' </summary>
        Public Function _rootdisplay(l As Stgroups) As String
            If Not l.parentno.HasValue Then Return l.description
            l.loadParent(False, False)
            Return _rootdisplay(l.Parent)
        End Function

        ''' <summary>
        ''' Saves in its own transaction. A constraint whose name starts with C_STGROUPS appends the
        ''' level and retries, so "Tools" becomes "Tools 1", then "Tools 1 2". Other constraint
        ''' errors are rethrown.
        ''' </summary>
        Public Overridable Sub ChangeDescriptionUntilValid(ctx As MelreDorContext, Optional level As Integer = 1)
            ctx.BeginSave(False, False, Nothing, Nothing)
            ctx.Save(Me)
            Try
                ctx.EndSave(False)
            Catch ex As DatabaseConstraintException
                If ex.ConstraintName.StartsWith("C_STGROUPS") Then
                    description = description & " " & level.ToString
                    ChangeDescriptionUntilValid(ctx, level + 1)
                Else
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds display_text and root_display_text for every group inside one save transaction.
        ''' </summary>
        Public Shared Function Maintenance(ddx As MelreDorContext) As MelreDorBindingList(Of Stgroups)
            Dim c As MelreDorBindingList(Of Stgroups) = ddx.All(Of Stgroups)()
            ' Links each parent object from the already loaded list, an n-squared scan.
            For Each sg As Stgroups In c
                For Each sg2 As Stgroups In c
                    ' When parentno is Nothing the nullable comparison yields Nothing, which If
                    ' treats as False, so roots get no parent.
                    If sg.parentno = sg2.groupno Then
                        sg.setParent(sg2)
                    End If
                Next
            Next

            ddx.BeginSave(False, False, Nothing, Nothing)
            For Each sg In c
                Dim old As String = sg.display_text
                sg.display_text = sg._display(sg)
                sg.root_display_text = sg._rootdisplay(sg)
                Try
                    ddx.Save(sg)
                Catch ex1 As DatabaseConstraintException
                    ' A duplicate-name constraint appends a random number from 1 to 98 (the upper
                    ' bound is exclusive). The group is then saved again in a nested begin/end
                    ' pair.
                    If ex1.ConstraintName.Contains("C_STGROUPS") Then
                        Dim r As New Random
                        sg.description = sg.description & r.Next(1, 99).ToString
                        ddx.BeginSave(False, False, Nothing, Nothing)
                        ddx.Save(sg)
                        ddx.EndSave(False)
                    Else
                        ' Any other constraint error rolls back the whole batch before rethrowing.
                        ddx.RollbackTransaction()
                        Throw
                    End If
                End Try
            Next
            ddx.EndSave(False)
            Return c
        End Function

        Public ReadOnly Property DisplayText As String Implements AppCore.IDisplayText.DisplayText
            Get
                Return _display(Me)
            End Get
        End Property

        ''' <summary>
        ''' Any exception while counting is reported as no cover image.
        ''' </summary>
        Public ReadOnly Property HasCoverImage() As Boolean
            Get
                Try
                    Return Me.ImageCountTag(Stgroups.ImageTagCover) >= 1
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Public ReadOnly Property HasDefaultImage() As Boolean
            Get
                Try
                    Return Me.ImageCountTag(Stgroups.ImageTagDefaultItem) >= 1
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Resolves each trimmed segment under the group found for the previous one, creating
        ''' missing groups. "Tools&gt;Saws" finds or creates Tools under rootparentno, then Saws
        ''' under Tools, and returns Saws.
        ''' </summary>
        Public Shared Function forNameDelim(ddx As MelreDorContext, name As String, delim As Char, Optional rootparentno As Integer? = Nothing) As Stgroups
            'sometimes group structures are encoded as "root group>subgroup>subsubgroup"
            Dim ar() As String = name.Split(delim)
            Dim grp As Stgroups = Nothing
            Dim parentno As Integer? = rootparentno
            For Each gn As String In ar
                gn = gn.Trim()
                grp = Stgroups.forName(ddx, gn, parentno)
                parentno = grp.groupno
            Next
            Return grp
        End Function

        ''' <summary>
        ''' Works on a context from newMelreDorContext. It uses a Firebird write, no-wait,
        ''' concurrency transaction, so a conflicting write fails at once instead of blocking. The
        ''' lock serialises callers only within this process.
        ''' </summary>
        Public Shared Function forName(ddx As MelreDorContext, name As String, Optional parentno As Integer? = Nothing) As Stgroups
            ddx = Main.newMelreDorContext(ddx)
            Dim acrd As New FirebirdSql.Data.FirebirdClient.FbTransactionOptions()
            acrd.TransactionBehavior = FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Write + FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.NoWait + FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Concurrency

            Try
                SyncLock fornamelock
                    ddx.BeginSave(False, False, Nothing, acrd)

                    Dim q As New MelreDorQuery(Of Stgroups)(ddx)
                    ' The name is cut to 99 characters before trimming, and the query matches
                    ' description without regard to case under the same parentno.
                    name = Left(name, 99)
                    name = name.Trim()
                    q.addWhereStringInsensitive("description", name)
                    q.AddWhere("parentno", parentno)
                    q.Run()
                    Dim r As Stgroups
                    If q.List.Count = 0 Then
                        r = New Stgroups()
                        r._ddx = ddx
                        r.__LoadingMode = True
                        r.Init(ddx)
                        r.description = name
                        r.display_text = name
                        r.root_display_text = name
                        r.parentno = parentno
                        ' A new subgroup takes accounts, markups and stock settings from its
                        ' parent, overriding the Init defaults.
                        If r.parentno.HasValue Then
                            r.loadParent(False, False)
                            r.TransferFrom(r.Parent)
                        End If
                        ddx.Save(r)
                    Else
                        r = q.List(0)
                    End If
                    ddx.EndSave(False)
                    Return r
                End SyncLock
            Catch ex As DatabaseDeadlockException
                ddx.RollbackTransaction()
                ' Retries after a short random pause of 101 to 119 ms, rerunning the whole lookup.
                Thread.Sleep(100 + AppCore.Utils.GetSharedRandom().Next(1, 20))
                Return Stgroups.forName(ddx, name, parentno)
            Catch ex As DatabaseConstraintException
                ddx.RollbackTransaction()
                ' C_STGROUPS here means another writer inserted the same group first; retrying
                ' then finds that row.
                If ex.ConstraintName = "C_STGROUPS" Then
                    Return Stgroups.forName(ddx, name, parentno)
                Else
                    'Exception rethrown to maintain stack
                    AppCore.Utils.PreserveStackTrace(ex)
                    Throw
                End If
            End Try

        End Function

        ''' <summary>
        ''' Shared by every forName call in the process.
        ''' </summary>
        Private Shared fornamelock As New Object

        ''' <summary>
        ''' Copies GL accounts, markup, discount and stock-control settings; a Nothing parent leaves
        ''' everything unchanged.
        ''' </summary>
        Public Sub TransferFrom(parent As Stgroups)
            If parent Is Nothing Then Exit Sub
            accountno_cos = parent.accountno_cos
            accountno_sales = parent.accountno_sales
            accountno_stock = parent.accountno_stock
            accountno_stockadj = parent.accountno_stockadj
            minimum_markup = parent.minimum_markup
            maksimum_markup = parent.maksimum_markup
            maximum_line_discount = parent.maximum_line_discount
            rmonths = parent.rmonths
            safety = parent.safety
            automaxdiscount = parent.automaxdiscount
        End Sub

        ''' <summary>
        ''' Depth-first preorder of all descendants, issuing one query per group by parentno; the
        ''' starting group is excluded.
        ''' </summary>
        Public Shared Function AllSubGroupsRecursive(ddx As MelreDorContext, groupno As Integer) As List(Of Stgroups)
            Dim q As New MelreDorQuery(Of Stgroups)(ddx)
            q.AddWhere("parentno", groupno)
            q.Run()

            Dim r As New List(Of Stgroups)
            For Each grp In q.List
                r.Add(grp)
                Dim rr As New List(Of Stgroups)
                rr = AllSubGroupsRecursive(ddx, grp.groupno)
                r.AddRange(rr)
            Next

            Return r
        End Function

        ''' <summary>
        ''' Same traversal as above, keeping only the group numbers.
        ''' </summary>
        Public Shared Function AllSubGroupsRecursiveAsGroupNos(ddx As MelreDorContext, rootgroupno As Integer) As List(Of Integer)
            Dim allgrps As List(Of Stgroups) = Stgroups.AllSubGroupsRecursive(ddx, rootgroupno)
            Return (From g In allgrps Select g.groupno).ToList
        End Function



        ''' <summary>
        ''' Keeps this group's stored path text in step with its description and parent before each
        ''' save. Descendants keep their stored text until they are saved themselves or Maintenance
        ''' runs.
        ''' </summary>
        Private Sub Stgroups_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
            display_text = _display(Me)
            root_display_text = _rootdisplay(Me)
        End Sub

        Public Function ImageCount() As Integer
            Return ImageCountTag(Nothing)
        End Function

        Public Function ImageCountTag(tag As String) As Integer
            Return DDimageSupport.ImageCountTag(Me, tag)
        End Function

        Public Function getDocImages() As MelreDorBindingList(Of melredor.Common.C_Document_Image) Implements IHasDocImage.getDocImages
            ' The detail list is loaded first so the helper sees the existing image rows.
            Me.Images.Load(Nothing, False)
            Return DDimageSupport.getDocImagesHelper(Of Stgroups_Image)(Me.Images)
        End Function

        Public Function getDocImagesByTag(tag As String) As MelreDorBindingList(Of melredor.Common.C_Document_Image)
            Return DDimageSupport.getDocImagesByTag(Me, tag)
        End Function

        Public Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of melredor.Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
            DDimageSupport.saveDocImagesHelper(Of Stgroups_Image, Stgroups)(Me._ddx, dimgs, Me.Images, Me)
        End Sub

        ''' <summary>
        ''' Builds an unsaved link row tying the document image to this group, sharing this group's
        ''' context.
        ''' </summary>
        Public Function NewImage(img As melredor.Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
            Dim di As New Stgroups_Image()
            di._ddx = Me._ddx
            di.setDocimg(img)
            di.setGroup(Me)
            Return di
        End Function


        Public Overloads Property _tempWebShopVisible As Boolean

        Private ___tempSelected As Boolean = False
        Public Overloads Property _tempSelected As Boolean
            Get
                Return ___tempSelected
            End Get
            Set(value As Boolean)
                ' A change notification is raised only when the value actually changes.
                If value <> ___tempSelected Then
                    ___tempSelected = value
                    PropertyHasChanged("_tempSelected")
                End If
            End Set
        End Property

        Public Overloads Property _Count As Integer
        Public Overloads Property _WebCount As Integer

        Public Overloads Sub setParent(ob As Stgroups) Implements IDetailObject(Of Stgroups).setParent
            MyBase.setParent(ob)
        End Sub

        ''' <summary>
        ''' The full "&gt;" path acts as the identity when moving groups between databases.
        ''' </summary>
        Public Function TransportID() As String Implements ITransportable.TransportID
            Return Me.DisplayText
        End Function

        Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
            ' Resolves the path with forNameDelim, so any groups missing locally are created on
            ' the way.
            Dim g As Stgroups = Stgroups.forNameDelim(ddx, id, ">"c)
            If g Is Nothing Then Return Nothing
            Return g.groupno
        End Function

        Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
            Return DDbase.TransportDictionary(Of Stgroups)(Me)
        End Function

        Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
            DDbase.BaseLoadFromTransportableDictionary(Of Stgroups)(Me, d)
        End Sub

    End Class

    ''' <summary>
    ''' Runs group maintenance as a background task, reporting progress 0 with a label.
    ''' </summary>
    Public Class StGroupMaintenance
        Inherits MaintenanceBase
        Public Overrides Sub Run(ddx As MelreDorContext)
            Me.ReportProgress(0, "StGroup maintenance")
            Stgroups.Maintenance(ddx)
        End Sub
    End Class

    ''' <summary>
    ''' Detail row linking a stock group to a document image; setParent maps onto setGroup.
    ''' </summary>
    Public Class Stgroups_Image
        Inherits melredor.DD.Stock.Stgroups_Image
        Implements IDetailObject(Of Stgroups), IDocImageImpl
        Public Sub setParent(ob As Stgroups) Implements IDetailObject(Of Stgroups).setParent
            setGroup(ob)
        End Sub

        Public Overloads Property Docimg As melredor.Common.C_Document_Image Implements IDocImageImpl.Docimg
            Get
                ' Loads the linked document image on first access before returning it.
                Me.loadDocimg(False, False)
                Return MyBase.Docimg
            End Get
            Set(value As melredor.Common.C_Document_Image)
                setDocimg(value)
            End Set
        End Property

        ''' <summary>
        ''' Passes straight through to the base column so the interface can expose it.
        ''' </summary>
        Public Overloads Property docimgno As Integer? Implements IDocImageImpl.docimgno
            Get
                Return MyBase.docimgno
            End Get
            Set(value As Integer?)
                MyBase.docimgno = value
            End Set
        End Property
    End Class


End Namespace
