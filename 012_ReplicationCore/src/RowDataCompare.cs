/*
 * Loads single rows by primary key and reports which columns differ between two loaded rows.
 * GetRetrieve produces the column-to-value map that Compare takes, and Compare returns a
 * CompareResult whose Differing list is empty when the rows match.
 */
using System;
using System.Linq;
using System.Data.Common;
using System.Collections.Generic;


using AppCore;
using BackendClient;
using melredor;
using DataSchema;

using MessagePack;
using MessagePack.Formatters;
using Microsoft.VisualBasic.CompilerServices;
using Version;

namespace ReplicationCore {
    public class RowDataCompare {
        /// <summary>
        /// Returns the row only when the key matches exactly one row; otherwise null, which Compare
        /// reports as MISSING A or MISSING B.
        /// </summary>
        public static Dictionary<string,object> GetRetrieve(MelreDorContext ddxA, string tblname, object pkval) {
            var dds = new ddSync();
            var ddt = dds.GetTableByName(tblname);
            var pknc = ddt._global_primarykeycolumn._colname.ToLowerInvariant();

            var result = ddxA.getSQLvalues("select * from "+tblname+" WHERE "+pknc+" = @pkval",new {pkval});
            if (result.Count==1) {
                return result[0];
            }
            return null;
        }

        /// <summary>
        /// A null side short-circuits with one entry named MISSING A or MISSING B. Otherwise
        /// columns present on only one side are listed with null values, then each shared column is
        /// compared.
        /// </summary>
        public static CompareResult Compare(Dictionary<string,object> A, Dictionary<string,object> B) {
            var rv = new CompareResult();
            if (A == null) {
                rv.Add("MISSING A",null,null);
                return rv;
            }
            if (B == null) {
                rv.Add("MISSING B",null,null);
                return rv;
            }

            var AK = A.Keys;
            var BK = B.Keys;

            var setdifferences = AK.Except(BK).Union(BK.Except(AK));
            if (setdifferences.Any()) {
                foreach (var item in setdifferences) {
                    rv.Add(item,null,null);
                }
            }

            foreach (var key in AK) {
                if (B.ContainsKey(key)) {
                    // Byte arrays are compared by content, and a byte array against anything else
                    // always differs. Other values use Visual Basic object equality with binary
                    // text comparison, so an int 1 and a decimal 1 compare equal.
                    if (A[key] != null && A[key].GetType() == typeof(byte[])) {
                        if (!(B[key] is byte[]) || !(((byte[])A[key]).SequenceEqual(((byte[])B[key])))) {
                            rv.Add(key,A[key],B[key]);
                        }
                    } else if (B[key] is byte[]) {
                        rv.Add(key,A[key],B[key]);
                    } else if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(A[key],B[key],false))!=true) {
                        rv.Add(key,A[key],B[key]);
                    }
                }
            }

            return rv;
        }

        /// <summary>
        /// Success is derived from Differing, so it stays true until the first Add.
        /// </summary>
        public class CompareResult {
            public List<ABValue> Differing { get; set; } = new List<ABValue>();

            public bool Success { get {
                return Differing.Count==0;
            } }
            public void Add(string n, object a, object b) {
                Differing.Add(new ABValue(n,a,b));
            }

            public class ABValue {
                public string Name { get; set; }
                public object AValue { get; set; }
                public object BValue { get; set; }
                public ABValue(string n, object a, object b) {
                    Name = n;
                    AValue = a;
                    BValue = b;
                }
            }
        }
    }
}
