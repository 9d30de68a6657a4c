/*
 * Carries text and binary transactions over the RS422 port. Query and Command both go through
 * Transaction and differ only in how long they wait for a reply: 1000 ms against 10 ms. QueryEx
 * sends a framed binary packet with a checksum and reads a framed reply. Each path takes the
 * shared Lock under this connection's name before it touches the port and releases it on every
 * exit. Failures come back as "Error: ..." strings or an empty array rather than as exceptions.
 */
using System;
using System.Text;

namespace Sydelin
{
    internal class Connection_RS422 : Connection_Default
    {
        public Connection_RS422()
        {
            name = ":RS422:";
            PortConn = new Port_RS422(128);
        }

        /// <summary>
        /// Last command sent, terminator included; set only after a reply has been read.
        /// </summary>
        private string prev_str;

        private int query_timeout = 1000;
        private int command_timeout = 10;

        private byte[] in_buffer = new byte[129];

        public override string Query(string str)
        {
            return Transaction(str, query_timeout);
        }

        /// <summary>
        /// Command still waits for a reply, though only for 10 ms, and returns "Error: comms
        /// failure" if none arrives in that time.
        /// </summary>
        public override string Command(string str)
        {
            return Transaction(str, command_timeout);
        }

        private string Transaction(string str, int timeout)
        {
            string retVal;
            long TstartTicks;

            TstartTicks = DateTime.UtcNow.Ticks;

            // Empty input and a detached port return before the lock is taken, so these two paths
            // must not call Lock.Leave.
            if (string.IsNullOrEmpty(str))
            {
                Debug("Query: Error: empty string");
                return "Error: empty string";
            }

            if (!Attached())
            {
                Debug("Query: Error: comms not connected");
                return "Error: comms not connected";
            }

            // Lock.Enter returns an empty string on success; any other text is passed back to the
            // caller unchanged.
            retVal = Lock.Enter(name);

            if (retVal != "")
            {
                Debug("Query: " + retVal);
                return retVal;
            }

            try
            {
                if (!PortConn.Wait())
                    throw new Exception("timeout waiting for CTS");

                PortConn.Flush();

                Debug("Query: Sending: " + str);

                // Text already ending in CR or LF is sent as is; otherwise LF is added, so "TEMP?"
                // goes out as 6 bytes.
                if (!(str.EndsWith("\r") | str.EndsWith("\n")))
                    str = str + "\n";// termination character

                byte[] d = Encoding.ASCII.GetBytes(str);

                // For ASCII text, str.Length equals the byte count of d.
                if (!PortConn.Write(d, 0, str.Length, timeout))
                    throw new Exception("writing");

                int byteCount;
                // A single Read call supplies the whole reply, and a count of zero is treated as a
                // failure.
                byteCount = PortConn.Read(ref in_buffer, 0, MAX_PKT_STR, timeout);
                if (byteCount == 0)
                    throw new Exception("reading");

                char[] charsToTrim = { '\n', '\r', '\0' };

                retVal = Encoding.ASCII.GetString(in_buffer, 0, byteCount);
                // Trim strips CR, LF and NUL from both ends only, not from the middle.
                retVal = retVal.Trim(charsToTrim);

                long ms = (DateTime.UtcNow.Ticks - TstartTicks) / TimeSpan.TicksPerMillisecond;
                Debug("Query: response: " + ms.ToString() + ": " + retVal);

                prev_str = str;

                Lock.Leave(name);
                return retVal;
            }
            catch (Exception ex)
            {
                // Every exception maps to the same text, and the lock is released before
                // returning.
                Lock.Leave(name);
                Debug("Query: Error: " + ex.Message);
                return "Error: comms failure";
            }
        }

        public virtual byte[] QueryEx(byte[] send_data)
        {
            // The reply also goes into a 531-byte buffer; a longer reply overruns it, throws, and
            // ends as an empty result.
            byte[] d = new byte[531];
            byte[] buffer = new byte[531];
            byte[] received = new byte[531];

            if (send_data.Length == 0)
            {
                Debug("QueryEx: Error: empty send data");
                return new byte[0];
            }

            // Here the lock is taken before the attach check, so the detached path has to release
            // it.
            if (Lock.Enter(name) != "")
            {
                Debug("QueryEx: Error: couldn't get lock");
                return new byte[0];
            }

            if (!PortConn.Attached())
            {
                Lock.Leave(name);
                Debug("QueryEx: Error: comms not connected");
                return new byte[0];
            }
            // Frame: 0x0F 0x0F, the data and its two's-complement checksum with 0x04/0x05/0x0F
            // escaped by 0x05, then 0x04. More than 531 bytes throws, and the caller gets an empty array.
            int idx = 0, value = 0, length = 0;
            try
            {
                PortConn.Flush();
                d[idx++] = 0x0F;
                d[idx++] = 0x0F;
                foreach (byte b in send_data)
                {
                    if (b == 0x04 || b == 0x05 || b == 0x0F) d[idx++] = 0x05;
                    d[idx++] = b;
                    value += b;
                }
                // Example: data 0x01 0x02 sums to 3, so the checksum is (-3) & 0xFF = 0xFD and the
                // frame is 0F 0F 01 02 FD 04.
                value = (-value) & 0xFF;
                if (value == 0x04 || value == 0x05 || value == 0x0F) d[idx++] = 0x05;
                d[idx++] = (byte)value;
                d[idx++] = 0x04;
                if (!PortConn.Write(d, 0, idx, query_timeout))
                    throw new Exception("writing");

                // 0x0F is skipped, 0x04 ends the reply and 0x05 takes the next byte as it is.
                // The checksum byte is summed and kept, so a good reply sums to 0 and ends with it.
                value = 0;
                while (true)
                {
                    if (PortConn.Read(ref received, 0, 1, query_timeout) == 0)
                        throw new Exception("timeout");
                    if (received[0] == 0x0F) continue;
                    if (received[0] == 0x04) break;
                    if (received[0] == 0x05 && PortConn.Read(ref received, 0, 1, query_timeout) == 0)
                        throw new Exception("timeout");
                    buffer[length++] = received[0];
                    value += received[0];
                }
                // Example: the reply 0F 01 02 FD 04 leaves 01 02 FD in buffer, and its sum of
                // 0x100 passes this check.
                if ((value & 0xFF) != 0)
                    throw new Exception("bad checksum");
            }
            catch (Exception ex)
            {
                Debug("QueryEx: Error: " + ex.Message);
                // Any failure sets length to 0, so Array.Resize yields an empty array.
                length = 0;
            }
            Lock.Leave(name);
            Array.Resize(ref buffer, length);
            return buffer;
        }

        /// <summary>
        /// Returns true when the port is attached and the lock can be taken. The lock is released
        /// again at once and nothing is sent to the instrument.
        /// </summary>
        public override bool Check(ref string error_message)
        {
            error_message = "";
            Debug("Check: ");

            if (!Attached())
            {
                error_message = "Error: not connected";
                Debug("Check: " + error_message);
                return false;
            }
            error_message = Lock.Enter(name);

            if (error_message != "")
            {
                Debug("Check: " + error_message);
                return false;
            }

            try
            {

            }
            catch (TimeoutException)
            {
                error_message = "Error: timeout reading message";
                Debug("Check: " + error_message);
                return false;
            }

            Lock.Leave(name);
            Debug("Check done");
            return true;
        }
    }
}
