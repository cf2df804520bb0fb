// Stand-in for ZKTeco's ZKFinger SDK wrapper (libzkfpcsharp.dll), outside code for a fingerprint device that can't be
// had here. It behaves as the wrapper does without the native libzkfp driver: every call throws
// DllNotFoundException, so ZKTecoFingerprintReader.Installed() is False and auto-detect skips it.
using System;

namespace libzkfpcsharp
{
    public static class zkfperrdef
    {
        public const int ZKFP_ERR_ALREADY_INIT = 1;
        public const int ZKFP_ERR_OK = 0;
        public const int ZKFP_ERR_INITLIB = -1;
        public const int ZKFP_ERR_NO_DEVICE = -3;
    }

    public class zkfp
    {
        public const int ZKFP_ERR_OK = 0;
    }

    public static class zkfp2
    {
        private static Exception Missing() { return new DllNotFoundException("libzkfp"); }
        public static int Init() { throw Missing(); }
        public static int Terminate() { throw Missing(); }
        public static int GetDeviceCount() { throw Missing(); }
        public static IntPtr OpenDevice(int index) { throw Missing(); }
        public static int CloseDevice(IntPtr handle) { throw Missing(); }
        public static int GetParameters(IntPtr handle, int code, byte[] value, ref int size) { throw Missing(); }
        public static bool ByteArray2Int(byte[] buf, ref int value) { throw Missing(); }
        public static int AcquireFingerprint(IntPtr handle, byte[] image, byte[] template, ref int size) { throw Missing(); }
        public static IntPtr DBInit() { throw Missing(); }
        public static int DBFree(IntPtr db) { throw Missing(); }
        public static int DBClear(IntPtr db) { throw Missing(); }
        public static int DBAdd(IntPtr db, int fid, byte[] template) { throw Missing(); }
        public static int DBMatch(IntPtr db, byte[] t1, byte[] t2) { throw Missing(); }
        public static int DBIdentify(IntPtr db, byte[] template, ref int fid, ref int score) { throw Missing(); }
        public static int DBMerge(IntPtr db, byte[] t1, byte[] t2, byte[] t3, byte[] merged, ref int size) { throw Missing(); }
    }
}
