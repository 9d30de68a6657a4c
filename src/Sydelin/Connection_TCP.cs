/*
 * Specialises the default connection for an instrument reached over TCP through a Port_TCP. Query
 * and Command both go through Transaction. Transaction checks the link, takes the connection lock,
 * flushes stale input, sends the line with a terminator ensured, reads one reply and returns it
 * trimmed. On failure it returns a string starting with "Error". The two calls differ only in the
 * send and receive timeout: 1000 ms for queries and 10 ms for commands.
 */
using System;
using System.Diagnostics;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Sydelin
{
    internal class Connection_TCP : Connection_Default, Connection, IDisposable
    {
        /// <summary>
        /// Sets the name used in debug lines and as the lock identity, and creates the port that
        /// the base class methods drive.
        /// </summary>
        public Connection_TCP()
        {
            name = ":TCP-CONN:";
            PortConn = new Port_TCP();
        }

        private void CleanUp(bool disposing)
        {
            if(!disposed)
            {
                Close();
                PortConn.Dispose();
            }
            disposed=true;
        }
        /// <summary>
        /// Skips disposal during process shutdown. Otherwise it runs the base Dispose(false), which
        /// only marks the object disposed.
        /// </summary>
        ~Connection_TCP()
        {
            if (!Environment.HasShutdownStarted) Dispose(false);
        }
        /// <summary>
        /// Closes and disposes the port through the base path, then suppresses the finalizer since
        /// nothing is left for it to do.
        /// </summary>
        public override void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        private string prev_str;

        /// <summary>
        /// Milliseconds passed as both the write and read timeout to the port.
        /// </summary>
        private int query_timeout = 1000;
        private int command_timeout = 10;

        // input buffer for receipts
        private byte[] in_buffer = new byte[4096];
        protected override void Debug(string s)
        {
            if(Globals.DebugOn)
            {
                string head = Thread.CurrentThread.Name;
                Console.WriteLine(head+name+s);
            }
        }
        public override string Query(string str)
        {
            return Transaction(str,query_timeout);
        }
        public override string Command(string str)
        {
            return Transaction(str,command_timeout);
        }

        /// <summary>
        /// Attached is checked before Enter because Attached takes and releases the same lock.
        /// Calling it while holding the lock would time out and report false. After a successful
        /// Enter, both the success path and the catch call Leave.
        /// </summary>
        private string Transaction(string str, int timeout)
        {
            string error_message;
            if(string.IsNullOrEmpty(str))
            {
                Debug("Query: Error: empty string");
                return("Error: empty string");
            }
            if(!Attached())
            {
                Debug("Query: Error: comms not connected");
                return("Error: comms not connected");
            }
            if((error_message=Lock.Enter(name))!="")
            {
                Debug("Query: " + error_message);
                return(error_message);
            }
            try
            {
                // Port_TCP.Wait always returns true, so this exception only arises with ports that
                // gate sending.
                if(!PortConn.Wait()) throw new Exception("timeout waiting for CTS");

                // Flush the old receive data first
                PortConn.Flush();
                Debug("Query: Sending: " + str);
                // A newline is appended only if the string ends in neither CR nor LF. For example,
                // "*IDN?" is sent as "*IDN?\n".
                if(!str.EndsWith("\r") && !str.EndsWith("\n"))
                {
                    str += "\n";
                }
                byte[] send_data = Encoding.ASCII.GetBytes(str);
                // send it
                if(!PortConn.Write(send_data,0,str.Length,timeout))
                {
                    throw new Exception("writing");
                }

                // Reads into the shared 4096-byte buffer. Zero bytes means the port got nothing or
                // failed, and it becomes an error.
                int n = PortConn.Read(ref in_buffer,0,MAX_PKT_STR,timeout);
                char[] trimchars = new char[]{'\n','\r','\0'};
                if(n==0) throw new Exception("no response");

                // The reply text reuses error_message, and CR, LF and NUL are trimmed from both
                // ends.
                error_message=Encoding.ASCII.GetString(in_buffer,0,n);
                error_message=error_message.Trim(trimchars);

                Debug("Query: response: "+error_message);
                prev_str=str;
                Lock.Leave(name);
                return(error_message);
            }
            catch(Exception ex)
            {
                // Write failures, empty reads and any other exception all release the lock and
                // collapse to one generic error string. The detail goes only to the debug output.
                Lock.Leave(name);
                Debug("Query: Error: " + ex.Message);
                return("Error: comms failure");
            }
        }
        /// <summary>
        /// Returns an empty array when there is nothing to send, the link is not attached or the
        /// lock cannot be had.
        /// </summary>
        public byte[] QueryEx(byte[] send_data)
        {
            byte[] data = new byte[531];
            byte[] data_ret = new byte[531];
            byte[] data_old = new byte[531];
            if (send_data.Length==0)
            {
                Debug("QueryEx: Error: empty send data");
                data_ret=new byte[0];
                return(data_ret);
            }
            if(!Attached())
            {
                Debug("QueryEx: Error: comms not connected");
                return(new byte[0]);
            }
            if(Lock.Enter(name)!="")
            {
                Debug("QueryEx: Error: couldn't get lock");
                return(new byte[0]);
            }
            Lock.Leave(name);
            return (data_ret);
        }
        /// <summary>
        /// Reports not connected when Attached fails, and passes on the lock's own message when the
        /// lock is busy. Otherwise it releases the lock and returns true.
        /// </summary>
        public override bool Check(ref string error_message)
        {
            error_message="";

            Debug("Check: ");
            if(!Attached())
            {
                error_message="Error: not connected";
                Debug("Check: "+error_message);
                return(false);
            }
            if ((error_message=Lock.Enter(name)) != "")
            {
                Debug("Check: "+error_message);
                return(false);
            }
            try
            {
            }
            catch(TimeoutException)
            {
                error_message="Error: timeout reading message";
                Debug("Check: "+error_message);
                return(false);
            }
            Lock.Leave(name);
            Debug("Check done");
            return(true);
        }
    }
}
