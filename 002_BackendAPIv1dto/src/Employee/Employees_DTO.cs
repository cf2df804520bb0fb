/*
 * Holds one employee as a flat set of settable properties: identity and contact details, bank and
 * tax numbers, pay rates, commission and supervisor figures, login options and credentials, custom
 * slots, and the common server and c_ fields. It has no logic, and nothing here checks one
 * property against another. Value types read their defaults until assigned: 0 for int and decimal,
 * false for bool. Nullable properties read null, so an unset rate or flag cannot be told apart
 * from a real zero or false.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Employees_DTO : DTOBase
    {
        /// <summary>
        /// empno is the record's long key. Sibling records refer to an employee as empno or
        /// employeeno.
        /// </summary>
        public long empno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string? username { get; set; }
        public string? add1 { get; set; }
        public string? add2 { get; set; }
        /// <summary>
        /// aktief is a non-nullable bool, so a new instance reads false until set.
        /// </summary>
        public bool aktief { get; set; }
        public string? bankaccno { get; set; }
        /// <summary>
        /// The bank references are long?, while bankaccno is a string, so leading zeros in the
        /// account number are kept.
        /// </summary>
        public long? bankbranchno { get; set; }
        public long? bankno { get; set; }
        public long? banktypeno { get; set; }
        public DateTime? birthdate { get; set; }
        public long? branchno { get; set; }
        public long? cityno { get; set; }
        /// <summary>
        /// comm_per, commissionl2 and commissionl3 are independent decimals, and no total or cap is
        /// enforced between them.
        /// </summary>
        public decimal comm_per { get; set; }
        public decimal commissionl2 { get; set; }
        public decimal commissionl3 { get; set; }
        public bool contractworker { get; set; }
        public long? countryno { get; set; }
        /// <summary>
        /// datedischarge, datehire and datelastincrease are each nullable, and no order is enforced
        /// among them.
        /// </summary>
        public DateTime? datedischarge { get; set; }
        public DateTime? datehire { get; set; }
        public DateTime? datelastincrease { get; set; }
        /// <summary>
        /// dayspermonth and hrsperday are decimals, so fractional values such as 7.5 hours fit.
        /// </summary>
        public decimal dayspermonth { get; set; }
        public string? deductiontype { get; set; }
        public long? departmentno { get; set; }
        public int diary { get; set; }
        public string? directiveno { get; set; }
        public DateTime? editdate { get; set; }
        public string? empcode { get; set; }
        public string? firstname { get; set; }
        public string? gender { get; set; }
        public string? homephone { get; set; }
        public decimal hourlyrate { get; set; }
        public decimal hrsperday { get; set; }
        public string? idno { get; set; }
        public string? initials { get; set; }
        /// <summary>
        /// irp5certno is an int, while taxno, uifno and idno are strings.
        /// </summary>
        public int irp5certno { get; set; }
        public string? lastname { get; set; }
        public decimal leavedays { get; set; }
        public int maritalno { get; set; }
        public decimal medical { get; set; }
        /// <summary>
        /// medicalfundno and natureno are ints here, while the keys in Emp_Medicalfund_DTO and
        /// Emp_Nature_DTO are long, so copied values must fit the int range.
        /// </summary>
        public int medicalfundno { get; set; }
        public string? mobile { get; set; }
        public int myteam { get; set; }
        public int natureno { get; set; }
        public int nochildren { get; set; }
        public string? nota { get; set; }
        /// <summary>
        /// The over and work groups each carry separate decimal figures for holiday, normal,
        /// Saturday and Sunday.
        /// </summary>
        public decimal overholiday { get; set; }
        public decimal overnormal { get; set; }
        public decimal oversaturday { get; set; }
        public decimal oversunday { get; set; }
        public string? passportno { get; set; }
        public string? passw { get; set; }
        /// <summary>
        /// payfrequencono and paymethodno are long? references, unlike the int medicalfundno above.
        /// </summary>
        public long? payfrequencono { get; set; }
        public long? paymethodno { get; set; }
        public int paytaxno { get; set; }
        public decimal pension { get; set; }
        /// <summary>
        /// photo is a nullable byte array held inline, separate from the docimgno link in
        /// Emp_Image_DTO.
        /// </summary>
        public byte[]? photo { get; set; }
        public string? postalcode { get; set; }
        public string? previousemployer { get; set; }
        public long? provinceno { get; set; }
        public int provpensfund { get; set; }
        public int race { get; set; }
        public int revenueoffice { get; set; }
        public decimal salestarget { get; set; }
        public int sdl { get; set; }
        public long? securitygroupno { get; set; }
        public int serverno { get; set; }
        public long? suburbno { get; set; }
        /// <summary>
        /// supervisorno is a nullable long reference. supervisorl2 and supervisorl3 are separate
        /// decimals.
        /// </summary>
        public long? supervisorno { get; set; }
        public decimal supervisorl2 { get; set; }
        public decimal supervisorl3 { get; set; }
        public string? taxno { get; set; }
        public long? titleno { get; set; }
        public string? uifno { get; set; }
        public bool unionmember { get; set; }
        public int unionname { get; set; }
        public string? unionno { get; set; }
        public long? usereditno { get; set; }
        public decimal workholiday { get; set; }
        public decimal worknormal { get; set; }
        public decimal worksaturday { get; set; }
        public decimal worksunday { get; set; }
        /// <summary>
        /// The is_open_atlogin flags are independent bools that all default to false. Nothing here
        /// stops both a flag and its _only variant from being set together.
        /// </summary>
        public bool is_open_atlogin_invoice { get; set; }
        public bool is_open_atlogin_invoice_only { get; set; }
        public long? customer_conv_aboutno { get; set; }
        public bool is_open_atlogin_dashboard { get; set; }
        public bool is_open_atlogin_touchinv { get; set; }
        public bool is_open_atlogin_touchinv_only { get; set; }
        public string? email { get; set; }
        public long? designationno { get; set; }
        /// <summary>
        /// Three bool, three DateTime?, three int and three string custom slots carry values this
        /// class gives no meaning to.
        /// </summary>
        public bool custom_bool1 { get; set; }
        public bool custom_bool2 { get; set; }
        public bool custom_bool3 { get; set; }
        public DateTime? custom_date1 { get; set; }
        public DateTime? custom_date2 { get; set; }
        public DateTime? custom_date3 { get; set; }
        public int custom_int1 { get; set; }
        public int custom_int2 { get; set; }
        public int custom_int3 { get; set; }
        public string? custom_str1 { get; set; }
        public string? custom_str2 { get; set; }
        public string? custom_str3 { get; set; }
        public long? warehouseno { get; set; }
        /// <summary>
        /// minimumpricelevel is an int that reads 0 when unset.
        /// </summary>
        public int minimumpricelevel { get; set; }
        public bool is_timeclock { get; set; }
        public bool is_fingerprintregistered { get; set; }
        /// <summary>
        /// pay_night figures follow the same holiday, normal, Saturday and Sunday split as the over
        /// and work groups.
        /// </summary>
        public decimal pay_night_holiday { get; set; }
        public decimal pay_night_normal { get; set; }
        public decimal pay_night_saturday { get; set; }
        public decimal pay_night_sunday { get; set; }
        /// <summary>
        /// web_passwordhash, web_authenticatorkey and web_recoverykeys are nullable strings.
        /// web_twofactorenabled is a bool that defaults to false.
        /// </summary>
        public string? web_passwordhash { get; set; }
        public string? web_authenticatorkey { get; set; }
        public string? web_recoverykeys { get; set; }
        public bool web_twofactorenabled { get; set; }
        public bool is_autologout { get; set; }
        /// <summary>
        /// As in the sibling records, the c_ fields are all nullable.
        /// </summary>
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
