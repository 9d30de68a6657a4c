using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Net.NetworkInformation;
using System.Text;
using System.Threading;
using System.IO.Ports;
using System.Diagnostics;
using System.Windows.Forms;

namespace Sydelin
{
    public class Port_TCP : IPort, IDisposable
    {
        #region Attributes

        /// <summary>
        /// Fixed instrument port. Open ignores any port given in the device name.
        /// </summary>
        private const short TCP_PORT = 9761;
        private bool disposed = false;
        private IPAddress remote_address;
        private Socket skt;
        private char[] trimchars = new char[]{'\r','\n'};
        #endregion

        #region Constructors and destructors
        public Port_TCP()
        {

        }

        /// <summary>
        /// Both Dispose and the finalizer close the socket here on the first call. After that,
        /// disposed stays set and nothing more is done.
        /// </summary>
        protected void CleanUp(bool disposing)
        {
           if(!disposed)
            {
                Close();
            }
            disposed=true;
        }
        /// <summary>
        /// Skips cleanup during process shutdown.
        /// </summary>
        ~Port_TCP()
        {
            if (!Environment.HasShutdownStarted) CleanUp(false);
        }

        public void Dispose()
        {
            CleanUp(true);
            GC.SuppressFinalize(this);
        }

        #endregion
        #region Methods
        public void Debug(string s)
        {
            if(Globals.DebugOn)
            {
                string head = Thread.CurrentThread.Name;
                Console.WriteLine(head+":TCP:"+s);
            }
        }

        /// <summary>
        /// Completes a connect started by Enumerate on a callback thread and names the thread for
        /// debug output. EndConnect is called only when the socket already reports connected, and
        /// any exception goes only to the debug output.
        /// </summary>
        private void Port_TCP_connected(IAsyncResult ar)
        {
            try
            {
                if(Thread.CurrentThread.Name==null) Thread.CurrentThread.Name="TcpCallback";
                Socket s = (Socket)ar.AsyncState;
                if(s.Connected)
                {
                    if(s.RemoteEndPoint!=null)
                    {
                        Debug("Connected to "+s.RemoteEndPoint.ToString());
                    }
                    s.EndConnect(ar);
                }
            }
            catch(Exception x)
            {
                Debug(" exception "+ x.ToString());
            }
        }

