' Backs up and restores Firebird databases through the Firebird services API, using 7-Zip to pack
' and unpack archives. BackupComplete drives a backup: Backup calls _BackupDatabase, which may
' first copy the database file via CopyDatabase and strip its document images, then runs
' RollingBackupMaintenance. The result is optionally compressed and the raw .bkp deleted.
' CopyBackup places a result in the backup location under a fixed _Latest name plus a dated copy.
' Restore saves the current file, unpacks the archive, forces other connections off and restores
' over the database, reporting through BackupProgressEvent.
Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Services
Imports SevenZip
Imports System.IO
Imports AppCore
Imports BackendServiceClient
Imports melredor

Public Class BackupRestore

	''' <summary>
	''' Percentages passed in this class run from 0 to 100, with 98 and 99 marking the copy and
	''' maintenance steps.
	''' </summary>
	Event BackupProgressEvent(msg As String, perc As Integer)

	''' <summary>
	''' Set by _BackupDatabase and read by the compression progress handlers, so CompressBackup
	''' reports the last database this instance backed up.
	''' </summary>
	Private _currentDatabaseInBackup As String
	Private _settings As BackendSettings

	Sub New(beset As BackendSettings)
		_settings = beset
	End Sub

	''' <summary>
	''' Clears the backup-lock bit (4) of the byte at offset &amp;H2B of the copied file (5 to 1 under
	''' Firebird 2.5, 4 to 0 under Firebird 3) and leaves other values alone. Returns False only on
	''' IOException; other exceptions reach the caller.
	''' </summary>
	Private Function UnlockCopiedDatabase(databaseFile As String) As Boolean
		Try
			Using sr As FileStream = File.Open(databaseFile, FileMode.Open)
				sr.Position = &H2B
				Dim bt As Integer = sr.ReadByte()
				If (bt And 4) <> 0 Then
					' ReadByte advanced the position by one, so step back to overwrite the same
					' byte.
					sr.Position -= 1
					sr.WriteByte(CByte(bt And Not 4))
				End If
			End Using
			Return True
		Catch e As IOException
			Return False
		End Try
	End Function

	Public Sub CopyDatabase(database As ServerDatabase, targetfn As String, Optional IsDatabaseReadOnly As Boolean = False)
		Dim tmpdc As New melredor.MelreDorContext(Nothing, _settings.connectionStringBuilderForDatabase(database).ToString)
		Try
		Try
			' Ends any backup mode left over so the following begin starts from a known state;
			' every failure here is ignored.
			tmpdc.runSQL("alter database end backup")
		Catch e As Exception
			'do nothing, maybe already started backup
		End Try
		Try
			' Begin backup freezes the main file and sends new writes to a delta file, which keeps
			' the File.Copy below consistent. A read-only database refuses it, and the flag then
			' skips the end backup in the Finally.
			tmpdc.runSQL("alter database begin backup")
		Catch e As FbException
			If e.Message.Contains("attempted update on read-only database") Then
				IsDatabaseReadOnly = True
			Else
				Throw
			End If
		End Try
		Try
			File.Copy(database.DatabasePath, targetfn, True)
			' The copy carries the backup-mode flag of the frozen original; clearing it lets the
			' copy open as a normal database.
			UnlockCopiedDatabase(targetfn)
		Finally
			If Not IsDatabaseReadOnly Then tmpdc.runSQL("alter database end backup")
		End Try
		Finally
			tmpdc.Shutdown()
		End Try
	End Sub

	Private Function _BackupDatabase(brq As BackupOneRequest) As String
		' DatabasePath is repointed below on dbc, the object returned by Copy().
		Dim dbc = brq.Database.Copy()
		_currentDatabaseInBackup = dbc.DatabaseName
		Dim bkpfn = brq.getBackupFilePath()
		Dim backupdbpath As String = Path.Combine(Path.GetTempPath, String.Format("dbnoimg-{0}.fdb", AppCore.Utils.UUID))
		Dim databaseIsReadOnly As Boolean
		Dim cs As String

		If Not brq.BackupLocation.WithImages Then
			If IO.File.Exists(backupdbpath) Then
				Try
					IO.File.Delete(backupdbpath)
				Catch ex As Exception

				End Try
			End If
			Dim dc = New MelreDorContext(Nothing, _settings.connectionStringBuilderForDatabase(dbc).ToString)
			' A null result counts as writable. A read-only source is copied without backup mode
			' and its images cannot be deleted, so its copy keeps them.
			Dim readOnlyFlag = dc.getSQLvalue(Of Integer)("select MON$READ_ONLY from MON$DATABASE", Nothing)
			databaseIsReadOnly = readOnlyFlag.GetValueOrDefault(0) = 1
			dc.Shutdown()
			CopyDatabase(dbc, backupdbpath, databaseIsReadOnly)
			dbc.DatabasePath = backupdbpath
			If Not databaseIsReadOnly Then
				Dim tmpdc = New MelreDorContext(Nothing, _settings.connectionStringBuilderForDatabase(dbc).ToString)
				' Empties the image table in the temporary copy only, because dbc now points at
				' it.
				tmpdc.runSQL("DELETE FROM C_DOCUMENT_IMAGE")
				tmpdc.Shutdown()
			End If
			cs = _settings.connectionStringBuilderForDatabase(dbc).ToString
		Else
			cs = _settings.connectionStringBuilderForDatabase(dbc).ToString
		End If


		Dim backup As FbBackup = New FbBackup(Nothing)
		backup.BackupFiles.Add(New FbBackupFile(bkpfn))
		backup.ConnectionString = cs
		' IgnoreLimbo skips limbo transactions instead of failing, and Expand writes an
		' uncompressed backup that CompressBackup can pack.
		backup.Options = FbBackupFlags.IgnoreLimbo Or FbBackupFlags.Expand
		backup.Verbose = True

		AddHandler backup.ServiceOutput, Sub(sender As Object, e As ServiceOutputEventArgs)

										 End Sub
		RaiseEvent BackupProgressEvent(String.Format("{0}: Creating Database Backup...", dbc.DatabaseName), 0)
		' Execute blocks until the service finishes, after which the temporary image-free copy is
		' removed.
		backup.Execute()
		If IO.File.Exists(backupdbpath) Then
			Try
				IO.File.Delete(backupdbpath)
			Catch ex As Exception

			End Try
		End If

		Return bkpfn
	End Function

	Public Function CompressBackup(bkpfn As String, database As ServerDatabase) As String
		'zip directly with 7zip
		RaiseEvent BackupProgressEvent(String.Format("{0}: Compressing...", database.DatabaseName), 0)

		Dim bkpfncompressed As String = String.Concat(bkpfn, ".7z")
		bkpfncompressed = bkpfncompressed.Replace("/", Path.DirectorySeparatorChar)
		bkpfn = bkpfn.Replace("/", Path.DirectorySeparatorChar)

		' Earlier archives were left read-only at the end of this method, so the attribute is
		' cleared before overwriting.
		If File.Exists(bkpfncompressed) Then File.SetAttributes(bkpfncompressed, FileAttributes.Normal)

		Dim zipengine = IO.Path.Combine(My.Application.Info.DirectoryPath, "7za.dll")
		' If the DLL is missing, BackupComplete never reaches its delete and the raw backup stays
		' in place.
		If Not File.Exists(zipengine) Then
			Throw New Exception("7Zip DLL not found " & zipengine)
		End If
		SevenZipBase.SetLibraryPath(zipengine)
		Dim compr As SevenZipCompressor = New SevenZipCompressor()
		compr.CompressionLevel = CompressionLevel.Fast
		compr.CompressionMethod = CompressionMethod.Lzma
		compr.FastCompression = False
		Dim iscompressdone As Boolean = False
		AddHandler compr.Compressing, AddressOf CompressEventHandler
		AddHandler compr.FileCompressionStarted, AddressOf FileCompressStartEventHandler
		AddHandler compr.FileCompressionFinished, Sub(sender As Object, e As EventArgs)
													  iscompressdone = True
													  RaiseEvent BackupProgressEvent(String.Format("{0}: Compression Completed", database.DatabaseName), 100)
												  End Sub
		Dim fl = New List(Of String)
		fl.Add(bkpfn)
		compr.CompressFiles(bkpfncompressed, fl.ToArray)
		' Spins, yielding the thread, until the FileCompressionFinished handler above sets the
		' flag.
		While Not iscompressdone
			Threading.Thread.Sleep(0)
		End While
		' CopyBackup and RollingBackupMaintenance clear this attribute before overwriting or
		' deleting such files.
		File.SetAttributes(bkpfncompressed, FileAttributes.ReadOnly)
		'return the compressed one
		Return bkpfncompressed


	End Function

	Public Sub DeleteUneededBackupVersion(bkpfn As String)
		File.Delete(bkpfn)
	End Sub

	Private Sub CompressEventHandler(sender As Object, e As ProgressEventArgs)
		' The percentage goes in index 0 and the database name in index 1.
		RaiseEvent BackupProgressEvent(String.Format("{1}: Compressing...{0}%", (CType(e, PercentDoneEventArgs)).PercentDone, _currentDatabaseInBackup), (CType(e, PercentDoneEventArgs)).PercentDone)
	End Sub
	Private Sub FileCompressStartEventHandler(sender As Object, e As FileNameEventArgs)
		RaiseEvent BackupProgressEvent(String.Format("{1}: Compressing...{0}%", (CType(e, PercentDoneEventArgs)).PercentDone, _currentDatabaseInBackup), (CType(e, PercentDoneEventArgs)).PercentDone)
	End Sub


	Public Function BackupComplete(brq As BackupOneRequest) As String
		Dim bkpfn = Backup(brq)
		If brq.BackupLocation.Compress Then
			Dim newbkp = CompressBackup(bkpfn, brq.Database)
			' Only the archive is returned; the uncompressed .bkp is deleted once it exists.
			DeleteUneededBackupVersion(bkpfn)
			bkpfn = newbkp
		End If
		Return bkpfn
	End Function

	Public Function Backup(brq As BackupOneRequest) As String
		Dim dbc = brq.Database
		Dim bkpfn As String = _BackupDatabase(brq)
		RaiseEvent BackupProgressEvent(String.Format("Rolling backup maintenance: {0}", dbc.DatabaseName), 99)
		' Maintenance runs right after each backup, so the new file counts toward backups2keep
		' when it sits in BackupLocation.Path.
		RollingBackupMaintenance(brq)
		RaiseEvent BackupProgressEvent(String.Format("Backup Done for {0}", dbc.DatabaseName), 100)

		Return bkpfn
	End Function

	Public Sub CopyBackup(source As String, brq As BackupOneRequest)

		RaiseEvent BackupProgressEvent(String.Format("Copying to {0}", brq.BackupLocation.Path), 98)

		Dim bkpfn = Path.GetFileName(source)
		' The extension is everything after the first dot, so a source sales_x.bkp.7z gives bkp.7z
		' and, for database sales, sales_Latest.bkp.7z or sales_NI_Latest.bkp.7z.
		Dim bkpext = bkpfn.Substring(bkpfn.IndexOf(".") + 1)
		Dim latestbkpfn As String
		If brq.BackupLocation.WithImages Then
			latestbkpfn = String.Format("{0}_Latest.{1}", brq.Database.DatabaseName, bkpext)
		Else
			latestbkpfn = String.Format("{0}_NI_Latest.{1}", brq.Database.DatabaseName, bkpext)
		End If
		Dim currentCopy = Path.Combine(brq.BackupLocation.Path, latestbkpfn)
		If File.Exists(currentCopy) Then File.SetAttributes(currentCopy, FileAttributes.Normal)
		File.Copy(source, currentCopy, True)
		' With NewestOnly only the _Latest file is refreshed; otherwise a copy under the source's
		' own name is kept as history and old ones pruned.
		If Not brq.BackupLocation.NewestOnly Then
			Dim storicocopy = Path.Combine(brq.BackupLocation.Path, bkpfn)
			If File.Exists(storicocopy) Then File.SetAttributes(storicocopy, FileAttributes.Normal)
			File.Copy(currentCopy, storicocopy, True)

			RaiseEvent BackupProgressEvent(String.Format("Rolling backup maintenance: {0}", brq.Database.DatabaseName), 99)
			RollingBackupMaintenance(brq)
		End If
	End Sub

	Private Sub RollingBackupMaintenance(brq As BackupOneRequest)
		Dim database = brq.Database
		Dim databasename = database.DatabaseName.ToLowerInvariant.Trim
		' Backups of this database are named after it, those without images after <name>_NI.
		Dim backupnames = {SharedTaskFunctions._database_name_sanitize(databasename), SharedTaskFunctions._database_name_sanitize(databasename & "_NI")}
		Dim oldbackups = New List(Of FileInfo)
		Dim sortedbkplist = New List(Of FileInfo)
		' Only exact lowercase .bkp and .7z extensions count, and paths containing _beforeRestore_
		' or _Latest are skipped.
		For Each file In Directory.GetFiles(brq.BackupLocation.Path)
			If Path.GetExtension(file) = ".7z" Or Path.GetExtension(file) = ".bkp" Then
				If file.Contains("_beforeRestore_") Then Continue For
				If file.Contains("_Latest") Then Continue For
				Dim fn = Path.GetFileName(file).ToLowerInvariant.Trim
				' Both sides pass through _database_name_sanitize; a file belongs here when its
				' name, stripped of date and time, matches the database name or its _NI variant.
				If backupnames.Contains(_databasename_from_backup_filename(fn)) Then
					oldbackups.Add(New FileInfo(file))
				End If
			End If
		Next
		' Newest first; positions from backups2keep onward are deleted, so keeping 3 of five
		' matches removes the two oldest. Failed deletes are ignored.
		sortedbkplist = (From b As FileInfo In oldbackups Order By b.CreationTime Descending Select b).ToList()
		For Each bkp As FileInfo In sortedbkplist
			If sortedbkplist.IndexOf(bkp) >= _settings.Backup.backups2keep Then
				Try
					File.SetAttributes(bkp.FullName, FileAttributes.Normal)
					File.Delete(bkp.FullName)
				Catch ex As Exception

				End Try
			End If
		Next
	End Sub

	Shared Function _databasename_from_backup_filename(fn As String) As String
		fn = Path.GetFileNameWithoutExtension(fn)
		' One underscore drops the last segment; two or more drop the last two; none keeps the
		' name. sales_ni_01jan24_10-30 gives sales_ni. Only the last extension is removed, so in
		' sales_01jan24_10-30.bkp.7z the .bkp goes with the time segment, leaving sales.
		Select Case fn.Split({"_"c}).Length - 1
			Case 1
				fn = fn.Substring(0, fn.LastIndexOf("_"))
			Case Is >= 2
				'remove date
				fn = fn.Substring(0, fn.LastIndexOf("_"))
				'remove time
				fn = fn.Substring(0, fn.LastIndexOf("_"))
		End Select
		fn = SharedTaskFunctions._database_name_sanitize(fn)
		Return fn
	End Function

	Private Sub Progress(msg As String, perc As Integer)
		RaiseEvent BackupProgressEvent(msg, perc)
	End Sub

	Public Sub Restore(fn As String, db As ServerDatabase)
		'test for existence
		Dim DatabaseExists As Boolean = File.Exists(db.DatabasePath)
		If DatabaseExists Then
			Progress("Copying existing database as backup...", 0)
			' The .FDB extension and _beforeRestore_ marker keep RollingBackupMaintenance from
			' pruning this safety copy.
			Dim bkpPreRestoreFilename As String = Path.Combine(_settings.Backup.DefaultBackupPath, String.Concat(db.DatabaseName, "_", DateTime.Now.ToString("ddMMMyy_HH-mm-ss"), "_beforeRestore_", Path.GetFileNameWithoutExtension(fn), ".FDB"))

			CopyDatabase(db, bkpPreRestoreFilename)
		End If
		Dim tmpfnfordelete As String = Nothing
		If Path.GetExtension(fn).ToLowerInvariant = ".7z" Or Path.GetExtension(fn).ToLowerInvariant = ".gz" Then
			Progress("Uncompressing backup...", 0)
			SevenZipBase.SetLibraryPath(Path.Combine(My.Application.Info.DirectoryPath, "7za.dll"))
			Using backupex As New SevenZipExtractor(fn)
				' A gzip stream holds one file, written under the archive name minus .gz; other
				' formats have their first entry extracted into DefaultBackupPath. The Finally
				' below deletes either result.
				If backupex.Format = InArchiveFormat.GZip Then
					tmpfnfordelete = Path.Combine(_settings.Backup.DefaultBackupPath, Path.GetFileName(fn).Replace(".gz", ""))
					Using fb As New FileStream(tmpfnfordelete, FileMode.Create, FileAccess.Write)
						backupex.ExtractFile(0, fb)
					End Using
					fn = tmpfnfordelete
				Else
					Dim filelist As List(Of Integer) = New List(Of Integer)
					filelist.Add(0)
					backupex.ExtractFiles(_settings.Backup.DefaultBackupPath, filelist.ToArray)
					fn = Path.Combine(_settings.Backup.DefaultBackupPath, backupex.ArchiveFileNames(0))
					tmpfnfordelete = fn
				End If
			End Using
		End If

		If DatabaseExists Then
			Progress("Disconnecting...", 0)
			Dim fbserv As New FbConfiguration(Nothing)

			fbserv.ConnectionString = _settings.connectionStringBuilderForDatabase(db).ToString
			' Forced shutdown with zero timeout drops every other attachment; bringing it online
			' lets the restore attach and replace the file.
			fbserv.DatabaseShutdown(FbShutdownMode.Forced, 0)
			fbserv.DatabaseOnline()

		End If


		Progress("Restoring...", 0)
		Dim restore As New FbRestore(Nothing)

		restore.BackupFiles.Add(New FbBackupFile(fn))
		restore.ConnectionString = _settings.connectionStringBuilderForDatabase(db).ToString
		' Replace overwrites an existing file and Create allows a new one, so one call covers
		' both; pages are 8192 bytes.
		restore.Options = FbRestoreFlags.Replace Or FbRestoreFlags.Create

		restore.PageSize = 8192
		Dim iserror As Boolean = False
		Dim errs As List(Of String) = New List(Of String)
		restore.Verbose = True

		' Every output line becomes progress at 0%; lines containing ERROR are collected and
		' thrown as one exception after Execute returns.
		AddHandler restore.ServiceOutput, Sub(sender As Object, e As ServiceOutputEventArgs)
											  Progress(e.Message, 0)
											  If (e.Message.Contains("ERROR")) Then
												  iserror = True
												  errs.Add(e.Message)
											  End If
										  End Sub
		Try
			restore.Execute()
			If iserror Then
				errs.Insert(0, "Restore Errors")
				Throw New Exception(String.Join(vbCrLf, errs.ToArray))
			End If
		Catch ex As FbException
			If (ex.ErrorCode = 336330985) Then
				' The database is in use!
				Throw New Exception("database in use")
			Else
				Throw
			End If
		Finally
			' Cleanup runs on success and failure; a failed delete is ignored so it cannot hide
			' the restore's own exception.
			Try
				If Not tmpfnfordelete Is Nothing Then
					Progress("Cleaning Up...", 0)
					File.Delete(tmpfnfordelete)
				End If
			Catch ex As Exception

			End Try

		End Try
		Progress("Restore Complete", 100)
	End Sub


End Class
