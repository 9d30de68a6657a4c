/*
 * Serial transport for the device: Open builds and opens a SerialPort, Read and Write go straight
 * to it, and Close disposes it and clears the field so Attached turns false. Open, Read and Write
 * catch errors, log them through Debug only when Globals.DebugOn is set, and return S_ERROR, the
 * bytes read so far or false instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Threading;

namespace Sydelin
{
    /// <summary>
    /// RS-422 adaptor: a serial port at 38400 8N1 with the RTS/CTS handshake.
    /// Read stops after a '\n', after Length bytes or at the timeout.
    /// </summary>
    internal class Port_RS422 : Port_Default
    {
        private SerialPort port_obj;
        private int packet_length;

        public Port_RS422(int packetLength)
        {
            packet_length = packetLength;
        }

        private void Debug(string s)
        {
            if (Globals.DebugOn)
            {
                Console.WriteLine(Thread.CurrentThread.Name + ":RS422:" + s);
            }
        }

        public override List<string> Enumerate()
        {
            return new List<string>(SerialPort.GetPortNames());
        }

        public override ReturnCodes Open(string deviceName)
        {
            // Closing first means a second Open releases the previous port before it builds a new
            // one.
            Close();
            try
            {
                // Only the text before the first colon names the port, so a name such as "COM3:x"
                // opens COM3.
                port_obj = new SerialPort(deviceName.Split(':')[0], 38400, Parity.None, 8, StopBits.One);
                port_obj.Open();
                // RTS/CTS handshake is set only after Open succeeds.
                port_obj.Handshake = Handshake.RequestToSend;
            }
            catch (Exception ex)
            {
                Debug("Open: Failed: " + ex.Message);
                // Clears a port that was built but failed to open, so Attached stays false.
                Close();
                return ReturnCodes.S_ERROR;
            }
            return ReturnCodes.S_FULL;
        }

        public override bool Close()
        {
            if (port_obj != null)
            {
                try
                {
                    if (port_obj.IsOpen) port_obj.Close();
                    port_obj.Dispose();
                }
                catch (Exception ex)
                {
                    Debug("Close: " + ex.Message);
                }
            }
            port_obj = null;
            return true;
        }

        public override bool Attached()
        {
            return port_obj != null && port_obj.IsOpen;
        }

        public override bool Wait()
        {
            return true;
        }

        public override void Flush()
        {
            if (Attached()) port_obj.DiscardInBuffer();
        }

        public override int Read(ref byte[] Data, int offset, int Length, int Timeout)
        {
            int count = 0;
            // ReadTimeout applies to each ReadByte call, so one Read can wait up to Length times
            // Timeout in all; a timeout throws, which ends the loop and returns the count already
            // stored.
            try
            {
                port_obj.ReadTimeout = Timeout;
                while (count < Length)
                {
                    Data[offset + count] = (byte)port_obj.ReadByte();
                    count++;
                    // The newline is kept: with Length 10 and input "OK\n", Data gets three bytes
                    // and 3 is returned.
                    if (Data[offset + count - 1] == '\n') break;
                }
            }
            catch (Exception ex)
            {
                Debug("Read: " + ex.Message);
            }
            return count;
        }

        public override bool Write(byte[] Data, int offset, int Length, int Timeout)
        {
            try
            {
                port_obj.WriteTimeout = Timeout;
                port_obj.Write(Data, offset, Length);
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
