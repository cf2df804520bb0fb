/*
 * Carries one application record as a flat set of get/set auto-properties with no logic,
 * inheriting DTOBase. Unlike the other carriers here, its first property custno is a nullable long
 * rather than a non-nullable key, so an instance can exist with no custno at all. The repeated
 * partner1-3 and trade1-3 groups are flattened into numbered properties instead of collections, so
 * a fourth entry would need new properties.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbcrapplication_DTO : DTOBase
    {
        public long? custno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string auditorsname { get; set; }
        public long? bankno { get; set; }
        public string bankacc { get; set; }
        public long? bankaccounttypeno { get; set; }
        public long? bankbranchno { get; set; }
        public string bankcontactperson { get; set; }
        /// <summary>
        /// bankcredit, bankriskcode and the other int fields default to 0 when unset, so 0 cannot
        /// be told apart from a missing value.
        /// </summary>
        public int bankcredit { get; set; }
        public int bankriskcode { get; set; }
        public long? businessformno { get; set; }
        public long? businesstypeno { get; set; }
        /// <summary>
        /// creditcardno and creditcardccv are strings, so leading zeros survive; the expiry is a
        /// nullable DateTime, and null means none was set.
        /// </summary>
        public string creditcardccv { get; set; }
        public DateTime? creditcardexpirydate { get; set; }
        public string creditcardholder { get; set; }
        public long? creditcardnameno { get; set; }
        public string creditcardno { get; set; }
        public bool creditgranted { get; set; }
        public int creditrequired { get; set; }
        /// <summary>
        /// dateedit and the edit_date/edit_userno pair are separate properties, and nothing here
        /// keeps them in step.
        /// </summary>
        public DateTime? dateedit { get; set; }
        public DateTime? datestarted { get; set; }
        public int dependants { get; set; }
        public string employersaddress { get; set; }
        public int highestqualification { get; set; }
        public string landlordcontactdetails { get; set; }
        public string landlordname { get; set; }
        /// <summary>
        /// married, premisesowned and highestqualification are ints rather than bools or enums, and
        /// the meaning of each value is not defined here.
        /// </summary>
        public int married { get; set; }
        public int monthlysales { get; set; }
        public string nota { get; set; }
        public string partner1add { get; set; }
        public string partner1id { get; set; }
        public string partner1name { get; set; }
        public string partner2add { get; set; }
        public string partner2id { get; set; }
        public string partner2name { get; set; }
        public string partner3add { get; set; }
        public string partner3id { get; set; }
        public string partner3name { get; set; }
        public int premisesowned { get; set; }
        public int qualificationno { get; set; }
        /// <summary>
        /// salary is a decimal, so an amount such as 12345.67 is kept exactly without binary
        /// rounding.
        /// </summary>
        public decimal salary { get; set; }
        public string spouseid { get; set; }
        public string spousename { get; set; }
        public string spouseworkphone { get; set; }
        public bool statements { get; set; }
        public string trade1accountno { get; set; }
        /// <summary>
        /// trade1crlimit is a string while trade1points is an int, so a limit like "5000" has to be
        /// parsed before any arithmetic.
        /// </summary>
        public string trade1crlimit { get; set; }
        public int trade1points { get; set; }
        public string trade1ref { get; set; }
        public string trade1tel { get; set; }
        public string trade2accountno { get; set; }
        public string trade2crlimit { get; set; }
        public int trade2points { get; set; }
        public string trade2ref { get; set; }
        public string trade2tel { get; set; }
        public string trade3accountno { get; set; }
        public string trade3crlimit { get; set; }
        public int trade3points { get; set; }
        public string trade3ref { get; set; }
        public string trade3tel { get; set; }
        public DateTime? edit_date { get; set; }
        public long? edit_userno { get; set; }
        public int yearsatpremises { get; set; }
        public long? employerno { get; set; }
        /// <summary>
        /// employer_salary_paydate is a nullable DateTime and employer_salary_payday a plain int,
        /// so both can be set independently and disagree.
        /// </summary>
        public DateTime? employer_salary_paydate { get; set; }
        public int employer_salary_payday { get; set; }
        public string employer_foreman_name { get; set; }
        public string employer_foreman_telno { get; set; }
        public string employer_department { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
