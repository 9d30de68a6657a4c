using System.Windows.Forms;

namespace Sydelin
{
    /// <summary>
    /// A firmware updater as the form drives it: each step runs on its own, or UpdateStart runs them all.
    /// </summary>
    public interface Updater
    {
        void Dispose();
        void DeviceChange(Message m);
        bool QueryStart();
        bool OpenHexFile();
        bool EraseDevice();
        bool ProgramVerify();
        bool Verify();
        bool ResetDevice();
        void UpdateStart();
    }
}
