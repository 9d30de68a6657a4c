// Stand-in for the NI-488.2 GPIB driver (a vendor library that no registry serves).
// Board 0 exists only when the setting NI4882_STANDIN=host:port is set; it is system
// controller with one listener at primary address 1, whose I/O goes over TCP, one line per
// message, to the amplifier stand-in at that address. Without the setting, every Board
// throws ArgumentException, as on a PC with no GPIB board.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace NationalInstruments
{
    /// <summary>
    /// Imitates the NI-488.2 .NET classes over TCP. A Device sends each Write as one text line and
    /// counts it as outstanding; Drain later collects one reply per outstanding write and queues
    /// any reply that is more than a bare newline. ReadString, SerialPoll, Clear and both status
    /// calls read that queue. Board.srq is static, so every Device and Board in the process shares
    /// one service-request flag, and Board.WaitForSrq polls it.
    /// </summary>
    public class ExceptionBase : Exception
    {
        public ExceptionBase(string message) : base(message) { }
    }
}

namespace NationalInstruments.NI4882
{
    public enum TimeoutValue { None, T1s, T10s }

    public enum EndOfStringComparison { Byte7Bit, Byte8Bit }

    [Flags]
    public enum GpibStatusFlags
    {
        None = 0,
        DeviceClear = 0x1,
        DeviceTrigger = 0x2,
        Listener = 0x4,
        Talker = 0x8,
        Attention = 0x10,
        ControllerInCharge = 0x20,
        Remote = 0x40,
        Lockout = 0x80,
        IOComplete = 0x100,
        DeviceServiceRequest = 0x800,
        Rqs = 0x800,
        ServiceRequest = 0x1000,
        End = 0x2000,
        Timeout = 0x4000,
        Error = 0x8000
    }

    [Flags]
    public enum SerialPollFlags
    {
        None = 0,
        Condition0 = 0x1,
        Condition1 = 0x2,
        Condition2 = 0x4,
        Condition3 = 0x8,
        Condition = 0x8,
        MessagePresent = 0x10,
        MAV = 0x10,
        EventStatus = 0x20,
        ESR = 0x20,
        MasterSummary = 0x40,
        RQS = 0x40,
        Condition7 = 0x80
    }

    public class GpibException : ExceptionBase
    {
        public GpibException(string message) : base(message) { }
    }

    public class Address
    {
        public Address(byte primaryAddress) { PrimaryAddress = primaryAddress; }
        public Address(int primaryAddress) : this((byte)primaryAddress) { }
        public byte PrimaryAddress { get; }
    }

