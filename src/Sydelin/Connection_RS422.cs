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

        private string prev_str;

        private int query_timeout = 1000;
        private int command_timeout = 10;

        private byte[] in_buffer = new byte[129];

        public override string Query(string str)
        {
            return Transaction(str, query_timeout);
        }

        public override string Command(string str)
        {
            return Transaction(str, command_timeout);
        }

        private string Transaction(string str, int timeout)
        {
            string retVal;
            long TstartTicks;

            TstartTicks = DateTime.UtcNow.Ticks;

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

                if (!(str.EndsWith("\r") | str.EndsWith("\n")))
                    str = str + "\n";// termination character

                byte[] d = Encoding.ASCII.GetBytes(str);

                if (!PortConn.Write(d, 0, str.Length, timeout))
                    throw new Exception("writing");

                int byteCount;
                byteCount = PortConn.Read(ref in_buffer, 0, 128, timeout);
                if (byteCount == 0)
                    throw new Exception("reading");

                char[] charsToTrim = { '\n', '\r', '\0' };

                retVal = Encoding.ASCII.GetString(in_buffer, 0, byteCount);
                retVal = retVal.Trim(charsToTrim);

                long ms = (DateTime.UtcNow.Ticks - TstartTicks) / TimeSpan.TicksPerMillisecond;
                Debug("Query: response: " + ms.ToString() + ": " + retVal);

                prev_str = str;

                Lock.Leave(name);
                return retVal;
            }
            catch (Exception ex)
            {
                Lock.Leave(name);
                Debug("Query: Error: " + ex.Message);
                return "Error: comms failure";
            }
        }

        public byte[] QueryEx(byte[] send_data)
        {
            byte[] d = new byte[531];
            byte[] buffer = new byte[531];
            byte[] configOutputReport = new byte[531];

            if (send_data.Length == 0)
            {
                Debug("QueryEx: Error: empty send data");
                return new byte[0];
            }

            if (Lock.Enter(name) != "")
            {
                Debug("QueryEx: Error: couldn't get lock");
                return new byte[0];
            }

            if (!Attached())
            {
                Lock.Leave(name);
                Debug("QueryEx: Error: comms not connected");
                return new byte[0];
            }
            Lock.Leave(name);
            return buffer;
        }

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
