/*
 * Holds one connection object per transport and routes every instrument command through whichever
 * one Open selected. The constructor builds all of them and points conn at a Connection_Default.
 * Open picks a transport from the adaptor name, and Close or a failed Open puts conn back to that
 * default. Query, Command and the identification properties forward to conn. DeviceClear,
 * InterfaceClear and Trigger act only while the GPIB connection is the active one.
 */
using System;
using System.Collections.Generic;

namespace Sydelin
{
    /// <summary>
    /// This is a generic class that is used to communicate
    /// to an instrument.  It will get over-ridden by particular
    /// implementations on newer instruments.
    /// </summary>
    internal class Instrument
    {
        public bool WaitSRQ = false;

        // The error text of the last Open that failed
        public string LastError = "";

        // Low-level communications with the equipment

        // Each communication protocol has to be introduced here:
        private Connection gpib_conn = null;
        private Connection usb_conn = null;
        private Connection rs422_conn = null;
        private Connection tcp_conn = null;
        private Connection no_conn = null;

        // This is the one we actually use when we come to operate on the equipment using the protocol above
        protected Connection conn = null;

        /// <summary>
        /// Prefix of the name last given to Open, or "None" after a failed Open; null before any
        /// call to Open.
        /// </summary>
        private string adaptor_name;

        /// <summary>
        /// This method simplifies the initialisation process.
        /// </summary>
        private void tryload()
        {
            // Kept in its own method so the constructor can catch FileNotFoundException and
            // FileLoadException from creating the GPIB connection and fall back to
            // Connection_Default.
            gpib_conn = new Connection_GPIB();
        }

        /// <summary>
        /// This is the constructor for this class. On creation of a 
        /// instrument class object, we decide which communication protocol
        /// to use for this instrument.
        /// </summary>
        public Instrument()
        {
            try
            {
                tryload();
            }
            catch (System.IO.FileNotFoundException)
            {
                gpib_conn = new Connection_Default();
            }
            catch (System.IO.FileLoadException)
            {
                gpib_conn = new Connection_Default();
            }

            usb_conn = new Connection_USB();
            rs422_conn = new Connection_RS422();
            tcp_conn = new Connection_TCP();
            no_conn = new Connection_Default();
            // No transport is active until Open succeeds.
            conn = no_conn;
        }

        public List<string> Enumerate()
        {
            List<string> AvailableConnections = new List<string>();
            // Names are gathered in the order GPIB, USB, RS422, TCP, with no removal of
            // duplicates.
            AvailableConnections.AddRange(gpib_conn.Enumerate());
            AvailableConnections.AddRange(usb_conn.Enumerate());
            AvailableConnections.AddRange(rs422_conn.Enumerate());
            AvailableConnections.AddRange(tcp_conn.Enumerate());
            return AvailableConnections;
        }



        /// <summary>
        /// Open the comms protocol that matches the given adaptor name.
        /// </summary>
        public ReturnCodes Open(string adaptorName)
        {
            if (adaptorName == null)
            {
                LastError = "Error: no adaptor chosen";
                return ReturnCodes.S_ERROR;
            }
            else if (adaptorName.Contains(":"))
            {
                // Only the text before the first colon is kept, e.g. "COM3:xyz" becomes "COM3",
                // and that prefix is what the transport's Open receives. A name such as ":COM3"
                // leaves an empty prefix, which matches no transport.
                adaptor_name = adaptorName.Split(':')[0];
            }
            else
            {
                adaptor_name = adaptorName;
            }

            // The checks run in the order USB, GPIB, COM, TCP, and the first substring found
            // decides the transport. If opening that transport fails, the others are not tried.
            if (adaptor_name.Contains("USB"))
            {
                ReturnCodes ret = usb_conn.Open(adaptor_name);
                if (ret == ReturnCodes.S_OK)
                {
                    conn = usb_conn;
                    return ret;
                }
            }
            else if (adaptor_name.Contains("GPIB"))
            {
                ReturnCodes ret = gpib_conn.Open(adaptor_name);
                if (ret == ReturnCodes.S_OK)
                {
                    conn = gpib_conn;
                    return ret;
                }
            }
            else if (adaptor_name.Contains("COM"))
            {
                ReturnCodes ret = rs422_conn.Open(adaptor_name);
                if (ret == ReturnCodes.S_OK)
                {
                    conn = rs422_conn;
                    return ret;
                }
            }
            else if (adaptor_name.Contains("TCP"))
            {
                ReturnCodes ret = tcp_conn.Open(adaptor_name);
                if (ret == ReturnCodes.S_OK)
                {
                    conn = tcp_conn;
                    return ret;
                }
            }

            // Any failure leaves the instance detached: conn goes back to the default and the name
            // becomes "None", while LastError quotes the full name as it was passed in.
            LastError = "Error: could not open " + adaptorName;
            adaptor_name = "None";
            conn = no_conn;
            return ReturnCodes.S_ERROR;
        }

