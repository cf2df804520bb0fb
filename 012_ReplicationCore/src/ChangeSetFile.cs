/*
 * Reads and writes a binary changeset stream. The stream starts with a two-byte format version,
 * followed by records that each begin with a length-prefixed MessagePack flag saying whether a
 * table header, a row or the end of file comes next. Every payload is written as a 4-byte Int32
 * length followed by that many bytes, so a reader can step over a record with SkipNext without
 * decoding it. A header is a serialized TableSource. A row is a single blob holding, for each
 * column in TSource.Columns order, a null marker and then the value encoded according to the
 * column's SyncType. Readers read the flag first and then call ReadHeaderMsgpack, ReadRowMsgpack
 * or SkipNext, and a row must be read with the same column list that wrote it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using MessagePack;
using DataSchema;
using FirebirdSql.Data.Types;
using Microsoft.VisualBasic.CompilerServices;


namespace ReplicationCore
{

    class ChangeSetFile
    {



        /// <summary>
        /// The contractless resolver lets TableSource, FbZonedDateTime and FbZonedTime serialize
        /// without MessagePack attributes. Both the writer and reader methods use this one field,
        /// so they encode and decode with the same rules.
        /// </summary>
        public static readonly MessagePackSerializerOptions DefaultOptions = MessagePackSerializerOptions.Standard.WithResolver(MessagePack.Resolvers.ContractlessStandardResolver.Instance);


        /// <summary>
        /// These numbers are what goes on the wire, cast to ushort, so renumbering them would make
        /// existing files read with the wrong meaning.
        /// </summary>
        public enum RowOrMetaOrEndFlagEnum : int
        {
            Meta = 1,
            Row = 0,
            EndFile = 2
        }




        /// <summary>
        /// Written as a raw two-byte little-endian value by BinaryWriter, not as MessagePack.
        /// ReadAndCheckFileFormatVersion rejects any other value.
        /// </summary>
        public static readonly ushort ChangeSetFileVersion = 1;

        /// <summary>
        /// Per-cell null markers, serialized once up front so each row cell only copies bytes.
        /// ReadRowMsgpack treats only a decoded 1 as null.
        /// </summary>
        private static readonly byte[] NullPrefix = MessagePackSerializer.Serialize((ushort)1, DefaultOptions);
        private static readonly byte[] NotNullPrefix = MessagePackSerializer.Serialize((ushort)0, DefaultOptions);

        /// <summary>
        /// No byte order mark, and it throws on invalid byte sequences. Here it only configures the
        /// BinaryWriter and BinaryReader, whose strings this code never writes.
        /// </summary>
        private static readonly UTF8Encoding UTF8EncodingDefault = new UTF8Encoding(false, true);

        /// <summary>
        /// Precomputed flag encodings. Each one is still written length-prefixed, so a flag costs
        /// four length bytes plus its encoded ushort.
        /// </summary>
        private static readonly byte[] BytesRowOrMetaOrEndFlagEnumMeta = MessagePackSerializer.Serialize((ushort)RowOrMetaOrEndFlagEnum.Meta, DefaultOptions);
        private static readonly byte[] BytesRowOrMetaOrEndFlagEnumRow = MessagePackSerializer.Serialize((ushort)RowOrMetaOrEndFlagEnum.Row, DefaultOptions);
        private static readonly byte[] BytesRowOrMetaOrEndFlagEnumEndOfFile = MessagePackSerializer.Serialize((ushort)RowOrMetaOrEndFlagEnum.EndFile, DefaultOptions);







        /// <summary>
        /// leaveOpen is true, so disposing the writer flushes it but leaves the caller's stream
        /// open for the records that follow.
        /// </summary>
        public static void WriteFileFormatVersion(Stream fstream)
        {
            using (var bw = new BinaryWriter(fstream, UTF8EncodingDefault, true))
            {
                bw.Write(ChangeSetFileVersion);
            }
        }


        /// <summary>
        /// Consumes exactly two bytes and throws a plain Exception on any other version. On success
        /// the returned value always equals ChangeSetFileVersion. A stream shorter than two bytes
        /// makes ReadUInt16 throw EndOfStreamException.
        /// </summary>
        public static ushort ReadAndCheckFileFormatVersion(Stream stream)
        {
            using (var br = new BinaryReader(stream, UTF8EncodingDefault, true))
            {

                var version = br.ReadUInt16();

                if (version != ChangeSetFileVersion)
                {
                    throw new Exception("Unknown changeset file format version");
                }

                return version;

            }
        }





        /// <summary>
        /// Reads only the header payload. The caller must already have consumed the Meta flag,
        /// because WriteHeaderMsgpack writes the flag and the payload as two separate blocks.
        /// </summary>
        public static TableSource ReadHeaderMsgpack(BinaryReader br)
        {
            return MessagePackSerializer.Deserialize<TableSource>(ReadLengthPrefixdByteArray(br), DefaultOptions);
        }

        /// <summary>
        /// The flag is itself a length-prefixed block, so this consumes the 4-byte length and then
        /// the encoded ushort, and casts the number to the enum as it stands.
        /// </summary>
        public static RowOrMetaOrEndFlagEnum ReadRowOrMetaOrEndFlag(BinaryReader br)
        {
            return (RowOrMetaOrEndFlagEnum)MessagePackSerializer.Deserialize<ushort>(ReadLengthPrefixdByteArray(br), DefaultOptions);
        }





        /// <summary>
        /// BinaryReader reads the Int32 length as little-endian. If the stream ends early,
        /// ReadBytes returns fewer bytes than asked for instead of throwing. A negative length
        /// makes ReadBytes throw ArgumentOutOfRangeException.
        /// </summary>
        public static byte[] ReadLengthPrefixdByteArray(BinaryReader br)
        {

            var length = br.ReadInt32();
            return br.ReadBytes(length);

        }

        /// <summary>
        /// Mirror of ReadLengthPrefixdByteArray: the Int32 length comes first, then the raw bytes.
        /// For example, a 3-byte array takes 7 bytes on the wire.
        /// </summary>
        public static void WriteLengthPrefixedByteArray(BinaryWriter bw, byte[] bar)
        {
            bw.Write(bar.Length);
            bw.Write(bar);
        }



        /// <summary>
        /// Known flags reuse the precomputed bytes. The default branch serializes any other numeric
        /// value cast to the enum the same way, so readers see one encoding either way.
        /// </summary>
        public static void WriteRowOrMetaFlag(BinaryWriter bw, RowOrMetaOrEndFlagEnum flag)
        {
            switch(flag)
            {
                case RowOrMetaOrEndFlagEnum.Meta:
                    WriteLengthPrefixedByteArray(bw, BytesRowOrMetaOrEndFlagEnumMeta);
                    break;

                case RowOrMetaOrEndFlagEnum.Row:
                    WriteLengthPrefixedByteArray(bw, BytesRowOrMetaOrEndFlagEnumRow);
                    break;

                case RowOrMetaOrEndFlagEnum.EndFile:
                    WriteLengthPrefixedByteArray(bw, BytesRowOrMetaOrEndFlagEnumEndOfFile);
                    break;

                default:
                    var bar = MessagePackSerializer.Serialize((ushort)flag, DefaultOptions);
                    WriteLengthPrefixedByteArray(bw, bar);
                    break;
            }

        }





        /// <summary>
        /// Writes the Meta flag block, then the serialized TableSource as a second length-prefixed
        /// block. Rows written after it are decoded against this column list.
        /// </summary>
        public static void WriteHeaderMsgpack(TableSource TSource, BinaryWriter bw)
        {
            WriteRowOrMetaFlag(bw, RowOrMetaOrEndFlagEnum.Meta);

            var bar = MessagePackSerializer.Serialize(TSource, DefaultOptions);
            WriteLengthPrefixedByteArray(bw, bar);


        }


        /// <summary>
        /// Writes no flag of its own; WriteRowMsgpack puts the Row flag in front. Values match
        /// columns by position, so values needs at least Columns.Count entries, and extra entries
        /// are ignored. Cells are buffered in a MemoryStream so the whole row's length is known
        /// before anything reaches bw.
        /// </summary>
        public static void WriteTableSourceRow(TableSource TSource, BinaryWriter bw, List<object> values)
        {
            var options = DefaultOptions;


            using (var ms = new MemoryStream())
            {
                var ms0 = ms;

                int tindex = 0;
                foreach (var col in TSource.Columns)
                {

                    var val = values[tindex];
                    // Only a real null reference takes the null marker. Any other value gets the
                    // not-null marker and is converted by the column's type.
                    if (val == null)
                    {
                        ms0.Write(NullPrefix, 0, NullPrefix.Length);
                    }
                    else
                    {

                        ms0.Write(NotNullPrefix, 0, NotNullPrefix.Length);

                        // Each case must encode the same .NET type that ReadRowMsgpack decodes for
                        // that SyncType. If a pair drifts apart, the reader misreads the rest of
                        // the blob.
                        switch (col.SyncType)
                        {


                            case ddTypes.dtstring:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToString(val), options);
                                    break;
                                }


                            case ddTypes.dtmemotext:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToString(val), options);
                                    break;
                                }


                            // The VB conversion rules apply here. For example, the string "42"
                            // becomes 42 and the double 2.5 rounds to even and becomes 2, while
                            // out-of-range values throw OverflowException.
                            case ddTypes.dtint32:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToInteger(val), options);
                                    break;
                                }

                            case ddTypes.dtint64:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToLong(val), options);
                                    break;
                                }

                            case ddTypes.dtint16:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToShort(val), options);
                                    break;
                                }

                            case ddTypes.dtboolean:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToBoolean(val), options);
                                    break;
                                }


                            // Currency goes as decimal; double and single go as double, so NaN,
                            // infinities and values beyond decimal's range or precision survive.
                            case ddTypes.dtcurrency:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToDecimal(val), options);
                                    break;
                                }

                            case ddTypes.dtdouble:
                            case ddTypes.dtsingle:
                                {
                                    MessagePackSerializer.Serialize(ms0, Conversions.ToDouble(val), options);
                                    break;
                                }


                            case ddTypes.dtdatetime:
                                {
                                    // SpecifyKind does not shift the clock time; it only relabels
                                    // it as UTC. MessagePack's DateTime encoding stores UTC, so
                                    // without this a Local value would be converted first. For
                                    // example, 10:30 is written as 10:30 UTC and read back as
                                    // 10:30 Unspecified.
                                    MessagePackSerializer.Serialize(ms0, DateTime.SpecifyKind(Conversions.ToDate(val), DateTimeKind.Utc), options);
                                    break;
                                }

                            case ddTypes.dtdatetimetz:
                                {
                                    // A plain DateTime is first turned into an FbZonedDateTime.
                                    // Any other value must already be that type, or the cast
                                    // throws InvalidCastException.
                                    if (val is DateTime)
                                    {
                                        val = FirebirdDatabase.ToFbZonedDateTime((DateTime)val);
                                    }

                                    MessagePackSerializer.Serialize(ms0, (FbZonedDateTime)val, options);
                                    break;
                                }


                            case ddTypes.dttimetz:
                                {
                                    // Same pattern for time zones: a TimeSpan is converted first,
                                    // and anything else must already be an FbZonedTime.
                                    if (val is TimeSpan)
                                    {
                                        val = FirebirdDatabase.ToFbZonedTime((TimeSpan)val);
                                    }

                                    MessagePackSerializer.Serialize(ms0, (FbZonedTime)val, options);
                                    break;
                                }



                            case ddTypes.dtbinary:
                                {
                                    // The value must be an actual byte array. The cast does not
                                    // convert other types.
                                    MessagePackSerializer.Serialize(ms0, (byte[])val, options);
                                    break;
                                }



                            // An unsupported SyncType throws an Exception with no message. Because
                            // cells are buffered, none of this row's bytes reach bw.
                            default:
                                throw new Exception();


                        }

                    }


                    tindex += 1;
                }

                // ToArray copies out the buffered cells, and the length prefix that follows lets
                // SkipNext jump over the whole row.
                var bar = ms.ToArray();

                WriteLengthPrefixedByteArray(bw, bar);

            }



        }


        /// <summary>
        /// Writes the Row flag followed by the row blob. Readers pair this with
        /// ReadRowOrMetaOrEndFlag, then either ReadRowMsgpack or SkipNext.
        /// </summary>
        public static void WriteRowMsgpack(TableSource TSource, BinaryWriter bw, List<object> values)
        {



            WriteRowOrMetaFlag(bw, RowOrMetaOrEndFlagEnum.Row);

            WriteTableSourceRow(TSource, bw, values);


        }


        /// <summary>
        /// Skips one length-prefixed payload whose flag has already been read. Seekable streams
        /// move forward relative to the current position; other streams are read and the bytes
        /// discarded.
        /// </summary>
        public static void SkipNext(BinaryReader br)
        {
            var length = br.ReadInt32();

            var bs = br.BaseStream;
            if(bs.CanSeek)
            {
                bs.Seek(length, SeekOrigin.Current);
            }
            else
            {
                br.ReadBytes(length);
            }




        }


        /// <summary>
        /// Loads the whole row blob into memory, then decodes cells in column order. Each
        /// Deserialize call consumes one MessagePack value from the MemoryStream's current
        /// position. The result has one entry per column, with null for null cells.
        /// </summary>
        public static List<object> ReadRowMsgpack(TableSource TSource, BinaryReader br)
        {
            var options = DefaultOptions;
            var l = new List<object>(TSource.Columns.Count);

            using (var ms = new MemoryStream(ReadLengthPrefixdByteArray(br)))
            {
                var ms0 = ms;


                foreach (var col in TSource.Columns)
                {

                    object v;

                    // Only the marker 1 means null. The writer emits 0 for every present value,
                    // and any other number is treated as not null.
                    if (MessagePackSerializer.Deserialize<ushort>(ms0, options) == 1)
                    {
                        v = null;
                    }
                    else
                    {


                        switch (col.SyncType)
                        {


                            case ddTypes.dtstring:
                                {
                                    v = MessagePackSerializer.Deserialize<string>(ms0, options);
                                    break;
                                }


                            case ddTypes.dtmemotext:
                                {
                                    v = MessagePackSerializer.Deserialize<string>(ms0, options);
                                    break;
                                }


                            case ddTypes.dtint32:
                                {
                                    v = MessagePackSerializer.Deserialize<int>(ms0, options);
                                    break;
                                }

                            case ddTypes.dtint64:
                                {
                                    v = MessagePackSerializer.Deserialize<long>(ms0, options);
                                    break;
                                }

                            case ddTypes.dtint16:
                                {
                                    v = MessagePackSerializer.Deserialize<short>(ms0, options);
                                    break;
                                }

                            case ddTypes.dtboolean:
                                {
                                    v = MessagePackSerializer.Deserialize<bool>(ms0, options);
                                    break;
                                }


                            case ddTypes.dtcurrency:
                                {
                                    v = MessagePackSerializer.Deserialize<decimal>(ms0, options);
                                    break;
                                }

                            case ddTypes.dtdouble:
                            case ddTypes.dtsingle:
                                {
                                    // Double and single both travel as double, so the value comes
                                    // back as a double for either column type.
                                    v = MessagePackSerializer.Deserialize<double>(ms0, options);
                                    break;
                                }


                            case ddTypes.dtdatetime:
                                {
                                    // MessagePack returns the timestamp as UTC, so the kind is
                                    // reset to Unspecified. This gives back the same wall-clock
                                    // value the writer relabelled.
                                    v = DateTime.SpecifyKind(MessagePackSerializer.Deserialize<DateTime>(ms0, options), DateTimeKind.Unspecified);
                                    break;
                                }

                            case ddTypes.dtdatetimetz:
                                {
                                    // Comes back as an FbZonedDateTime even when the writer was
                                    // given a plain DateTime and converted it.
                                    v = MessagePackSerializer.Deserialize<FbZonedDateTime>(ms0, options);
                                    break;
                                }


                            case ddTypes.dttimetz:
                                {
                                    v = MessagePackSerializer.Deserialize<FbZonedTime>(ms0, options);
                                    break;
                                }



                            case ddTypes.dtbinary:
                                {
                                    v = MessagePackSerializer.Deserialize<byte[]>(ms0, options);
                                    break;
                                }



                            default:
                                throw new Exception();


                        }





                    }



                    // Appending in the same order as TSource.Columns keeps each value at its
                    // column's index.
                    l.Add(v);
                }






            }


            // Any bytes left in the blob after the last column are ignored.
            return l;

        }






    }
}
