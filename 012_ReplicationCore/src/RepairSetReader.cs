/*
 * Opens a repair-set file in the layout RepairSetFileFormatV1Writer produces and fetches single
 * rows by table name and primary key without scanning the file. The constructor validates the
 * header, reads the request that follows it, then jumps to the index offset stored in the header
 * and loads the long and string key-to-offset maps. ReadRecord uses those maps to seek first to a
 * table's schema page and then to the row page, returning the row as a column-name dictionary. All
 * reads share one stream position, so calls must not run concurrently.
 */
using AppCore;
using DataSchema;
using FirebirdSql.Data.FirebirdClient;
using MessagePack;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using static ReplicationCore.ReplicationLoader;

namespace ReplicationCore
{
    public class RepairSetReader : ReplicationETLBase, IDisposable
    {

        string SourceFile;
        FileStream fstream;
        BinaryReader br;
        List<RepairSetFileFormatV1.TableIndexLong> longindexes;
        List<RepairSetFileFormatV1.TableIndexString> stringindexes;
        /// <summary>
        /// Cache of the last table ReadRecord loaded; repeated lookups in the same table skip
        /// re-reading its TableSource page.
        /// </summary>
        TableSource ActiveTableSource;
        /// <summary>
        /// Starts empty so the first ReadRecord call for a named table loads it.
        /// </summary>
        string activetablename = string.Empty;
        RepairSetFileFormatV1.TableIndexLong active_index_long;
        RepairSetFileFormatV1.TableIndexString active_index_string;

        public RepairSetRequest Request;
        public RepairSetReader(DatabaseConnectionInfo dci, string fn) : base(dci)
        {
            SetStatus("RepairSetReader:Init");
            SourceFile = fn;
            fstream = new FileStream(SourceFile, FileMode.Open, FileAccess.Read, FileShare.Read, 1024 * 128);
            br = new BinaryReader(fstream, new UTF8Encoding(false, true), true);

            //Do a header read
            string tag = br.ReadString();
            if (tag != RepairSetFileFormat.MagicByteStart)
                throw new Exception("Unknown File Type " + tag);
            ushort formatversion = br.ReadUInt16();
            if (formatversion != RepairSetFileFormatV1.FormatVersion)
                throw new Exception(string.Format("Unknown File Format Version {0}", formatversion));
            var pageType = ReadPageType();
            if (pageType != RepairSetFileFormatV1.PageTypeEnum.IndexStart)
                throw new Exception(string.Format("Unexpected PageType was:{0} expected:{1}", pageType, RepairSetFileFormatV1.PageTypeEnum.IndexStart));
            // Offset of the index pages, filled in by the writer's WriteEndOfFile.
            long indexstart = br.ReadInt64();


            // Read before the seek below, so the request page must directly follow the header.
            Request = Read<RepairSetRequest>(RepairSetFileFormatV1.PageTypeEnum.RepairSetRequest);


            // Skips all table and row pages; the long indexes must come before the string indexes,
            // as the writer wrote them.
            fstream.Seek(indexstart, SeekOrigin.Begin);
            longindexes = Read<List<RepairSetFileFormatV1.TableIndexLong>>(RepairSetFileFormatV1.PageTypeEnum.LongIndexes);
            stringindexes = Read<List<RepairSetFileFormatV1.TableIndexString>>(RepairSetFileFormatV1.PageTypeEnum.StringIndexes);

            //Get ready to for the files to be read
            SetStatus("RepairSetReader:Ready");



        }
        T Read<T>(RepairSetFileFormatV1.PageTypeEnum pageType)
        {
            // Every page starts with its type, so a seek to a wrong offset shows up here as an
            // exception instead of misread data.
            var pt = ReadPageType();
            if (pt != pageType)
                throw new Exception(string.Format("Unexpected PageType was:{0} expected:{1}", pt, pageType));
            byte[] ba = ChangeSetFile.ReadLengthPrefixdByteArray(br);
            return MessagePackSerializer.Deserialize<T>(ba.AsMemory(), ChangeSetFile.DefaultOptions);
        }
        public RepairSetFileFormatV1.PageTypeEnum ReadPageType()
        {
            byte[] ba = ChangeSetFile.ReadLengthPrefixdByteArray(br);
            return (RepairSetFileFormatV1.PageTypeEnum)MessagePackSerializer.Deserialize<ushort>(ba.AsMemory(), ChangeSetFile.DefaultOptions);
        }

