// Stand-in for DigitalPersona's U.are.U SDK (DPUruNet.dll), outside code for a fingerprint device that can't be had
// here. It behaves as the SDK does on a machine without the U.are.U driver: every call into the device layer
// throws DllNotFoundException, so DigitalPersonaFingerprintReader.Installed() is False and auto-detect skips it.
using System;
using System.Collections.Generic;

namespace DPUruNet
{
    internal static class Driver
    {
        internal static Exception Missing() { return new DllNotFoundException("dpfpdd"); }
    }

    public class Constants
    {
        public enum ResultCode { DP_SUCCESS = 0 }
        public enum CapturePriority { DP_PRIORITY_COOPERATIVE = 2, DP_PRIORITY_EXCLUSIVE = 4 }
        public enum ReaderStatuses { DP_STATUS_READY = 0, DP_STATUS_BUSY = 1, DP_STATUS_NEED_CALIBRATION = 2, DP_STATUS_FAILURE = 3 }
        public enum CaptureProcessing { DP_IMG_PROC_DEFAULT = 0 }
        public enum CaptureQuality { DP_QUALITY_GOOD = 0 }
        public class Formats
        {
            public enum Fid { ANSI = 0x001B0401, ISO = 0x01010007 }
            public enum Fmd { ANSI = 0x001B0001, ISO = 0x01010001 }
        }
    }

    public class Fid { }

    public class Fmd
    {
        public static string SerializeXml(Fmd fmd) { throw Driver.Missing(); }
        public static Fmd DeserializeXml(string xml) { throw Driver.Missing(); }
    }

    public class DataResult<T>
    {
        public Constants.ResultCode ResultCode { get; set; }
        public T Data { get; set; }
    }

    public class CaptureResult : DataResult<Fid>
    {
        public Constants.CaptureQuality Quality { get; set; }
    }

    public class IdentifyResult
    {
        public Constants.ResultCode ResultCode { get; set; }
        public int[][] Indexes { get; set; }
    }

    public class ReaderStatus
    {
        public Constants.ReaderStatuses Status { get; set; }
    }

    public class Capabilities
    {
        public int[] Resolutions { get; set; } = new int[0];
    }

    public class Reader : IDisposable
    {
        public delegate void CaptureCallback(CaptureResult result);
        public event CaptureCallback On_Captured;
        public ReaderStatus Status { get; } = new ReaderStatus();
        public Capabilities Capabilities { get; } = new Capabilities();
        public Constants.ResultCode Open(Constants.CapturePriority priority) { throw Driver.Missing(); }
        public Constants.ResultCode GetStatus() { throw Driver.Missing(); }
        public Constants.ResultCode Calibrate() { throw Driver.Missing(); }
        public Constants.ResultCode CaptureAsync(Constants.Formats.Fid format, Constants.CaptureProcessing processing, int resolution) { throw Driver.Missing(); }
        public void CancelCapture() { }
        public void Dispose() { On_Captured = null; }
    }

    public class ReaderCollection : List<Reader>
    {
        public static ReaderCollection GetReaders() { throw Driver.Missing(); }
    }

    public static class FeatureExtraction
    {
        public static DataResult<Fmd> CreateFmdFromFid(Fid fid, Constants.Formats.Fmd format) { throw Driver.Missing(); }
    }

    public static class Enrollment
    {
        public static DataResult<Fmd> CreateEnrollmentFmd(Constants.Formats.Fmd format, IEnumerable<Fmd> prints) { throw Driver.Missing(); }
    }

    public static class Comparison
    {
        public static IdentifyResult Identify(Fmd probe, int probeView, IEnumerable<Fmd> candidates, int thresholdScore, int candidateCount) { throw Driver.Missing(); }
    }
}