        /// <summary>
        /// The 256-slot array is indexed by the last address byte, 1 to 254, so slots 0 and 255
        /// stay unused.
        /// </summary>
        public List<string> Enumerate()
        {
            List<string> dlist = new List<string>();
            Socket [] skt = new Socket [256];

            NetworkInterface [] ni=NetworkInterface.GetAllNetworkInterfaces();
            foreach(NetworkInterface n in ni)
            {
                if(n.OperationalStatus != OperationalStatus.Up)
                {
                    continue;
                }
                IPInterfaceProperties ips = n.GetIPProperties();
                IPAddress mask = new IPAddress(new byte [] {255,255,255,0});
                foreach(UnicastIPAddressInformation a in ips.UnicastAddresses)
                {
                    if(a.Address.AddressFamily == 
                        AddressFamily.InterNetworkV6)
                    {
                        continue;
                    }
                    if(! a.IPv4Mask.Equals(mask))
                    {
                        continue;
                    }
                    IPAddress ipaddr = a.Address;
                    Debug("Enumerate: Found net : "+n.Description+
                        " address :"+ipaddr.ToString()+
                        " mask : "+a.IPv4Mask.ToString());
                    byte [] addr_bytes = ipaddr.GetAddressBytes();
                    // Overwrites the last byte of the interface's own address to try each host
                    // from .1 to .254, including the local machine. A byte counter works here
                    // because the loop stops at 255.
                    for(byte ip =1; ip<255; ip++)
                    {
                        addr_bytes[3]=ip;
                        IPAddress ia = new  IPAddress (addr_bytes);
                        skt[ip]= new Socket (AddressFamily.InterNetwork, 
                            SocketType.Stream,
                            ProtocolType.Tcp );
                        skt[ip].BeginConnect(ia,TCP_PORT,Port_TCP_connected, skt[ip]);
                    }
                    // Hosts get 250 ms to accept. A connect still pending after that counts as
                    // absent, and its socket is closed below.
                    Thread.Sleep(250);
                    for(byte ip = 1; ip<255; ip++)
                    {
                        Socket s = skt[ip];
                        if(s.Connected)
                        {
                            if(s.RemoteEndPoint!=null)
                            {
                                dlist.Add("TCP_"+s.RemoteEndPoint.ToString());
                                Debug("Enumerate: Found connection " +
                                    s.RemoteEndPoint.ToString());
                            }
                        }
                        // Each probe socket is closed whether found or not, so a found device must
                        // later be reconnected through Open.
                        s.Close();
                    }
                }
            }
            Debug("Enumerate: done");
            return(dlist);
        }
        /// <summary>
        /// Closes any previous socket first, so one Port_TCP holds at most one connection. The name
        /// must start with "TCP_", and the text after it up to the first colon is parsed as the
        /// address. For example, "TCP_host:9761" yields host. Any failure, including a connect
        /// slower than 50 ms, closes the socket and returns S_ERROR.
        /// </summary>
        public ReturnCodes Open(string Device)
        {
            Debug("Open: "+Device);
            Close();
            int TIMEOUT = 50;
            try
            {
                if(! Device.StartsWith("TCP_")) return(ReturnCodes.S_ERROR);

                string AddrString = Device.Remove(0,4).Split(':')[0];
                remote_address=System.Net.IPAddress.Parse(AddrString);

                skt = new Socket(AddressFamily.InterNetwork,
                    SocketType.Stream,ProtocolType.Tcp);
                IPEndPoint remoteEP = new IPEndPoint(remote_address,TCP_PORT);

                // BeginConnect plus a wait on its handle bounds how long the connect may take.
                IAsyncResult result = skt.BeginConnect(remoteEP,null,null);

                bool success = result.AsyncWaitHandle.WaitOne(TIMEOUT, true);
                if(success)
                {
                    skt.EndConnect(result);
                }
                else
                {
                    skt.Close();
                    throw new Exception("connection timed out");
                }
                if(skt.Connected)
                {
                    Debug("Connected to "+AddrString+" port: "+TCP_PORT.ToString());
                }
                else
                {
                    Debug("Connection error "+AddrString);
                }
            }
            catch(Exception x)
            {
                Debug("Open: Failed: "+x.Message);
                Close();
                return(ReturnCodes.S_ERROR);
            }
            Debug("Open done");
            return(ReturnCodes.S_FULL);
        }
        /// <summary>
        /// Can be called when nothing is open, and always reports success.
        /// </summary>
        public bool Close()
        {
            Debug("Close:");
            if( skt != null)
            {
                // close device
                skt.Close();
            }
            remote_address=null;
            skt=null;

            Debug("Close: done");
            return(true);
        }
        public bool Attached()
        {
            if(skt!=null) return(skt.Connected);
            return(false);
        }
        #endregion
        #region port abstraction functions
        /// <summary>
        /// No flow control is checked over TCP, so this always reports ready.
        /// </summary>
        public bool Wait()
        {
            return(true);
        }        
        /// <summary>
        /// Drains buffered input in pieces of up to 128 bytes until Available reports nothing. The
        /// 1 ms receive timeout and the caught SocketException keep it from blocking on an idle
        /// socket.
        /// </summary>
        public void Flush()
        {
           if(skt!=null && skt.Connected)
            {
                byte [] Data = new byte [128];
                SocketFlags flags = SocketFlags.None;
                skt.ReceiveTimeout=1;
                int available;
                try
                {
                    do
                    {
                        available=skt.Available;
                        if(available >= 128) available=128;
                        if(available>0)
                            available=skt.Receive(Data,available,flags);
                    } while(available > 0);
                }
                catch (SocketException)
                {

                }
            }
       }
        /// <summary>
        /// Receives into Data from Offset to the end of the array, so Length does not limit the
        /// read. It keeps going while the last receive returned bytes, room is left, the byte after
        /// the data is nonzero and more data is available. It sleeps 10 ms after each piece unless
        /// the last byte is LF. It returns the byte count, or 0 when not connected or on any
        /// exception such as a receive timeout.
        /// </summary>
        public int Read(ref byte [] Data, int Offset, int Length, int Timeout)
        {
            try 
            {
                if(skt!=null && skt.Connected)
                {
                    skt.ReceiveTimeout=Timeout;
                    int ReadCount=0;
                    int rc;
                    do
                    {
                        rc = skt.Receive(Data,Offset+ReadCount,Data.Length-Offset-ReadCount,SocketFlags.None);
                        ReadCount +=  rc;
                        if(ReadCount < 1 || Data[Offset+ReadCount-1] != '\n') Thread.Sleep(10);
                    }
                    while(rc>0 && Offset+ReadCount < Data.Length && Data[Offset+ReadCount] !=0 && skt.Available>0);
                    Debug("Read: " + Encoding.ASCII.GetString(Data,Offset,ReadCount).Trim(trimchars));
                    return(ReadCount);
                }
                Debug("Read: Socket not connected");
            }
            catch(Exception x)
            {
                Debug("Read: Failed: "+x.ToString());
            }
            return(0);
        }
        /// <summary>
        /// Rejects null data or a Length longer than the array, then sends in one call with the
        /// given send timeout. A short send, a missing socket or any exception returns false.
        /// </summary>
        public bool Write(byte [] Data, int Offset, int Length, int Timeout)
        {
            try
            {
                if(Data==null || Data.Length < Length)
                {
                    Debug("Write: Bad Data");
                    return(false);
                }
                if(skt!=null && skt.Connected)
                {
                    skt.SendTimeout=Timeout;
                    int WriteCount=skt.Send(Data,Offset,Length,SocketFlags.None);
                    if(WriteCount==Length)
                    {
                        Debug("Write: "+Encoding.ASCII.GetString(Data).Trim(trimchars));
                        return(true);
                    }
                    Debug("Write: Short write: " + WriteCount + " of " + Length);
                }
                else
                {
                    Debug("Write: Socket not connected");
                }
            }
            catch(Exception x)
            {
                Debug("Write: Failed: "+x.ToString());
            }
            return(false);
        }
        #endregion
    }
}