        /// <summary>
        /// Close whichever type of connection we have
        /// </summary>
        public bool Close()
        {
            bool retVal = false;
            // conn is reset even when Close returns false, so a failed close still detaches.
            retVal = conn.Close();
            conn = no_conn;
            return retVal;
        }

        public string AdaptorName()
        {
            return adaptor_name;
        }

        /// <summary>
        /// Fetch instrument ID string
        /// </summary>
        public string Identification
        {
            get
            {
                return conn.Query("*IDN?");
            }
        }

        public string Type
        {
            get
            {
                string retstr = conn.Query("TYPE?");

                // These exact matches map transport failures to one "Not Connected" text; any
                // other error string falls through to the next branch.
                if (retstr == "Error: not connected" |
                    retstr == "Error: comms timeout" |
                    retstr == "Error: comms failure" |
                    retstr == "Error: no response" |
                    retstr == "Error: waiting for receive" |
                    retstr == "Error: comms not connected"
                    )
                    retstr = "Error: Not Connected";
                else if (retstr.StartsWith("Error"))
                    // the new firmware thinks we are an AMP
                    retstr = "AMP, STD, 1";
                return retstr;
            }
        }

        public bool Check(ref string error_message)
        {
            return conn.Check(ref error_message);
        }

        public void SerialPollEnable(bool enabled)
        {
            conn.SerialPollEnable(enabled);
        }

        public string SerialPoll()
        {
            return conn.SerialPoll();
        }

        public string DeviceClear()
        {
            // Acts only when the active connection is the GPIB one; with USB, RS422, TCP or no
            // transport active, the error text is returned instead.
            if ((gpib_conn == null) | ((conn != gpib_conn)))
            {
                return "Error: Not connected to GPIB";
            }
            else
                return gpib_conn.DeviceClear();
        }

        public string InterfaceClear()
        {
            if ((gpib_conn == null) | ((conn != gpib_conn)))
            {
                return "Error: Not connected to GPIB";
            }
            else
                return gpib_conn.InterfaceClear();
        }

        public Object Status()
        {
            // RS422, TCP and the detached default all fall through to the last branch, which
            // reports the GPIB message.
            if ((conn == gpib_conn) && (gpib_conn != null))
            {
                return gpib_conn.Status();
            }
            else if (conn == usb_conn)
            {
                if (conn.Attached())
                {
                    return "USB connected";
                }
                else
                {
                    return "USB not connected";
                }
            }
            else
            {
                return "Error: Not connected to GPIB";
            }
        }

        public string SetSrqHandler(object handler)
        {
            // The handler argument is ignored and nothing is registered.
            return "No handler set";
        }

        public string Trigger()
        {
            // Unlike DeviceClear and InterfaceClear, this refusal text has no "Error:" prefix, so
            // a StartsWith("Error") check does not catch it.
            if ((gpib_conn == null) | ((conn != gpib_conn)))
            {
                return "Not connected to GPIB";
            }
            else
                return gpib_conn.Trigger();
        }

        public string Query(string str)
        {
            // Replies pass through unchanged, error strings included.
            return conn.Query(str);
        }

        public string Command(string str)
        {
            return conn.Command(str);
        }

    }
}
