using System;
using System.Linq;
using System.Windows.Forms;

namespace Sydelin
{
    /// <summary>
    /// The firmware updater for an amplifier on USB: UpdaterRS422's steps and packets,
    /// each packet sent in one HID report over Port_USB and answered by one report.
    /// </summary>
    public class UpdaterUSB32 : UpdaterRS422
    {
        public UpdaterUSB32(string device, ListBox out_lbx, ProgressBar prog_bar, Buttons on_sub, Buttons busy_sub, Buttons off_sub)
            : base(device, out_lbx, prog_bar, on_sub, busy_sub, off_sub)
        {
        }

        private protected override Connection_RS422 NewConnection()
        {
            return new Connection_USB32();
        }

        private class Connection_USB32 : Connection_RS422
        {
            // Report: ID 0, the length of what follows, the packet, its two's-complement checksum.
            // The largest packet (command, count, address and 64 data bytes) makes it 72 bytes.
            private const int REPORT_LENGTH = 72;

            public Connection_USB32()
            {
                name = ":USB32:";
                PortConn = new Port_USB(REPORT_LENGTH, "Vid_282e&Pid_0001");
            }

            // Returns the reply packet with its checksum byte, or an empty array on a timeout or a bad reply.
            public override byte[] QueryEx(byte[] send_data)
            {
                byte[] report = new byte[REPORT_LENGTH];
                if (send_data.Length == 0 || Lock.Enter(name) != "")
                    return new byte[0];
                try
                {
                    if (!PortConn.Attached())
                        throw new Exception("comms not connected");
                    PortConn.Flush();
                    report[1] = (byte)(send_data.Length + 1);
                    send_data.CopyTo(report, 2);
                    report[2 + send_data.Length] = (byte)-send_data.Sum(b => b);
                    if (!PortConn.Write(report, 0, REPORT_LENGTH, 1000) || PortConn.Read(ref report, 0, REPORT_LENGTH, 1000) < REPORT_LENGTH)
                        throw new Exception("comms timeout");
                    byte[] data = new byte[report[1]];
                    Array.Copy(report, 2, data, 0, data.Length);
                    if ((data.Sum(b => b) & 0xFF) != 0)
                        throw new Exception("bad checksum");
                    return data;
                }
                catch (Exception ex)
                {
                    Debug("QueryEx: Error: " + ex.Message);
                    return new byte[0];
                }
                finally
                {
                    Lock.Leave(name);
                }
            }
        }
    }
}