        public Dictionary<string, Object> ReadRecord(string tblname,Object pk)
        {
            // Ordinal comparison: names that differ only in case count as different tables.
            if (!string.Equals(activetablename, tblname, StringComparison.Ordinal))
            {
                activetablename = tblname;
                active_index_long = null;
                active_index_string = null;
                // -1 means not found; long indexes are searched first, so a name present in both
                // lists resolves to its long index.
                long tblstart = -1;
                foreach (var x in longindexes)
                {
                    if (x.TableName == tblname)
                    {
                        active_index_long = x;
                        tblstart = x.TableStart;
                        break;
                    }
                }
                if (active_index_long == null)
                {
                    foreach (var x in stringindexes)
                    {
                        if (x.TableName == tblname)
                        {
                            active_index_string = x;
                            tblstart = x.TableStart;
                            break;
                        }
                    }
                }
                // Unknown table returns null. activetablename is already set, so a repeat call
                // with the same name skips this block, finds both indexes null, and returns null
                // again through reppos.
                if (tblstart == -1)
                    return null;

                fstream.Seek(tblstart, SeekOrigin.Begin);
                ActiveTableSource = Read<TableSource>(RepairSetFileFormatV1.PageTypeEnum.TableSource);
                // Prepared before ReadRowMsgpack and the Columns loop below use it.
                ActiveTableSource.FinPrep();
                // Catches an index whose TableStart points at another table's page.
                if (ActiveTableSource.MasterTable != tblname)
                    throw new Exception("TableSource Name Mismatch");
            }
            //Determine the file Position

            long reppos = -1;
            if (active_index_long != null)
            {
                //It's a long type 
                if (!active_index_long.IndexLong.TryGetValue(Convert.ToInt64(pk), out reppos))
                    reppos = -1;
            }
            else if (active_index_string != null)
            {
                // The string index needs pk to already be a string; the cast throws otherwise.
                if (!active_index_string.IndexString.TryGetValue((string)pk, out reppos))
                    reppos = -1;
            }
            if (reppos == -1)
                return null; //Not in this repairset


            // The stored offset points at the Row page marker, which is checked before the row
            // data is read.
            fstream.Seek(reppos, SeekOrigin.Begin);
            //Read the row,
            var pt = ReadPageType();
            if (pt != RepairSetFileFormatV1.PageTypeEnum.Row)
                throw new Exception(string.Format("Unexpected PageType was:{0} expected:{1}", pt, RepairSetFileFormatV1.PageTypeEnum.Row));
            var row = ChangeSetFile.ReadRowMsgpack(ActiveTableSource, br);
            var rlrow = new RLRow
            {
                tblname = ActiveTableSource.Name,
                rowarray = row.ToArray(),
            };
            if (rlrow.rowarray.Length == 0)
                throw new Exception("No Row Data");

            //For repair, this is the best form of representation
            Dictionary<string, Object> ret = new Dictionary<string, object>(ActiveTableSource.Columns.Count);
            // Each column's ValueIndex selects its value, e.g. a column with ValueIndex 2 gets
            // rowarray[2] under its Name.
            foreach (var x in ActiveTableSource.Columns)
            {
                ret[x.Name] = rlrow.rowarray[x.ValueIndex];

            }
            return ret;


        }



        #region IDisposable Support
        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {

                if (disposing)
                {
                    // br was created with leaveOpen, so the stream is disposed separately.
                    br.Dispose();
                    fstream.Dispose();
                }
                disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

    }
}
