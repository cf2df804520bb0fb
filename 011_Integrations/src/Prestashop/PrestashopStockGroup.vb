' Exports stock groups to PrestaShop as categories and later deletes remote categories that no
' longer match a group. Run gathers the groups used by exported items plus all their ancestors,
' orders them by depth and sends each one through AddUpdateXML. It reads Mapping for each parent's
' remote id, so Mapping is both the output of earlier iterations and the input of later ones, and
' Setup must have loaded it first. Cleanup either compares the shop's full category list with
' Mapping or uses the links Mapping recorded as deleted, and it skips the configured home and root
' categories.
Imports System.Collections.Concurrent
Imports melredor
Imports melredor.App
Imports melredor.MelreDor
Imports melredor.BizClass
Imports melredor.Common
Imports System.Xml.Linq
Imports melredor.Stock
Imports melredor.Sales
Imports melredor.Accounts.old

Namespace Prestashop
    Public Class PrestashopStockGroup
        Inherits WSItemBase

        ''' <summary>
        ''' Keys are group numbers; values are remote category ids.
        ''' </summary>
        Public Mapping As New Core_Prestashop_LinkMapper(Of Stgroups)("STGROUPS", "categories", ImporterMain.siteno)

        Private Class PrestashopCat
            Public ID, ParentID As Integer
            Public Name, Path As String
            Public Parent As PrestashopCat

            ''' <summary>
            ''' Builds a path such as Root&gt;Tools&gt;Saws by recursing up Parent until it reaches
            ''' a node with ParentID 0. Parent must be set on every node whose ParentID is not zero.
            ''' </summary>
            Public Shared Function _display(ByVal l As PrestashopCat) As String
                If l.ParentID = 0 Then Return l.Name
                Return _display(l.Parent) + ">" + l.Name
            End Function
        End Class

        Public Sub New(ByVal main As Prestashop)
            MyBase.New(main)
            Title = "Stock Groups"
        End Sub

        Public Overrides Sub Setup(ByVal ddx As MelreDorContext)
            Mapping.retrieve(ddx)
        End Sub


        ''' <summary>
        ''' Exports the stock groups of the exported items, with their parent groups, as categories under
        ''' the shop's home category; parents go first so each child can name its parent's category.
        ''' </summary>
        Public Overrides Sub Run(ByVal ddx As MelreDorContext)
            Dim PSConfig = ImporterMain.Resolve(Of PrestashopConfig).Mapping
            ' Falls back to category id 2 when the shop config has no home category entry.
            Dim home As String = If(PSConfig.ContainsKey("PS_HOME_CATEGORY"), PSConfig("PS_HOME_CATEGORY"), "2")
            Dim groups As New Dictionary(Of Integer, Stgroups)
            For Each no In ddx.getSQLScalarValuesInteger("select distinct groupno from stmaster where groupno is not null and " & ImporterMain.SQLItemsWhere, Nothing)
                Dim g = ddx.Load(Of Stgroups)(no)
                ' Climbs from each used group through its ancestors and stops at a group already
                ' collected, so shared ancestors are loaded only once.
                Do While g IsNot Nothing AndAlso Not groups.ContainsKey(g.groupno)
                    groups(g.groupno) = g
                    g = If(g.parentno.HasValue, ddx.Load(Of Stgroups)(g.parentno.Value), Nothing)
                Loop
            Next
            ' Counts the ancestors present in groups. For example, group 5 under 3 under top-level
            ' 1 gives 2, group 3 gives 1, and group 1 gives 0. The cap of 100 bounds the walk if
            ' parent links form a cycle.
            Dim depth = Function(g As Stgroups) As Integer
                            Dim d = 0
                            Do While g.parentno.HasValue AndAlso groups.ContainsKey(g.parentno.Value) AndAlso d < 100
                                g = groups(g.parentno.Value)
                                d += 1
                            Loop
                            Return d
                        End Function

            RemoveNotExistOnWeb(Mapping, ddx, "category", "categories")
            Dim n = 0
            For Each g In groups.Values.OrderBy(depth).ToList
                n += 1
                RaiseItemProgress(groups.Count, n, g.description)
                ' A group with no parent, or whose parent has no remote id, goes under the home
                ' category.
                Dim parentid As String = If(g.parentno.HasValue AndAlso Mapping.ContainsKey(g.parentno.Value), Mapping(g.parentno.Value), home)
                Dim doc As XDocument = <?xml version="1.0" encoding="UTF-8"?>
                                       <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                                           <category>
                                               <id_parent><%= parentid %></id_parent>
                                               <active>1</active>
                                               <name><language id="1"><%= string2CatalogName(g.description, 128) %></language></name>
                                               <link_rewrite><language id="1"><%= string2url(g.description) %></language></link_rewrite>
                                           </category>
                                       </prestashop>
                AddUpdateXML(Mapping, ddx, If(Mapping.ContainsKey(g.groupno), Mapping(g.groupno), Nothing), g.groupno, doc, "category", "categories")
                ' Cancellation is checked after each send, so a cancelled run leaves the earlier
                ' categories exported.
                If ImporterMain.cts.IsCancellationRequested Then Return
            Next
        End Sub

        Public Overrides Sub Cleanup(ByVal ddx As MelreDorContext)
            Dim delIDs As New HashSet(Of String)
            Dim PSConfig = ImporterMain.Resolve(Of PrestashopConfig).Mapping

            ' In server-side mode, every remote category that Mapping does not reference is
            ' deleted, including categories created outside this exporter. Otherwise only the
            ' links that Mapping marked as deleted are removed.
            If ImporterMain.VerifyServerSide Then
                RaiseItemProgress(100, 0, "Deleting unused...Getting list")
                Dim xd = ImporterMain.WebGet(ImporterMain.buildAPIUrl("/categories?display=[id]"), 0, 5)
                For Each xl In xd.Descendants("category")
                    Dim xid As String = xl.Element("id").Value
                    If Not Mapping.ContainsValue(xid) And xid <> PSConfig("PS_HOME_CATEGORY") And xid <> PSConfig("PS_ROOT_CATEGORY") Then
                        delIDs.Add(xid)
                    End If
                Next
            Else
                For Each l In Mapping.LinksDeleted
                    Dim xid As String = l.prestashop_id
                    If xid = PSConfig("PS_HOME_CATEGORY") Or xid = PSConfig("PS_ROOT_CATEGORY") Then
                    Else
                        delIDs.Add(xid)
                    End If
                Next
            End If

            For Each cid In delIDs
                RaiseItemProgress(100, 0, String.Format("Deleting unused...Deleting remote {0}", cid))
                Try
                    ImporterMain.WebDelete(ImporterMain.buildAPIUrl("/categories/{0}", cid))
                Catch rx As RestWebException
                    ' A 404 means the category is already gone, so it is ignored. Other failures
                    ' are queued as notices, and the loop goes on with the next id.
                    If rx.statuscode = Net.HttpStatusCode.NotFound Then
                    Else
                        ImporterMain.Notices.Enqueue(String.Format("Could not delete categories psID:{0} - {1}", cid, rx.FullMessage))
                    End If
                End Try
            Next
            ' The deleted links are cleared only when they were the source of the list, so the
            ' same ids are not sent again from it.
            If Not ImporterMain.VerifyServerSide Then
                Mapping.LinksDeleted.Clear()
            End If
        End Sub

    End Class
End Namespace
