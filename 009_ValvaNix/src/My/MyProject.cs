// ValvaNix.My.MyProject: the VB My objects (My.Computer, My.Application) that ValvaNixBackupClient calls,
// taken from the VB runtime as a VB library project (MyType Windows) makes them.
namespace ValvaNix.My
{
    internal static class MyProject
    {
        internal static readonly Microsoft.VisualBasic.Devices.Computer Computer = new Microsoft.VisualBasic.Devices.Computer();
        internal static readonly Microsoft.VisualBasic.ApplicationServices.ApplicationBase Application = new Microsoft.VisualBasic.ApplicationServices.ApplicationBase();
    }
}
