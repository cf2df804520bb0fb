' Extends the generated entity classes with application behaviour: event subscriptions per table,
' links between local integer IDs and remote string IDs, and database-backed locks. For links,
' Core_Link_Main.ByNameAndTag finds or saves a link, GetLinkLookup yields a CoreLinkLookup bound
' to one entity type, and that returns Core_Link_Assoc rows. Each assoc reaches its payload
' through CoreLinkPayloadLink. Locks are rows named "module:key" that AcquireLock creates and
' ReleaseLock deletes. A process-wide shared list tracks the locks this process created.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlClient
Imports Newtonsoft.Json.JsonConvert
Imports OfxSharp
Imports System.Net.Mail
Imports AppCore

Namespace App

	Public Class Core_Event_Log
		Inherits DD.App.Core_Event_Log

		Public Overrides Function ToString() As String
			' Gives subscriber id, primary key and action, e.g. "[Core_Event_Log S:3 PK:17 A:x]"
			' for sub_idno 3, pk 17 and table_action "x".
			Return String.Format("[Core_Event_Log S:{0} PK:{1} A:{2}]", sub_idno, pk, table_action)
		End Function


	End Class


	Public Class Core_Event_Subscriber
		Inherits DD.App.Core_Event_Subscriber


	End Class


	''' <summary>
	''' Keeps the subscribers this process registered; PendingCount counts log rows for exactly
	''' these.
	''' </summary>
	Public Class TableEventSubsciberBase
		Public Property subscriptions As New List(Of Core_Event_Subscriber)

		Public Function GetByTableName(table As String) As Core_Event_Subscriber
			' Normalised like Register stores target_table, so " orders" and "ORDERS" find the
			' same subscriber.
			table = table.ToUpperInvariant().Trim()
			For Each sub1 In subscriptions
				If sub1.target_table = table Then Return sub1
			Next
			Return Nothing
		End Function

		''' <summary>
		''' Adds every stored row matching table and tag; only when none exists is one created and
		''' saved. Calling it twice for the same pair adds the rows to the list again.
		''' </summary>
		Public Sub Register(ddx As MelreDorContext, table As String, tag As String)
			table = table.ToUpperInvariant().Trim()


			Dim dq As New MelreDorQuery(Of Core_Event_Subscriber)(ddx)
			dq.AddWhere("TARGET_TABLE", table)
			dq.AddWhere("TAG", tag)
			dq.Run()

			If (dq.List.Count > 0) Then
				subscriptions.AddRange(dq.List)
				Return
			Else
				Dim sub1 As New Core_Event_Subscriber
				sub1.target_table = table
				sub1.tag = tag
				ddx.Save(sub1)
				subscriptions.Add(sub1)
			End If
		End Sub

		Public Function PendingCount(ddx As MelreDorContext) As Integer
			Dim dq As New MelreDorQuery(Of Core_Event_Log)(ddx)
			' Subscriber ids 4 and 9 give the filter "sub_id IN (4,9)".
			dq.AddCustomWhere("sub_id IN (" & String.Join(",", subscriptions.Select(Function(a) a.sub_id)) & ")")
			Return dq.Count
		End Function

	End Class

	Public Class Core_Link_Assoc
		Inherits DD.App.Core_Link_Assoc

		''' <summary>
		''' One-to-one link to the payload, keyed on assocno.
		''' </summary>
		Private WithEvents PayloadLink As CoreLinkPayloadLink

		Sub New()
			Me.PayloadLink = New CoreLinkPayloadLink(Me)
		End Sub

		Public ReadOnly Property Payload As Core_Link_Payload
			Get
				' Each read loads the payload or attaches a new one, so Payload never needs a
				' prior call.
				Me.PayloadLink.LoadOrCreate()
				Return Me.PayloadLink.Other
			End Get
		End Property

		Public ReadOnly Property HasLocalID As Boolean
			Get
				' A local_id of 0 means no local record is linked yet.
				Return Not (Me.local_id = 0)
			End Get
		End Property


		Public ReadOnly Property HasRemoteID As Boolean
			Get
				Return Not String.IsNullOrEmpty(remote_id)
			End Get
		End Property

		Public ReadOnly Property HasRemoteRef As Boolean
			Get
				Return Not String.IsNullOrEmpty(remote_ref)
			End Get
		End Property

		Private _selected As Boolean
		Public Property Selected As Boolean
			Get
				Return _selected
			End Get
			Set(value As Boolean)
				' Notifies only on a real change, so setting the same value twice raises no event.
				If value <> _selected Then
					_selected = value
					PropertyHasChanged("Selected")
				End If
			End Set
		End Property

		''' <summary>
		''' Stamps both times with the current local time; the lookup calls this on every assoc it
		''' creates.
		''' </summary>
		Public Sub Init()
			received_datetime = DateTime.Now
			sent_datetime = DateTime.Now
		End Sub

	End Class

	''' <summary>
	''' Every query here filters on the entity type given to the constructor.
	''' </summary>
	Public Class CoreLinkLookup

		Private _entity As Core_Link_Entitytype

		Public Sub New(ent As Core_Link_Entitytype)
			_entity = ent
		End Sub

		Public Function GetList(ddx As MelreDorContext) As MelreDorBindingList(Of Core_Link_Assoc)
			Dim dq As New MelreDorQuery(Of Core_Link_Assoc)(ddx)
			dq.AddWhere("entitytypeno", _entity.entitytypeno)
			dq.AddOrderBy("assocno asc")
			dq.Run()
			Return dq.List
		End Function

		''' <summary>
		''' A new assoc is returned unsaved but with the context attached, so the caller must save
		''' it.
		''' </summary>
		Public Function GetOrCreateLinkByRemoteID(ddx As MelreDorContext, RemoteID As String) As Core_Link_Assoc
			Dim dq As New MelreDorQuery(Of Core_Link_Assoc)(ddx)
			dq.AddWhere("entitytypeno", _entity.entitytypeno)
			dq.AddWhere("remote_id", RemoteID)
			dq.Run()
			If dq.List.Count = 0 Then
				Dim job As New Core_Link_Assoc
				job.Init()
				job.setEntitytype(_entity)
				job.remote_id = RemoteID
				job._ddx = ddx
				Return job
			Else
				Return dq.List.Item(0)
			End If
		End Function

		Public Function GetLinkByLocalID(ddx As MelreDorContext, local_id As String) As Core_Link_Assoc
			Dim dq As New MelreDorQuery(Of Core_Link_Assoc)(ddx)
			dq.AddWhere("entitytypeno", _entity.entitytypeno)
			dq.AddWhere("local_id", local_id)
			dq.Run()
			If dq.List.Count = 0 Then
				Return Nothing
			Else
				Return dq.List.Item(0)
			End If
		End Function

		Public Function GetOrCreateLinkByLocalID(ddx As MelreDorContext, local_id As String) As Core_Link_Assoc
			Dim ob As Core_Link_Assoc = GetLinkByLocalID(ddx, local_id)

			If ob Is Nothing Then
				ob = New Core_Link_Assoc
				ob.Init()
				ob.setEntitytype(_entity)
				' CInt throws on text that is not a number; "42" becomes 42.
				ob.local_id = CInt(local_id)
				ob._ddx = ddx
			End If

			Return ob
		End Function

	End Class

	Public Class Core_Link_Entitytype
		Inherits DD.App.Core_Link_Entitytype

		Public Shared ReadOnly Property SalesOrder As String
			Get
				Return "SALESORDER"
			End Get
		End Property

		Public Shared ReadOnly Property CARDPURCHASE As String
			Get
				Return "CARDPURCHASE"
			End Get
		End Property

		Public Shared ReadOnly Property Category As String
			Get
				Return "CATEGORY"
			End Get
		End Property

		Public Shared ReadOnly Property StockItem As String
			Get
				Return "STOCKITEM"
			End Get
		End Property

		Public Shared ReadOnly Property StockLocation As String
			Get
				Return "STOCKLOCATION"
			End Get
		End Property

	End Class

	Public Class Core_Link_Main
		Inherits DD.App.Core_Link_Main

		Public Shared ReadOnly Property Tag_Shopify As String
			Get
				Return "SHOPIFY"
			End Get
		End Property

		Public Shared ReadOnly Property Tag_WooCommerce As String
			Get
				Return "WOOCOMMERCE"
			End Get
		End Property

		Public Shared ReadOnly Property Tag_TransactionJunction As String
			Get
				Return "TRANSACTIONJUNCTION"
			End Get
		End Property

		''' <summary>
		''' Both fields match case-insensitively; when no row matches, a new one is saved at once,
		''' so a row is always returned.
		''' </summary>
		Public Shared Function ByNameAndTag(ddx As MelreDorContext, name As String, tag As String) As Core_Link_Main
			Dim Q As New MelreDorQuery(Of Core_Link_Main)(ddx)
			Q.addWhereStringInsensitive("name", name)
			Q.addWhereStringInsensitive("tag", tag)
			Q.Run()

			If (Q.List.Count > 0) Then
				Return Q.List(0)
			Else
				Dim lm As New Core_Link_Main
				lm.name = name
				lm.tag = tag
				ddx.Save(lm)
				Return lm
			End If

		End Function

		Public Shared Function RetrieveTagged(ddx As MelreDorContext, tag As String) As MelreDorBindingList(Of Core_Link_Main)
			Dim Q As New MelreDorQuery(Of Core_Link_Main)(ddx)
			Q.addWhereStringInsensitive("tag", tag)
			Q.Run()

			Return Q.List

		End Function

		''' <summary>
		''' Scoped to this link's linkmainno; a missing entity type is created and saved
		''' immediately.
		''' </summary>
		Public Function GetEntityType(ddx As MelreDorContext, name As String) As Core_Link_Entitytype
			Dim dq As New MelreDorQuery(Of Core_Link_Entitytype)(ddx)
			dq.AddWhere("linkmainno", linkmainno)
			dq.addWhereStringInsensitive("name", name)
			dq.Run()

			If dq.List.Count = 0 Then
				Dim job As New Core_Link_Entitytype
				job.setLinkmain(Me)
				job.name = name
				ddx.Save(job)
				Return job
			Else
				Return dq.List.Item(0)
			End If
		End Function

		Public Function GetLinkLookup(ddx As MelreDorContext, name As String) As CoreLinkLookup
			Dim ent = Me.GetEntityType(ddx, name)
			Return New CoreLinkLookup(ent)
		End Function

	End Class

	Public Class CoreLinkPayloadLink
		Inherits MelreDorOne2One(Of Core_Link_Assoc, Core_Link_Payload)

		Public Sub New(masterob As Core_Link_Assoc)
			MyBase.New("assocno", masterob)
		End Sub

		''' <summary>
		''' Calls Load first; an existing payload gets setAssoc again so it refers to this assoc
		''' instance.
		''' </summary>
		Public Sub LoadOrCreate()
			Me.Load()

			If Me.Other Is Nothing Then
				Dim Jobtest As New Core_Link_Payload
				Jobtest.setAssoc(Me._one)
				Me.SetOther(Jobtest)
			Else
				Me.Other.setAssoc(Me._one)
			End If
		End Sub

	End Class

	Public Class Core_Link_Payload
		Inherits DD.App.Core_Link_Payload
		Implements IDetailObject(Of Core_Link_Assoc)


		Public Sub setParent(ob As Core_Link_Assoc) Implements IDetailObject(Of Core_Link_Assoc).setParent
			setAssoc(ob)
		End Sub
	End Class


	''' <summary>
	''' A lock is a row per lockname. mylocks holds the locks this process created, and LockLock
	''' serialises acquire and release within the process.
	''' </summary>
	Public Class Core_Lock
		Inherits DD.App.Core_Lock

		Public Property IsMine As Boolean = False

		Private Shared mylocks As New List(Of Core_Lock)
		Private Shared LockLock As Object = New Object

		Public Sub New()
			datum_locked = DateTime.Now
		End Sub

		''' <summary>
		''' Says the record is open on this computer if the lock has this machine's number, else
		''' names the employee, computer and lock time.
		''' </summary>
		Public Function UserMsg(modu As String, prikey As Integer) As String

			Dim machineno = _ddx.Application.machineno

			If computerno = machineno Then
				Return $"{modu} #{prikey} already open on this computer"
			Else
				loadComputer()
				Return $"{modu} #{prikey} being used by employee {empcode} on computer {Computer.computername} since {datum_locked}"
			End If

		End Function

		Public Shared Function AcquireFormLock(ddx As MelreDorContext, modu As String, prikey As Integer) As Core_Lock
			Return AcquireLock(ddx, $"{modu}:{prikey}")
		End Function

		''' <summary>
		''' Removes locks of computers that are not logged in and locks older than the 0.5 threshold
		''' in the database's timestamp arithmetic.
		''' </summary>
		Public Shared Sub Maintenance(ddx As MelreDorContext)
			ddx.runSQL("delete from Core_Lock WHERE computerno in (select machineno from C_COMPUTERCLIENTS where IS_LOGGEDIN = 0)")
			ddx.runSQL("delete from Core_Lock WHERE (current_timestamp - datum_locked) > 0.5")
		End Sub

		''' <summary>
		''' Runs inside a save on CORE_LOCK. With no row it creates one, records it in mylocks and
		''' returns it with IsMine True. With exactly one row it returns that row with IsMine False,
		''' even if this process created it. SyncLock is re-entrant, so the recursive retries below
		''' do not block.
		''' </summary>
		Public Shared Function AcquireLock(ddx As MelreDorContext, lockname As String) As Core_Lock
			SyncLock LockLock

				Try
					ddx.BeginSave(True, True, New List(Of String) From {"CORE_LOCK"})

					Dim us = ddx.ActiveUser

					Dim Q As New MelreDorQuery(Of Core_Lock)(ddx)
					Q.AddWhere("lockname", lockname)
					Q.Run()

					If Q.List.Count = 0 Then
						Dim j As New Core_Lock
						j.empno = us.empno
						j.lockname = lockname
						j.IsMine = True
						j.computerno = ddx.Application.machineno
						j.empcode = ddx.ActiveUser.empcode
						ddx.Save(j)
						mylocks.Add(j)

						' Commits before returning, so other computers see the new lock row.
						ddx.EndSave(True)

						Return j
					End If

					If Q.List.Count = 1 Then
						ddx.EndSave(True)
						Dim j = Q.List.Item(0)
						j.IsMine = False
						Return j
					End If

					' Commits before the duplicate case, because ReleaseLock and the retry do
					' their own database work.
					ddx.EndSave(True)

					' there is more than one.. experimenting wth concurrency here
					If Not mylocks.Any(Function(m) m.lockname = lockname) Then
						Dim other = Q.List.Item(0)
						other.IsMine = False
						Return other
					End If
					ReleaseLock(ddx, lockname)
					Return AcquireLock(ddx, lockname)

				Catch ddle As DatabaseDeadlockException
					' Rolls back, waits a random 10 to 99 ms, then retries; it repeats until it
					' succeeds or hits another error.
					ddx.RollbackTransaction()
					Threading.Thread.Sleep(Utils.GetSharedRandom.Next(10, 100))
					' try again...
					Return AcquireLock(ddx, lockname)

				Catch ex As Exception
					Utils.PreserveStackTrace(ex)
					ddx.RollbackTransaction()
					Throw
				End Try
			End SyncLock

		End Function

		''' <summary>
		''' Builds the same "module:key" name as AcquireFormLock, so the two pair up.
		''' </summary>
		Public Shared Sub ReleaseLock(ddx As MelreDorContext, modu As String, prikey As Integer)
			ReleaseLock(ddx, $"{modu}:{prikey}")
		End Sub

		Public Shared Sub DeleteLock(ddx As MelreDorContext, modu As String, prikey As Integer)
			Dim lockname = $"{modu}:{prikey}"
			' Deletes the row by name whatever its owner and leaves mylocks unchanged.
			ddx.runSQL("delete from Core_Lock WHERE lockname = @lockname", New With {lockname})
		End Sub


		Public Shared Sub ReleaseLock(ddx As MelreDorContext, lockname As String)
			SyncLock LockLock
				' ToList copies the list so entries can be removed while looping. Only locks this
				' process recorded are deleted.
				For Each l In mylocks.ToList
					If l.lockname = lockname Then
						ddx.Delete(l)
						mylocks.Remove(l)
					End If
				Next
			End SyncLock
		End Sub

		Public Shared Sub ReleaseAllLocks(ddx As MelreDorContext)
			' Removes every lock row for all users and computers; mylocks is left as it is.
			ddx.runSQL("delete from Core_Lock")
		End Sub

	End Class


	Public Class Core_Prestashop_Link
		Inherits DD.App.Core_Prestashop_Link

		Private _selected As Boolean = False

		Public Property Selected As Boolean
			Get
				Return _selected
			End Get
			Set(value As Boolean)
				' Unlike Core_Link_Assoc.Selected, this notifies on every set, even when the value
				' does not change.
				_selected = value
				PropertyHasChanged("Selected")
			End Set
		End Property

	End Class

End Namespace
