/*
 * Declares the device contracts: Connection works in command and reply strings, IPort moves raw
 * bytes with per-call timeouts and can be disposed, and both report how Open went as a ReturnCodes
 * value.
 */
using System;
using System.Collections.Generic;

namespace Sydelin
{
    public enum ReturnCodes
    {
        S_ERROR = 0,
        S_PART,
        S_FULL,
        /// <summary>
        /// S_OK has the same value as S_FULL, so a test for S_OK also accepts a full open.
        /// </summary>
        S_OK = S_FULL
    }

    public interface Connection
    {
        List<string> Enumerate();
        ReturnCodes Open(string device);
        bool Close();
        bool Attached();
        string Query(string str);
        string Command(string str);
        bool MessageAvailable { get; }
        bool Check(ref string error_message);
        bool Wait();
        void SerialPollEnable(bool enabled);
        string SerialPoll();
        string DeviceClear();
        string InterfaceClear();
        string Status();
        string Trigger();
    }

    public interface IPort : IDisposable
    {
        List<string> Enumerate();
        ReturnCodes Open(string deviceName);
        bool Close();
        bool Attached();
        bool Wait();
        void Flush();
        int Read(ref byte[] Data, int offset, int Length, int Timeout);
        bool Write(byte[] Data, int offset, int Length, int Timeout);
    }
}
