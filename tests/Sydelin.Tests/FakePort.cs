/*
 * Replaces the IPort inside a Connection_Default so that its framing can be checked byte for byte:
 * writes are appended to Written, reads drain Incoming, and Unplugged makes reads throw. Tests
 * queue the whole reply with Feed before making the call, because reads never wait for more data.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace Sydelin.Tests
{
    /// <summary>An IPort that records what is written and plays back queued bytes; an empty queue reads as a timeout.</summary>
    class FakePort : IPort
    {
        public List<byte> Written = new List<byte>();
        public Queue<byte> Incoming = new Queue<byte>();
        public bool Unplugged;   // Read throws, as a port whose device has gone
        public List<string> Enumerate() { return new List<string>(); }
        public ReturnCodes Open(string deviceName) { return ReturnCodes.S_FULL; }
        public bool Close() { return true; }
        public bool Attached() { return true; }
        public bool Wait() { return true; }
        public void Flush() { }
        public int Read(ref byte[] Data, int offset, int Length, int Timeout)
        {
            if (Unplugged) throw new System.IO.IOException("device gone");
            // Copies at most Length bytes and returns how many; if the queue runs out partway
            // through a frame, the connection sees part of a reply followed by silence.
            int n = 0;
            while (n < Length && Incoming.Count > 0) Data[offset + n++] = Incoming.Dequeue();
            return n;
        }
        public bool Write(byte[] Data, int offset, int Length, int Timeout) { Written.AddRange(Data.Skip(offset).Take(Length)); return true; }
        public void Dispose() { }

        public void Feed(params byte[] bytes) { foreach (byte b in bytes) Incoming.Enqueue(b); }

        public static T Attach<T>(T conn, FakePort port) where T : Connection_Default
        {
            // Sets Connection_Default's private PortConn field, so the connection under test uses
            // the fake without Open being called.
            typeof(Connection_Default).GetField("PortConn", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(conn, port);
            return conn;
        }

        /// <summary>"0F 0F 04" as bytes.</summary>
        public static byte[] Hex(string s)
        {
            // Splits on spaces and parses each piece as hex, so an empty string gives an empty
            // array.
            return s.Split(new[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries).Select(x => System.Convert.ToByte(x, 16)).ToArray();
        }
    }
}
