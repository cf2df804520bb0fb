/*
 * Writes a repair-set file as a series of length-prefixed MessagePack pages: a header, the
 * request, then for each table a TableSource page followed by its Row pages, and finally the
 * primary-key indexes. As rows are written it records the stream offset of each table and row,
 * keyed by primary key, so a reader can seek straight to one record. The header is first written
 * with a zero index offset and rewritten in place by WriteEndOfFile, so calls must go:
 * constructor, WriteRequest, WriteTable/WriteRow groups, WriteEndOfFile, then Dispose.
 */
using MessagePack;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;


namespace ReplicationCore
{
    public class RepairSetFileFormatV1Writer : IDisposable
    {

        private FileStream fstream;
        private BinaryWriter bw;
        /// <summary>
        /// State of the table now being written; WriteTable sets it and WriteRow adds each row to
        /// the index chosen here.
        /// </summary>
        TableSource active_table;
        RepairSetFileFormatV1.TableIndexLong active_index_long;
        RepairSetFileFormatV1.TableIndexString active_index_string;
        int primarykey_rowvalueindex;

        /// <summary>
        /// Collected over the whole file and serialized only in WriteEndOfFile.
        /// </summary>
        List<RepairSetFileFormatV1.TableIndexLong> LongIndexes = new List<RepairSetFileFormatV1.TableIndexLong>();
        List<RepairSetFileFormatV1.TableIndexString> StringIndexes = new List<RepairSetFileFormatV1.TableIndexString>();


        public RepairSetFileFormatV1Writer(string ToFile)
        {
            fstream = new FileStream(ToFile, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read, 1024 * 128);
            // The encoding writes no BOM and throws on invalid characters; leaveOpen is true, so
            // Dispose must close fstream itself.
            bw = new BinaryWriter(fstream, new System.Text.UTF8Encoding(false, true), true);
            // Placeholder offset 0; every header field has the same encoded length both times, so
            // WriteEndOfFile can overwrite it at position 0 without shifting later pages.
            WriteHeader(0);
        }
        void WriteHeader(long idxstart)
        {
            bw.Write(RepairSetFileFormat.MagicByteStart);
            bw.Write(RepairSetFileFormatV1.FormatVersion);

            WritePageType(RepairSetFileFormatV1.PageTypeEnum.IndexStart);
            bw.Write(idxstart);
        }

        public void WritePageType(RepairSetFileFormatV1.PageTypeEnum flag)
        {
            // Page type is a MessagePack ushort inside its own length prefix, matching the
            // reader's ReadPageType.
            byte[] ba = MessagePackSerializer.Serialize(Convert.ToUInt16(flag), ChangeSetFile.DefaultOptions);
            ChangeSetFile.WriteLengthPrefixedByteArray(bw, ba);
        }
        public void WriteRequest(RepairSetRequest request)
        {
            Write(RepairSetFileFormatV1.PageTypeEnum.RepairSetRequest, request);
        }
        void Write<T>(RepairSetFileFormatV1.PageTypeEnum pageType, T ob)
        {
            WritePageType(pageType);
            byte[] ba = MessagePackSerializer.Serialize(ob, ChangeSetFile.DefaultOptions);
            ChangeSetFile.WriteLengthPrefixedByteArray(bw, ba);
        }
        public void WriteTable(TableSource ts)
        {
            // Taken before the TableSource page so a reader seeking here finds the page type
            // first.
            long tblstart = fstream.Position;
            Write(RepairSetFileFormatV1.PageTypeEnum.TableSource, ts);
            active_table = ts;
            active_index_long = null;
            active_index_string = null;
            var pkcol = ts.ColumnByName(ts.MasterTablePK.ToLowerInvariant());
            primarykey_rowvalueindex = pkcol.ValueIndex;
            // Int64 keys get a long index; any other key type gets a string index, and WriteRow
            // then casts the key to string.
            if (pkcol.SyncType == DataSchema.ddTypes.ddInt64)
            {
                //Create Index
                var x = new RepairSetFileFormatV1.TableIndexLong();
                x.TableName = ts.MasterTable;
                x.TableStart = tblstart;
                LongIndexes.Add(x);
                active_index_long = x;
            }
            else
            {
                var x = new RepairSetFileFormatV1.TableIndexString();
                x.TableName = ts.MasterTable;
                x.TableStart = tblstart;
                StringIndexes.Add(x);
                active_index_string = x;
            }

        }
        public void WriteRow(List<Object> row)
        {
            // Offset of the Row page marker, not the row data, because the reader checks the page
            // type before reading the row.
            long rowstart = fstream.Position;
            WritePageType(RepairSetFileFormatV1.PageTypeEnum.Row);
            ChangeSetFile.WriteTableSourceRow(active_table, bw, row);
            if (active_index_long != null)
            {
                // The unboxing cast needs a boxed long; a boxed int throws InvalidCastException.
                active_index_long.IndexLong.Add((long)row[primarykey_rowvalueindex], rowstart);
            }
            else if (active_index_string != null)
            {
                active_index_string.IndexString.Add((string)row[primarykey_rowvalueindex], rowstart);
            }
        }
        public void WriteEndOfFile()
        {
            long indexstart = fstream.Position;
            Write(RepairSetFileFormatV1.PageTypeEnum.LongIndexes, LongIndexes);
            Write(RepairSetFileFormatV1.PageTypeEnum.StringIndexes, StringIndexes);
            WritePageType(RepairSetFileFormatV1.PageTypeEnum.EndFile);
            // The stream ends up just past the header, so nothing may be written after this call.
            fstream.Seek(0, SeekOrigin.Begin);
            WriteHeader(indexstart);
        }

        #region IDisposable Support
        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {

                if (disposing)
                {
                    bw.Dispose();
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
