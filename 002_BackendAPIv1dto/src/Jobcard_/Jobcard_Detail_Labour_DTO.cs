/*
 * Holds one labour booking as auto-properties on a DTOBase subclass, with no logic; the three
 * minutes_ fields and hours_authorized are separate decimals whose names mix minutes and hours,
 * and nothing here converts between them.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Jobcard_
{
#nullable enable
    public class Jobcard_Detail_Labour_DTO : DTOBase
    {
        public long joblabourno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Both references are nullable, so a row may carry either, both or neither.
        /// </summary>
        public Int64? jobcardetailno { get; set; }
        public Int64? jobcardno { get; set; }
        public Int64? employeeno { get; set; }
        public decimal minutes_booked { get; set; }
        public decimal minutes_worked { get; set; }
        public decimal minutes_overtime { get; set; }
        public decimal hours_authorized { get; set; }
        public string? nota { get; set; }
        public DateTime? date_begin { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
