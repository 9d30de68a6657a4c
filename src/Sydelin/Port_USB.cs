/*
 * HID transport for the device: the constructor turns a vendor and product filter into IDs,
 * Enumerate and Open look up the HID devices with those IDs and name each "USB_" plus its file
 * system name, and Read, Write and Flush use the HidStream that Open keeps. Errors are caught:
 * Read gives 0, Write false, Open S_ERROR and the device lookup an empty list.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using HidSharp;

namespace Sydelin
{
    /// <summary>
    /// USB adaptor: HID reports of packetLength bytes to and from the device that
    /// deviceFilter names ("Vid_xxxx&amp;Pid_xxxx").
    /// </summary>
    internal class Port_USB : Port_Default
    {
        private int packet_length;
        private int vendor_id;
        private int product_id;
        private HidStream stream;

        public Port_USB(int packetLength, string deviceFilter)
        {
            packet_length = packetLength;
            string[] ids = deviceFilter.Split('&');
            // Substring(4) drops the four-character prefix of each part, so "Vid_282e&Pid_0001"
            // gives vendor 0x282E and product 0x0001; a filter without '&' throws here.
            vendor_id = int.Parse(ids[0].Substring(4), NumberStyles.HexNumber);
            product_id = int.Parse(ids[1].Substring(4), NumberStyles.HexNumber);
        }

        ~Port_USB()
        {
            if (!Environment.HasShutdownStarted) Close();
        }

        private void Debug(string s)
        {
            if (Globals.DebugOn)
            {
                Console.WriteLine(Thread.CurrentThread.Name + ":USB:" + s);
            }
        }

        private IEnumerable<HidDevice> Devices()
        {
            try
            {
                // ToList runs the lookup inside the try, so its errors surface here and give an
                // empty list instead of escaping later.
                return DeviceList.Local.GetHidDevices(vendor_id, product_id).ToList();
            }
            catch (Exception ex)
            {
                Debug("Enumerate: " + ex.Message);
                return new List<HidDevice>();
            }
        }

        public override List<string> Enumerate()
        {
            return Devices().Select(d => "USB_" + d.GetFileSystemName()).ToList();
        }

        public override ReturnCodes Open(string deviceName)
        {
            Close();
            // Matches against the same "USB_" names that Enumerate returns, using only the text
            // before the first colon.
            HidDevice device = Devices().FirstOrDefault(d => "USB_" + d.GetFileSystemName() == deviceName.Split(':')[0]);
            if (device == null || !device.TryOpen(out stream))
            {
                Debug("Open: Failed: " + deviceName);
                stream = null;
                return ReturnCodes.S_ERROR;
            }
            return ReturnCodes.S_FULL;
        }

        public override bool Close()
        {
            try
            {
                if (stream != null) stream.Dispose();
            }
            catch (Exception ex)
            {
                Debug("Close: " + ex.Message);
            }
            stream = null;
            return true;
        }

        public override bool Attached()
        {
            // True while Open's stream is held; the device itself is not probed.
            return stream != null;
        }

        public override bool Wait()
        {
            return true;
        }

        public override void Flush()
        {
            if (stream == null) return;
            byte[] report = new byte[packet_length];
            try
            {
                // Each read waits at most 1 ms, so the loop drains queued reports and stops when a
                // read returns 0 or throws.
                stream.ReadTimeout = 1;
                while (stream.Read(report, 0, packet_length) > 0) { }
            }
            catch (Exception)
            {
                // nothing left to read
            }
        }

        public override int Read(ref byte[] Data, int offset, int Length, int Timeout)
        {
            try
            {
                stream.ReadTimeout = Timeout;
                // Returns the count the stream reports; any exception gives 0.
                return stream.Read(Data, offset, Length);
            }
            catch (Exception ex)
            {
                Debug("Read: " + ex.Message);
                return 0;
            }
        }

        public override bool Write(byte[] Data, int offset, int Length, int Timeout)
        {
            try
            {
                stream.WriteTimeout = Timeout;
                stream.Write(Data, offset, Length);
                return true;
            }
            catch (Exception ex)
            {
                Debug("Write: " + ex.Message);
                return false;
            }
        }
    }
}