    public class AddressCollection : IEnumerable
    {
        private readonly List<Address> items = new List<Address>();
        internal void Add(Address a) { items.Add(a); }
        public int Count { get { return items.Count; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public class NotifyData
    {
        internal GpibStatusFlags ReenableMask;
        public object UserData { get; }
        internal NotifyData(object userData) { UserData = userData; }
        public void SetReenableMask(GpibStatusFlags mask) { ReenableMask = mask; }
    }

    public delegate void NotifyCallback(object sender, NotifyData notifyData);

    public abstract class GpibInterface : IDisposable
    {
        public const int StandInAddress = 1;
        public TimeoutValue IOTimeout { get; set; } = TimeoutValue.T10s;
        public byte EndOfStringCharacter { get; set; }
        public EndOfStringComparison EndOfStringComparison { get; set; }
        public bool TerminateReadOnEndOfString { get; set; }
        public bool SetEndOnWrite { get; set; }
        protected bool disposed;

        protected static string[] Setting()
        {
            string s = Environment.GetEnvironmentVariable("NI4882_STANDIN");
            return string.IsNullOrEmpty(s) ? null : s.Split(':');
        }

        protected int TimeoutMs
        {
            get
            {
                switch (IOTimeout)
                {
                    case TimeoutValue.None: return 0;
                    case TimeoutValue.T1s: return 1000;
                    default: return 10000;
                }
            }
        }

        public virtual void Dispose() { disposed = true; }
    }

    public class Board : GpibInterface
    {
        internal static bool srq;

        public Board(int boardNumber)
        {
            if (boardNumber != 0 || Setting() == null)
                throw new ArgumentException("The input handle is invalid or out of range");
        }

        public bool IsSystemController { get { return true; } }

        /// <summary>
        /// Does nothing in this stub, whereas the NI driver pulses the interface-clear line to
        /// reset the bus.
        /// </summary>
        public void SendInterfaceClear() { }

        public AddressCollection FindListeners()
        {
            var list = new AddressCollection();
            list.Add(new Address(StandInAddress));
            return list;
        }

        public GpibStatusFlags GetCurrentStatus()
        {
            return GpibStatusFlags.ControllerInCharge | GpibStatusFlags.IOComplete | (srq ? GpibStatusFlags.ServiceRequest : 0);
        }

        public void ParallelPollConfigure(Address address, int pollLine, int options) { }

        public void ParallelPollUnconfigure() { }

        public void SendCommands(byte[] commands) { }

        public bool WaitForSrq()
        {
            int waited = 0;
            while (!srq && waited < TimeoutMs) { Thread.Sleep(10); waited += 10; }
            if (!srq) throw new GpibException("Time limit exceeded to complete operation.");
            return true;
        }
    }

    public class Device : GpibInterface
    {
        private TcpClient client;
        private NetworkStream stream;
        private int outstanding;
        private readonly Queue<byte[]> replies = new Queue<byte[]>();
        private NotifyCallback notify;
        private object notifyData;

        public Device(int boardNumber, byte primaryAddress)
        {
            new Board(boardNumber);
            if (primaryAddress != StandInAddress)
                throw new GpibException("No Listeners on the GPIB");
            string[] s = Setting();
            client = new TcpClient(s[0], int.Parse(s[1]));
            stream = client.GetStream();
            PrimaryAddress = primaryAddress;
            Send("@GPIB");
        }

        public byte PrimaryAddress { get; }
        public int DefaultBufferSize { get; set; }

        private void Send(string line)
        {
            if (disposed) throw new GpibException("Driver Error");
            if (!line.EndsWith("\n")) line += "\n";
            byte[] b = Encoding.ASCII.GetBytes(line);
            stream.Write(b, 0, b.Length);
        }

        // Reads one reply: up to a '\n' with nothing more pending behind it.
        private byte[] Receive(int timeoutMs)
        {
            var data = new List<byte>();
            client.ReceiveTimeout = timeoutMs;
            try
            {
                do
                {
                    int b = stream.ReadByte();
                    if (b < 0) throw new GpibException("Driver Error");
                    data.Add((byte)b);
                } while (data[data.Count - 1] != '\n' || client.Available > 0);
            }
            catch (System.IO.IOException)
            {
                throw new GpibException("Time limit exceeded to complete operation.");
            }
            return data.ToArray();
        }

        // Moves every reply still on its way into the device's output queue.
        private void Drain()
        {
            while (outstanding > 0)
            {
                outstanding--;
                byte[] r = Receive(TimeoutMs);
                if (r.Length > 1) replies.Enqueue(r);   // a bare '\n': the command sent no message
            }
            Board.srq = replies.Count > 0;
        }

        public void Write(string data)
        {
            Drain();
            Send(data);
            outstanding++;
            if (notify != null)
                ThreadPool.QueueUserWorkItem(_ => notify(this, new NotifyData(notifyData)));
        }

        public byte[] ReadByteArray()
        {
            if (replies.Count == 0 && outstanding == 0)
                throw new GpibException("Time limit exceeded to complete operation.");
            Drain();
            byte[] r = replies.Dequeue();
            Board.srq = replies.Count > 0;
            return r;
        }

        public string ReadString()
        {
            return Encoding.ASCII.GetString(ReadByteArray());
        }

        public SerialPollFlags SerialPoll()
        {
            Drain();
            Send("*STB?");
            byte[] r = Receive(TimeoutMs);
            // In GPIB_MODE 1 the reply is framed: [length][checksum][data]['\n'].
            string stb = (r.Length == r[0] + 3 ? Encoding.ASCII.GetString(r, 2, r[0]) : Encoding.ASCII.GetString(r)).Trim();
            int value;
            int.TryParse(stb, out value);
            value &= ~(int)SerialPollFlags.MAV;
            if (replies.Count > 0) value |= (int)(SerialPollFlags.MAV | SerialPollFlags.RQS);
            return (SerialPollFlags)value;
        }

        public void Clear()
        {
            Drain();
            replies.Clear();
            Board.srq = false;
        }

        /// <summary>
        /// Only collects pending replies here, whereas the NI driver sends a group-execute-trigger
        /// to the device.
        /// </summary>
        public void Trigger() { Drain(); }

        public GpibStatusFlags GetCurrentStatus()
        {
            return GpibStatusFlags.ControllerInCharge | GpibStatusFlags.Remote | GpibStatusFlags.IOComplete |
                (replies.Count > 0 ? GpibStatusFlags.DeviceServiceRequest : 0);
        }

        public void BeginRead() { }

        public void AbortAsynchronousIO() { }

        /// <summary>
        /// The mask is ignored in this stub: the callback then runs on the thread pool after every
        /// Write, whereas the NI driver calls it only when a status bit in the mask is set.
        /// </summary>
        public void Notify(GpibStatusFlags mask, NotifyCallback callback, object userData)
        {
            notify = callback;
            notifyData = userData;
        }

        public override void Dispose()
        {
            if (!disposed && client != null) client.Close();
            base.Dispose();
        }
    }
}
