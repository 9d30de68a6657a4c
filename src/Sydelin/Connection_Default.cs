/*
 * Provides a base instrument connection that wraps an IPort and serialises port calls through a
 * Connection_Lock keyed by the connection's name. Open, Close and Attached each take the lock,
 * call the port and release it. Enumerate lists the port's devices, then opens each one, asks it
 * "*IDN?" and closes it again. Query and Command here only return an error string, so
 * MessageAvailable, Check and SerialPoll need a subclass that overrides them. A subclass sets name
 * and PortConn in its constructor, and Dispose closes the connection and disposes the port once.
 */
using System;
using System.Threading;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Sydelin
{
    internal class Connection_Default : Connection, IDisposable
    {
        #region Attributes
        /// <summary>
        /// One lock per connection instance. Open, Close, Attached and the port enumeration take it
        /// around their port calls, so only one thread at a time drives the port through them.
        /// </summary>
        protected Connection_Lock Lock = new Connection_Lock();

        /// <summary>
        /// Null in this base class. While it is null, Open fails, Close succeeds, Attached and
        /// MessageAvailable report false, and Enumerate returns an empty list.
        /// </summary>
        protected IPort PortConn;
        protected const int MAX_PKT_STR = 128;

        /// <summary>
        /// Tag written into debug lines and passed to the lock as the caller's identity.
        /// </summary>
        protected string name;
        protected bool disposed;

        #endregion
        #region Constructors and destructors
        /// <summary>
        /// Closes and disposes the port only on the Dispose() path, not the finalizer path, and
        /// only the first time. disposed is set either way, so any later call does nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if(disposing)
            {
            }
            if (disposing && !disposed)
            {
                Close();
                if(PortConn != null) PortConn.Dispose();
            }
            disposed = true;
         }

        public virtual void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// The finalizer passes false, so it only marks the object disposed and leaves the port
        /// untouched.
        /// </summary>
        ~Connection_Default()
        {
            Dispose(false);
        }

        #endregion
        #region Methods
        /// <summary>
        /// Prefixes the thread name and the connection name, and prints only when Globals.DebugOn
        /// is set.
        /// </summary>
        protected virtual void Debug(string s)
        {
            if(Globals.DebugOn)
            {
                string head = Thread.CurrentThread.Name;
                Console.WriteLine(head+name+s);
            }
        }
        /// <summary>
        /// Takes the lock only to fetch the device list, and releases it before probing. Open,
        /// Attached, Query and Close take the same one-slot lock themselves, so they would time out
        /// if it were still held. A device is added as "device: reply to *IDN?" only if it opens
        /// with S_FULL and reports attached. If the lock cannot be had, the list comes back empty.
        /// </summary>
        public virtual List<string> Enumerate()
        {
            List<string> found = new List<string>();
            if(PortConn != null)
            {
                if(Lock.Enter(name) == "")
                {
                    // The wait cursor is reset at the end even when the lock was not taken.
                    Cursor.Current = Cursors.WaitCursor;
                    List<string> d_list =PortConn.Enumerate();
                    Lock.Leave(name);
                    foreach(string s in d_list)
                    {
                        // Any code other than S_FULL counts as a failed open, and the device is
                        // skipped without a Close.
                        ReturnCodes code = Open(s);
                        if(code != ReturnCodes.S_FULL)
                        {
                            continue;
                        }
                        if(! Attached())
                        {
                            Close();
                            continue;
                        }
                        string inst = Query("*IDN?");
                        string dstr = s + ": "+inst;
                        Close();
                        found.Add(dstr);
                    }
                }
                Cursor.Current = Cursors.Default;
            }
            return(found);
        }
        /// <summary>
        /// Returns S_ERROR without touching the port when there is no port or the lock stays busy
        /// past its timeout. Otherwise it passes the port's own result through.
        /// </summary>
        public virtual ReturnCodes Open(string device)
        {
            if(PortConn==null)
            {
                return(ReturnCodes.S_ERROR);
            }
            if(Lock.Enter(name) != "")
            {
                return(ReturnCodes.S_ERROR);
            }
            ReturnCodes ret = PortConn.Open(device);
            Lock.Leave(name);
            return(ret);
        }
        /// <summary>
        /// Enter's result is ignored, so the port is closed even if the lock timed out. Leave only
        /// releases when the semaphore is actually held.
        /// </summary>
        public virtual bool Close()
        {
            if(PortConn==null) 
                return(true);

            // a lock on close is never forthcoming
            Lock.Enter(name);
            bool ret = PortConn.Close();
            Lock.Leave(name);
            return(ret);
        }
        /// <summary>
        /// A lock timeout or a thread interrupt while waiting on the lock is reported as not
        /// attached rather than thrown.
        /// </summary>
        public virtual bool Attached()
        {
            if(PortConn==null)
                return(false);

            // non blocking on a pause in query responses
            try
            {
                if(Lock.Enter(name)!="")
                {
                    return(false);
                }
            }
            catch(ThreadInterruptedException)
            {
                return(false);
            }
            bool ret = PortConn.Attached();
            Lock.Leave(name);
            return(ret);
        }
        #endregion
        #region GPIB/USB common functions
        /// <summary>
        /// Subclasses replace Query and Command with a real transaction. Callers such as SerialPoll
        /// treat replies starting with "Error" as failures.
        /// </summary>
        public virtual string Query(string Str)
        {
            return("Error: not connected");
        }
        public virtual string Command(string str)
        {
            return("Error: not connected");
        }
        /// <summary>
        /// Sends *STB? and tests bit 4 (value 16), the bit SerialPoll labels MAV. A reply that does
        /// not parse as an integer, such as an error string, gives false. For example, a reply of
        /// "24" has bit 4 set and returns true.
        /// </summary>
        public virtual bool MessageAvailable
        {
            get
            {
                if (PortConn==null)
                {
                    return(false);
                }
                string reply =Query("*STB?");
                int s;
                try
                {
                    s=int.Parse(reply);
                }
                catch(Exception)
                {
                    return(false);
                }
                if((s & (1<<4)) != 0)
                {
                    return(true);
                }
                return(false);
            }
        }
        /// <summary>
        /// Only an exact *TST? reply of "1" passes. Any other reply, including a failed self-test,
        /// is reported with the not connected message.
        /// </summary>
        public virtual bool Check(ref string error_message)
        {
            string reply = Query("*TST?");
            if(reply=="1")
            {
                error_message="";
                return(true);
            }
            error_message = "Error: not connected";
            return(false);
        }
        /// <summary>
        /// Without a port there is nothing to wait for, so this reports ready.
        /// </summary>
        public virtual bool Wait()
        {
            if(PortConn!=null)
            {
                return(PortConn.Wait());
            }
            return(true);
        }

        public virtual void SerialPollEnable(bool enabled)
        {

        }
        /// <summary>
        /// Renders the status byte's eight bits from bit 0 upward, each as its label or as dashes,
        /// and shows error or unparseable replies as all clear. For example, a reply of "80" (bits
        /// 4 and 6) gives "STB: -- -- -- -- MAV --- RQS -- :".
        /// </summary>
        public virtual string SerialPoll()
        {
            if(PortConn == null) return("Error: not connected");

            int stb;
            string reply;
            string str = "STB: ";
            reply = Query("*STB?");
            if(! reply.StartsWith("Error"))
            {
                try
                {
                    stb=int.Parse(reply);
                }
                catch
                {
                    stb=0;
                }
            }
            else
            {
                stb = 0;
            }
            if((stb & (1<<0)) !=0 ) str += "B0 "; else str += "-- ";
            if((stb & (1<<1)) !=0 ) str += "B1 "; else str += "-- ";
            if((stb & (1<<2)) !=0 ) str += "B2 "; else str += "-- ";
            if((stb & (1<<3)) !=0 ) str += "B3 "; else str += "-- ";
            if((stb & (1<<4)) !=0 ) str += "MAV "; else str += "--- ";
            if((stb & (1<<5)) !=0 ) str += "ESR "; else str += "--- ";
            if((stb & (1<<6)) !=0 ) str += "RQS "; else str += "--- ";
            if((stb & (1<<7)) !=0 ) str += "B7 "; else str += "-- ";
            str += ":";
            return(str);
        }
        #endregion
        #region GPIB Functions

        /// <summary>
        /// The GPIB-only operations all return this error on connections that are not GPIB.
        /// </summary>
        public virtual string DeviceClear ()
        {
            // for future use
            return("Error: not GPIB");
        }
        public virtual string InterfaceClear()
        {
            // for future use
            return("Error: not GPIB");
        }
        public virtual string Status()
        {
            // for future use
            return("Error: not GPIB");
        }
        public virtual string Trigger()
        {
            // for future use
            return("Error: not GPIB");
        }
        #endregion
    }
}
