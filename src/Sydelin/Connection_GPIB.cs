/*
 * Talks to instruments over GPIB through the NI-488.2 library as one Connection implementation: it
 * scans boards and their listeners, opens a board and address, sends commands and queries, and
 * reads status and error registers. Device identifiers flow as "GPIB.<board>" or
 * "GPIB.<board>.<address>" strings from Enumerate into Open, which opens the board through
 * TryAdaptor, creates the Device and probes it with GPIB_MODE?. Bus operations after construction
 * take a shared SpinLock with a timed TryEnter, and most methods report failure as a string
 * beginning "Error" or as false rather than throwing. Query works out whether replies carry a
 * length byte and checksum, and both Query and Command check and strip that framing.
 * SerialPollEnable switches Wait from polling the status byte to blocking on SRQ, and registers a
 * notify callback that refreshes the shared poll flags.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32.SafeHandles;
using NationalInstruments.NI4882;
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace Sydelin
{
    internal class Connection_GPIB : Connection_Default, Connection, IDisposable
    {
        /// <summary>
        /// Instrument handle at the chosen primary address; Attached and the I/O methods treat the
        /// connection as open only when both this and GpibBoard are non-null.
        /// </summary>
        Device GpibDevice;
        /// <summary>
        /// Board handle opened by TryAdaptor; it receives interface clear, SRQ waits and
        /// parallel-poll configuration, and it is disposed before any reopen and in Close.
        /// </summary>
        Board GpibBoard;
        /// <summary>
        /// Board number recorded by TryAdaptor and passed to the Device constructor in Open.
        /// </summary>
        int GpibBoardIndex;
        /// <summary>
        /// Serialises bus access between caller threads and the notify callback. It is taken with
        /// TryEnter and locktimeout instead of blocking, and a SpinLock is not reentrant, so a
        /// method must release it before calling another method here that takes it, as Open does
        /// before Query.
        /// </summary>
        SpinLock GpibAccess;
        /// <summary>
        /// Most recent status byte; Command, Wait, Check, MessageAvailable and SerialPollService
        /// all write it, so it reflects whichever ran last.
        /// </summary>
        SerialPollFlags PollFlags;
        string message;
        SafeWaitHandle[] seenSrq;

        /// <summary>
        /// True when replies are framed as length byte, checksum byte, data and one final byte; set
        /// only by Query when the command text contains GPIB_MODE, then applied by both Query and
        /// Command to every later reply.
        /// </summary>
        bool gpib_checksize;

        /// <summary>
        /// Turns a raw reply into one display line: LF characters at either end are trimmed and any
        /// CR or LF left inside becomes a backslash plus r or n, so "1,2" followed by CR LF comes
        /// back as 1,2 followed by a literal backslash and r.
        /// </summary>
        string formatstr(string str) {
            return str.Trim('\n').Replace("\n", @"\n").Replace("\r", @"\r");
        }

        /// <summary>
        /// Reverse of formatstr for outgoing text: the typed two-character escapes for LF and CR
        /// become the real bytes, which is how verbatim strings such as @"*ESR?\n" in Check end
        /// with an actual LF.
        /// </summary>
        string unformatstr(string str) {
            var tmp = str.Replace(@"\n", "\n").Replace(@"\r", "\r");
            if (tmp.Last() != '\n') {
            }
            return tmp;
        }

        /// <summary>
        /// Prints only when Globals.DebugOn; each line starts with the current thread name, which
        /// concatenates as empty for an unnamed thread, followed by the connection name ":GPIB:".
        /// </summary>
        protected override void Debug(string s) {
            if (Globals.DebugOn) {
                var thread = Thread.CurrentThread.Name;
                Console.WriteLine(thread + name + s);
            }
        }

        /// <summary>
        /// Probes the library and board 0 by constructing a Board and disposing it at once;
        /// ArgumentException and TypeInitializationException are only logged, while a GpibException
        /// is shown to the user in a message box.
        /// </summary>
        void load() {
            try {
                var gpibAdaptor = new Board(0);
                gpibAdaptor.Dispose();
            }
            catch (ArgumentException ex) {
                Debug("load: Library not found: " + ex.Message);
            }
            catch (TypeInitializationException ex) {
                Debug("load: Adaptor not found: " + ex.Message);
            }
            catch (GpibException ex) {
                Interaction.MsgBox("Failure initialising GPIB: " + ex.Message);
            }
        }



        /// <summary>
        /// Set by SerialPollEnable; when true, Wait blocks on the board's SRQ line instead of
        /// polling the status byte in a loop.
        /// </summary>
        bool waitSrq = false;
        /// <summary>
        /// Milliseconds each TryEnter on GpibAccess waits before the caller gives up with "device
        /// in use", false or a silent return.
        /// </summary>
        int locktimeout = 1000;
        /// <summary>
        /// The constructor does not let an exception escape: load handles the expected ones and
        /// anything else is logged here, so a missing GPIB stack only leaves the object unable to
        /// open.
        /// </summary>
        public Connection_GPIB() {
            name = ":GPIB:";
            try {
                load();
            }
            catch (Exception ex) {
                Debug("load: failure: " + ex.Message);
            }

        }

        /// <summary>
        /// Scans board indexes 0 to 10 while holding GpibAccess. It returns "GPIB.&lt;board&gt;:
        /// Interface" for each board that is system controller, plus
        /// "GPIB.&lt;board&gt;.&lt;address&gt;" for each listener found on it. A board that throws
        /// after its Interface entry was added keeps that entry.
        /// </summary>
        List<string> GetDevices() {
            var devices = new List<string>();

            Debug("Enumerate:");


            // Enumerate restores the default cursor once device probing is finished.
            Cursor.Current = Cursors.WaitCursor;

            bool locked = false;
            // If the lock is not had within locktimeout, the scan is skipped and an empty list is
            // returned.
            GpibAccess.TryEnter(locktimeout, ref locked);

            if (!locked) {
                Debug("Enumerate: lock failed");
                Debug("Enumerate done");
                return devices;
            }

            for (int adaptorIndex = 0; adaptorIndex <= 10; adaptorIndex++) {
                Board gpibAdaptor = null;
                try {
                    try {
                        // An ArgumentException from the constructor marks the first index with no
                        // board, so the loop ends there.
                        gpibAdaptor = new Board(adaptorIndex);

                    }
                    catch (ArgumentException ex) {
                        // No more adaptor
                        break;
                    }

                    // Interface clear is sent before the controller check; a board that is not
                    // system controller throws, is disposed in the catch and adds no entry.
                    gpibAdaptor.SendInterfaceClear();

                    if (gpibAdaptor.IsSystemController == false) {
                        throw new Exception("Could not get CIC status");
                    }

                    devices.Add("GPIB." + adaptorIndex.ToString() + ": Interface");
                    Debug("Enumerate: found board: " + adaptorIndex.ToString());



                    // An empty listener result is turned into an exception so it gets logged,
                    // while the board's Interface entry stays in the list.
                    var addresses = gpibAdaptor.FindListeners();

                    if (addresses.Count > 0) {
                        foreach (Address address in addresses) {
                            // Example: board 0 with listeners at addresses 5 and 22 yields
                            // "GPIB.0: Interface", "GPIB.0.5" and "GPIB.0.22".
                            devices.Add("GPIB." + adaptorIndex.ToString() + "." + address.PrimaryAddress.ToString());
                        }
                    }
                    else {
                        throw new Exception("No devices found");
                    }
                    gpibAdaptor.Dispose();


                }
                catch (Exception ex) {
                    Debug("Exception: " + ex.Message);
                    gpibAdaptor?.Dispose();
                    // Exceptions are told apart only by message text: a bus error moves on to the
                    // next board index, the invalid-handle message ends the scan, and any other
                    // exception also moves on.
                    if (ex.Message == "GPIB bus error") {
                        // this error happens when no other devices are present
                    }
                    else if (ex.Message == "The input handle is invalid or out of range") {
                        // no more adaptors - this is as good a way as any to detect the end
                        break;
                    }
                }
            }
            // locked is true whenever this point is reached, because the lock-failure case
            // returned earlier; the lock must be free before Enumerate calls Open on each entry.
            if (locked) {
                GpibAccess.Exit();
                locked = false;
            }

            return devices;


        }
        /// <summary>
        /// Turns GetDevices output into display strings. Interface entries pass through unchanged;
        /// each address entry is opened, must answer "*TST?" with exactly "1", and is then listed
        /// as the identifier, ": " and its *IDN? reply, for example "GPIB.0.5: " followed by the
        /// identity text. Entries that fail to open or fail the self-test are dropped.
        /// </summary>
        public override List<string> Enumerate() {
            var devices = GetDevices();
            var count = 0;
            string str;
            var ret = new List<string>();

            foreach (string device in devices) {
                if (!device.EndsWith(": Interface")) {
                    // Open takes GpibAccess itself, which GetDevices has released; only S_FULL,
                    // reached once the device answered GPIB_MODE?, goes on to the self-test.
                    var res = Open(device);
                    if (res != ReturnCodes.S_FULL)
                        continue;
                    if (Attached() == false)
                        continue;
                    // The GPIB_MODE? query inside Open has already set gpib_checksize, so this
                    // self-test reply is unwrapped from any length and checksum framing before the
                    // comparison with "1".
                    if (Query("*TST?") != "1") {
                        Close();
                        continue;
                    }


                    var idn = Query("*IDN?");
                    if (idn.StartsWith("Error")) {
                        continue;
                    }
                    str = device + ": " + idn;
                    // Closing after each successful probe leaves the connection closed when
                    // enumeration ends.
                    Close();
                }
                else {
                    str = device;

                }
                ret.Add(str);
                Debug("Enumerate: found device: " + str);
                count++;
            }

            Cursor.Current = Cursors.Default;

            Debug("Enumerate done");
            return ret;
        }

        /// <summary>
        /// Replaces any open board and device with a new Board at adaptorIndex, sends interface
        /// clear and requires system-controller status. On success it sets the read timeout and
        /// end-of-string rules and returns true; any exception is logged and gives false, and
        /// GpibBoardIndex is updated in both cases.
        /// </summary>
        bool TryAdaptor(int adaptorIndex) {

            try {
                Cursor.Current = Cursors.WaitCursor;
                // The previous handles are disposed first so switching adaptor does not leave the
                // old board or device open.
                if (GpibBoard is not null)
                    GpibBoard.Dispose();
                GpibBoard = null;
                if (GpibDevice is not null)
                    GpibDevice.Dispose();
                GpibDevice = null;


                GpibBoard = new Board(adaptorIndex);
                GpibBoard.SendInterfaceClear();

                if (GpibBoard.IsSystemController == false) {
                    throw new Exception("Could not get CIC status");
                }
                // Reads on the board stop at a LF end-of-string byte and time out after 1 s; the
                // device handle made in Open gets matching end-of-string settings of its own.
                GpibBoard.IOTimeout = TimeoutValue.T1s;
                GpibBoard.EndOfStringCharacter = (byte)'\n';
                GpibBoard.SetEndOnWrite = false;
                GpibBoard.TerminateReadOnEndOfString = true;
                GpibBoardIndex = adaptorIndex;
                Cursor.Current = Cursors.Default;
                return true;
            }
            catch (Exception ex) {
                Debug("TryAdaptor: failure: " + ex.Message);
                GpibBoardIndex = adaptorIndex;
                Cursor.Current = Cursors.Default;
                return false;
            }
        }

        /// <summary>
        /// Callback registered by SerialPollEnable for DeviceServiceRequest and invoked by the
        /// driver. It refreshes PollFlags with a serial poll, and does nothing if either handle is
        /// gone or the lock stays busy past locktimeout.
        /// </summary>
        private void SerialPollService(object sender, NotifyData notifyData) {
            if (GpibDevice is null || GpibBoard is null)
                return;

            bool locked = false;
            GpibAccess.TryEnter(locktimeout, ref locked);
            if (!locked)
                return;
            PollFlags = GpibDevice.SerialPoll();
            GpibAccess.Exit();


        }

        /// <summary>
        /// Device strings come from Enumerate: "GPIB.0" opens only the board and returns S_PART,
        /// while "GPIB.0.5" also creates a Device at primary address 5 and returns S_FULL once
        /// GPIB_MODE? answers without an "Error" prefix. The board number is parsed before the try
        /// block, so a string without a numeric second field throws to the caller rather than
        /// returning S_ERROR.
        /// </summary>
        public override ReturnCodes Open(string device) {
            var dev = device.Split('.');
            var adaptorIndex = Convert.ToInt32(dev[1]);
            bool locked = false;

            try {
                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    Debug("Open: lock failed");
                    return ReturnCodes.S_ERROR;
                }

                if (TryAdaptor(adaptorIndex) == true) {

                    if (dev.Length == 3) {
                        var deviceIndex = Convert.ToInt32(dev[2]);
                        // ReadByteArray reads up to the 0x2000-byte default buffer size, and the
                        // device gets the same LF end-of-string rule as the board with a full
                        // 8-bit byte comparison.
                        GpibDevice = new Device(GpibBoardIndex, (byte)deviceIndex)
                        {
                            IOTimeout = TimeoutValue.T1s,
                            DefaultBufferSize = 0x2000
                        };
                        GpibDevice.EndOfStringCharacter = Convert.ToByte('\n');
                        GpibDevice.EndOfStringComparison = EndOfStringComparison.Byte8Bit;
                        GpibDevice.TerminateReadOnEndOfString = (true);

                        GpibDevice.BeginRead();
                        GpibDevice.AbortAsynchronousIO();

                        // The lock is released before Query, which takes GpibAccess itself; the
                        // GPIB_MODE? reply also decides gpib_checksize for all later traffic.
                        GpibAccess.Exit();

                        var s = Query(@"GPIB_MODE?");
                        if (s.StartsWith("Error"))
                        {
                            Debug("Open: Query failed");
                            return ReturnCodes.S_ERROR;
                        }
                        Debug("Open: ok");
                        return ReturnCodes.S_FULL;
                    }
                    else {
                        // Board-only connection: Attached stays false because GpibDevice is null,
                        // so the I/O methods answer "Error: not connected".
                        GpibAccess.Exit();
                        Debug("Open: part");
                        return ReturnCodes.S_PART;
                    }


                }
                else {
                    GpibAccess.Exit();
                    Debug("Open: error");
                    return ReturnCodes.S_ERROR;
                }
            }
            catch (Exception ex) {
                if (locked) {
                    GpibAccess.Exit();
                    locked = false;
                }
                Debug("Open: error" + ex.Message);
                return ReturnCodes.S_ERROR;
            }
        }

        /// <summary>
        /// A board-only open that returned S_PART does not count as attached; both handles must
        /// exist.
        /// </summary>
        public override bool Attached() {
            if (GpibDevice is not null && GpibBoard is not null)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Disposes the device before the board and clears both fields whether or not the lock was
        /// had within locktimeout, then returns true.
        /// </summary>
        public override bool Close() {
            Debug("Close");
            bool locked = false;
            GpibAccess.TryEnter(locktimeout, ref locked);

            if (GpibDevice is not null)
                GpibDevice.Dispose();
            GpibDevice = null;

            if (GpibBoard is not null)
                GpibBoard.Dispose();
            GpibBoard = null;
            if (locked)
                GpibAccess.Exit();

            Debug("Close done");
            return true;
        }

        /// <summary>
        /// Cleanup from both Dispose overloads goes through Close.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                Close();
            }
        }

        public override void Dispose() {
            Dispose(true);
        }

        /// <summary>
        /// Writes str and reads one reply under GpibAccess, returning the reply in formatstr form,
        /// or a string starting "Error: " on any failure, which Open and Enumerate test with
        /// StartsWith("Error"). When gpib_checksize is set the reply's length and checksum are
        /// verified and the two leading framing bytes removed.
        /// </summary>
        public override string Query(string str) {
            var resp = "";
            bool locked = false;
            var rets = 0;
            // These bytes show up only in the error dump, when the failure happens before
            // ReadByteArray replaces them.
            byte[] ret = { 0x01, 0x00, 0x0A };

            if (string.IsNullOrEmpty(str)) {
                Debug("Query: Error: empty string");
                return "Error: empty string";
            }

            try {
                if (GpibDevice is null || GpibBoard is null) {
                    Debug("Query: unconnected");
                    return "Error: not connected";
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    Debug("Query: lock failed");
                    return "Error: device in use";
                }


                // Commands starting with "help" wait for their reply with no I/O timeout; every
                // other command gets 1 s.
                if (str.StartsWith("help")) {
                    GpibDevice.IOTimeout = TimeoutValue.None;
                }
                else {
                    GpibDevice.IOTimeout = TimeoutValue.T1s;
                }

                // unformatstr turns a typed backslash-n into a real LF byte before the write.
                GpibDevice.Write(unformatstr(str));

                ret = GpibDevice.ReadByteArray();


                // check if this is GPIB mode (because it firstly leaves the mode unchanged)
                // then we don't know anything about GPIB checksum state
                if (str.ToUpper().Contains(@"GPIB_MODE"))
                {
                    // For a GPIB_MODE query the mode is inferred from this reply's size: 28 or 2
                    // bytes means unframed and any other size means framed. A set command
                    // containing '1' turns framing on, otherwise one containing '0' turns it off,
                    // and the new flag already applies to this same reply below.
                    if (str.Contains(@"?")) {
                        // a query ==> see what the return count is
                        if (ret.Count() == 28 | ret.Count() == 2)
                        {
                            // GPIB not checksum
                            gpib_checksize = false;
                        }
                        else {
                            // GPIB checksum
                            gpib_checksize = true;
                        }
                    }
                    else if (str.Contains(@"1")) {
                        gpib_checksize = true;
                    }
                    else if (str.Contains(@"0")) {
                        gpib_checksize = false;

                    }
                }


                // Framed layout: byte 0 is the data length N, byte 1 a checksum, then N data bytes
                // and one final byte, so the total must be N + 3. Example: {3, 38, 'a', 'b', 'c',
                // LF} has 6 bytes; the loop sums indexes 2 to 4 (97 + 98 + 99 = 294), 294 & 0xFF =
                // 38 matches byte 1, and Substring(2) plus formatstr give "abc".
                if (gpib_checksize) {
                    // Check for valid block replay
                    // total bytes - block replay len - 3 (1 for block len byte 2 for rfcom checksum byte)
                    var len_err = ret.Count() - ret[0] - 3;
                    if (len_err < 0) {
                        throw new Exception("Bytes lost in transmission");
                    }
                    else if (len_err > 0) {
                        throw new Exception("Extra Bytes received");
                    }

                    // check checksum
                    for (int len = 2, b = ret.Count() - 2; len <= b; len++)
                        rets += ret[len];
                    if (!((rets & 0xFF) == ret[1])) {
                        throw new Exception("Checksum mismatch");
                    }
                    // return just the data
                    resp = Encoding.ASCII.GetString(ret).Substring(2);
                }
                else {
                    // return everything including checksum
                    resp = Encoding.ASCII.GetString(ret);
                }
                // formatstr trims LF at both ends and escapes inner CR and LF, so a multi-line
                // reply comes back as one line.
                resp = formatstr(resp);

                GpibAccess.Exit();
                return resp;
            }
            catch (Exception ex) {
                // Interface clear resets the bus after any failure; an error from it is ignored so
                // the original message is still what gets reported.
                try {
                    if (GpibBoard is not null) {
                        GpibBoard.SendInterfaceClear();
                    }
                }
                catch {
                }
                if (locked) {
                    GpibAccess.Exit();
                    locked = false;
                }
                Debug("Query: send: " + str);
                Debug("Query: error:" + ex.Message);
                string ret_ascii = "";
                // Bytes from 33 to 127 are logged as characters and all others as space-padded
                // decimals, so a trailing LF shows as " 10 " and the framing bytes stay visible.
                for (int i = 0, rb = ret.Count(); i < rb; i++) {
                    if ((ret[i]) > 32 & (ret[i]) < 128)
                        ret_ascii += Encoding.ASCII.GetString(ret, i, 1);
                    else
                        ret_ascii = ret_ascii + " " + ret[i].ToString() + " ";
                }
                Debug("Rx Bytes: " + ret.Count().ToString() + " Len byte: " + (ret.Length > 0 ? ret[0].ToString() : "") + " Checksum: " + (ret.Length > 1 ? ret[1].ToString() : "") + " Bytes: " + ret_ascii);
                return "Error: " + ex.Message;
            }
        }
        /// <summary>
        /// Sends str without waiting for a particular reply: after a 1 ms pause it serial polls,
        /// and only if MAV is set does it read and unwrap a reply as Query does. It returns "" when
        /// nothing was queued, the reply text otherwise, or "Error: " plus the message on failure;
        /// unlike Query it never changes gpib_checksize.
        /// </summary>
        public override string Command(string str) {
            bool locked = false;
            var resps = "";
            try {
                if (GpibDevice is null || GpibBoard is null) {
                    Debug("Command: unconnected");
                    return "Error: not connected";
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    Debug("Command: lock failed");
                    return "Error: device in use";
                }

                Debug("Command: send: " + str);

                GpibDevice.Write(unformatstr(str));

                Thread.Sleep(1);
                // this ensures execution
                PollFlags = GpibDevice.SerialPoll();

                if ((PollFlags & SerialPollFlags.MAV) != 0) {
                    var resp = GpibDevice.ReadByteArray();
                    if (gpib_checksize) {
                        // Check for valid block replay
                        // total bytes - block replay len - 3 (1 for block len byte 2 for rfcom checksum byte)
                        var len_err = resp.Count() - resp[0] - 3;
                        if (len_err < 0) {
                            throw new Exception("Bytes lost in transmission");
                        }
                        else if (len_err > 0) {
                            throw new Exception("Extra Bytes received");
                        }


                        // check checksum
                        int rets = 0;
                        for (int len = 2, b = resp.Count() - 2; len <= b; len++)
                            rets += resp[len];
                        if (!((rets & 0xFF) == resp[1])) {
                            throw new Exception("Checksum mismatch");
                        }
                        // return just the data
                        resps = Encoding.ASCII.GetString(resp).Substring(2);
                    }
                    else {
                        // return just the data
                        resps = Encoding.ASCII.GetString(resp);
                    }
                    resps = formatstr(resps);
                    Debug("Command: recv: " + resps);
                }
                GpibAccess.Exit();
                return resps;
            }
            catch (Exception ex) {
                if (locked) {
                    GpibAccess.Exit();
                    locked = false;
                }
                Debug("Command: error: " + ex.Message);
                return "Error: " + ex.Message;
            }
        }

        /// <summary>
        /// Sends a device clear to the addressed instrument only; returns "" on success or an
        /// "Error: " string.
        /// </summary>
        public override string DeviceClear() {
            bool locked = false;
            try {
                if (GpibDevice is null || GpibBoard is null) {
                    Debug("DeviceClear: unconnected");
                    return "Error: not connected";
                }
                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    Debug("DeviceClear: lock failed");
                    return "Error: device in use";
                }

                GpibDevice.Clear();
                GpibAccess.Exit();
            }
            catch (Exception ex) {
                if (locked)
                    GpibAccess.Exit();
                Debug("DeviceClear: error: " + ex.Message);
                return "Error: " + ex.Message;
            }

            return "";
        }
        /// <summary>
        /// Sends interface clear on the whole board, where DeviceClear addresses one instrument; it
        /// still needs an open device, and its log lines reuse the DeviceClear prefix.
        /// </summary>
        public override string InterfaceClear() {
            bool locked = false;

            try {
                if (GpibDevice is null || GpibBoard is null) {
                    Debug("DeviceClear: unconnected");
                    return "Error: not connected";
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    Debug("DeviceClear: lock failed");
                    return "Error: device in use";
                }

                GpibBoard.SendInterfaceClear();
                GpibAccess.Exit();
            }
            catch (Exception ex) {
                if (locked)
                    GpibAccess.Exit();
                Debug("DeviceClear: error: " + ex.Message);
                return "Error: " + ex.Message;
            }

            return "";
        }


        /// <summary>
        /// Returns one line of fixed-width columns built from the current status, each column
        /// either its label or a single dot padded with spaces to the label's width, for example
        /// "ATN " or ".   ", so successive lines align. The lock is released before formatting
        /// because only the status read touches the bus.
        /// </summary>
        public override string Status() {
            GpibStatusFlags status;
            var output = "";
            bool locked = false;


            if (GpibBoard is null)
                return "Error: No Adaptor";

            try {
                if (GpibDevice is null || GpibBoard is null) {
                    return "Error: not connected";
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    return "Error: device in use";
                }

                if (GpibDevice is null) {
                    if (GpibBoard is not null)
                        status = GpibBoard.GetCurrentStatus();
                    else
                        status = 0;
                }
                else
                    status = GpibDevice.GetCurrentStatus();

                GpibAccess.Exit();

                if ((status & GpibStatusFlags.Attention) != 0)
                    output += "ATN ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.ControllerInCharge) != 0)
                    output += "CIC ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.DeviceClear) != 0)
                    output += "DCL ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.DeviceServiceRequest) != 0)
                    output += "DSRQ ";
                else
                    output += ".    ";
                if ((status & GpibStatusFlags.DeviceTrigger) != 0)
                    output += "TRIG ";
                else
                    output += ".    ";
                if ((status & GpibStatusFlags.End) != 0)
                    output += "END ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.Error) != 0)
                    output += "ERR ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.IOComplete) != 0)
                    output += "IOC ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.Listener) != 0)
                    output += "LAD ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.Lockout) != 0)
                    output += "LOC ";
                else
                    output += ".   ";
                if ((status & 0) != 0)
                    output += "NONE ";
                else
                    output += ".    ";
                if ((status & GpibStatusFlags.Remote) != 0)
                    output += "REM ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.ServiceRequest) != 0)
                    output += "SRQ ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.Talker) != 0)
                    output += "TAD ";
                else
                    output += ".   ";
                if ((status & GpibStatusFlags.Timeout) != 0)
                    output += "TOUT ";
                else
                    output += ".    ";

                return output;
            }
            catch (Exception ex) {
                if (locked)
                    GpibAccess.Exit();

                return ("Error: " + ex.Message);
            }
        }

        /// <summary>
        /// Triggers the addressed device and returns "TRIGGER OK", or an "Error: " string; the lock
        /// is taken before the try block, so only the trigger call itself is guarded by the catch.
        /// </summary>
        public override string Trigger() {

            bool locked = false;

            if (GpibDevice is null || GpibBoard is null) {
                return "Error: not connected";
            }

            GpibAccess.TryEnter(locktimeout, ref locked);
            if (!locked) {
                return "Error: device in use";
            }

            try {
                GpibDevice.Trigger();
                GpibAccess.Exit();

            }
            catch (Exception ex) {
                Debug("Trigger: failure: " + ex.Message);
                if (locked)
                    GpibAccess.Exit();
                return "Error: " + ex.Message;
            }
            return "TRIGGER OK";
        }

        /// <summary>
        /// Reads the status byte and renders each bit as a label or dashes between "STB: " and a
        /// closing ":", bits 0x1 to 0x8 and 0x80 by position and the other three under the library
        /// flags MAV, ESR and RQS. On failure it returns the bare exception message without an
        /// "Error: " prefix.
        /// </summary>
        public override string SerialPoll() {
            SerialPollFlags poll;
            var output = "STB: ";
            bool locked = false;

            try {
                if (GpibDevice is null || GpibBoard is null) {
                    return "Error: not connected";
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    return "Error: device in use";
                }

                poll = GpibDevice.SerialPoll();
                GpibAccess.Exit();

            }
            catch (Exception ex) {
                if (locked)
                    GpibAccess.Exit();

                return ex.Message;
            }


            // Example: a status byte whose only positional bits set are 0x1 and 0x8 starts "STB:
            // B0 -- -- B3 ".
            if (((int)poll & 0x1) != 0)
                output += "B0 ";
            else
                output += "-- ";
            if (((int)poll & 0x2) != 0)
                output += "B1 ";
            else
                output += "-- ";
            if (((int)poll & 0x4) != 0)
                output += "B2 ";
            else
                output += "-- ";
            if (((int)poll & 0x8) != 0)
                output += "B3 ";
            else
                output += "-- ";

            if ((poll & SerialPollFlags.MAV) != 0)  // MAV queue msg available
                output += "MAV ";
            else
                output += "--- ";

            if ((poll & SerialPollFlags.ESR) != 0)
                output += "ESR ";
            else
                output += "--- ";

            if ((poll & SerialPollFlags.RQS) != 0)  // 1 if DEVICE requires service
                output += "RQS ";
            else
                output += "--- ";

            if (((int)poll & 0x80) != 0)
                output += "B7 ";
            else
                output += "-- ";
            output += ":";

            return output;

        }

        /// <summary>
        /// Non-blocking check for a queued reply: a single serial poll, true only if MAV is set,
        /// and false when unconnected, when the lock is busy or on any exception. It also updates
        /// the shared PollFlags.
        /// </summary>
        public override bool MessageAvailable {
            get {
                bool locked = false;
                try {
                    if (GpibDevice is null || GpibBoard is null) {
                        return false;
                    }

                    GpibAccess.TryEnter(locktimeout, ref locked);
                    if (!locked) {
                        return false;
                    }

                    PollFlags = GpibDevice.SerialPoll();
                    GpibAccess.Exit();

                    if ((PollFlags & SerialPollFlags.MAV) != 0)  // MAV queue msg available
                        return true;
                    else
                        return false;
                }
                catch (Exception ex) {
                    if (locked)
                        GpibAccess.Exit();

                    return false;
                }
            }
        }

        /// <summary>
        /// Waits for MAV while holding GpibAccess, so other calls on this connection fail with
        /// "device in use" if their TryEnter times out meanwhile. It returns at once if MAV is
        /// already set; with waitSrq it blocks in WaitForSrq and polls again afterwards, otherwise
        /// it polls up to 1000 times with 1 ms sleeps. The result is the MAV bit of the last poll.
        /// </summary>
        public override bool Wait() {


            if (GpibDevice is null)
                return false;

            bool locked = false;

            try {
                if (GpibDevice is null || GpibBoard is null) {
                    return Conversions.ToBoolean("Error: not connected");
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    return Conversions.ToBoolean("Error: device in use");
                }

                PollFlags = GpibDevice.SerialPoll();
                if ((PollFlags & SerialPollFlags.MAV) == 0) // no MAV yet: wait for a message
                {
                    if (waitSrq) {
                        try {
                            // A false return from WaitForSrq releases the lock here; the finally
                            // still re-reads PollFlags, including after a GpibException, so the
                            // final MAV test sees a poll made after the wait.
                            if (!GpibBoard.WaitForSrq()) {
                                if (locked)
                                    GpibAccess.Exit();
                                return false;
                            }
                        }
                        catch (GpibException ex) {
                            Debug("Wait: failure: " + ex.Message);
                        }
                        finally {
                            PollFlags = GpibDevice.SerialPoll();
                        }
                    }
                    else {
                        // 1000 rounds of Sleep(1) give a wait of at least about one second, and
                        // often longer because a sleep usually lasts more than 1 ms.
                        int timeout = 1000;

                        // read status byte
                        do {
                            Thread.Sleep(1);
                            PollFlags = GpibDevice.SerialPoll();
                            if ((PollFlags & SerialPollFlags.MAV) != 0) // MAV queue msg available
                            {
                                break;
                            }


                            timeout = (timeout - 1);
                        }
                        while ((timeout > 0));

                    }
                }

            }
            catch (Exception ex) {
                Debug("Wait: failure: " + ex.Message);
                if (locked)
                    GpibAccess.Exit();
                return false;

            }
            GpibAccess.Exit();

            return (PollFlags & SerialPollFlags.MAV) != 0;
        }


        /// <summary>
        /// Returns true when no error is found and false otherwise, with the collected text in
        /// error_message. Errors come from the standard event register when the ESR flag is set,
        /// and questionable-status text is added when status bit 0x8 is set; any exception, such as
        /// a reply int.Parse cannot read, also gives false.
        /// </summary>
        public override bool Check(ref string error_message) {
            bool locked = false;
            bool retV = false;

            try {
                if (GpibDevice is null || GpibBoard is null) {
                    error_message = "Error: not connected";
                    return false;
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    error_message = "Error: device in use";
                    return false;
                }

                PollFlags = GpibDevice.SerialPoll();
                error_message = "";
                if ((PollFlags & SerialPollFlags.ESR) != 0)
                {
                    // The verbatim string holds a backslash-n escape that unformatstr turns into a
                    // real LF.
                    GpibDevice.Write(unformatstr(@"*ESR?\n"));
                    message = formatstr(GpibDevice.ReadString());
                    // A reply equal to this timeout text counts as an error and the event bits are
                    // not parsed; any other reply must be an integer or int.Parse throws into the
                    // catch.
                    if (message == "Time limit exceeded to complete operation.") {
                        error_message = message;
                        retV = true;
                    }
                    else {
                        var response = int.Parse(message);
                        // 0x3C is 4 + 8 + 16 + 32, the four bits tested below. Example: an event
                        // value of 36 = 32 + 4 gives "Command Error : Query Error : " before the
                        // error queue is read. An execution error alone sets no flag here and
                        // marks failure only through a queue entry not starting "0,".
                        if ((response & 0x3C) != 0)  // some event errors
                        {
                            if ((response & 32) != 0)  // command error
                            {
                                error_message = error_message + "Command Error : ";
                                retV = true;
                            }

                            if ((response & 16) != 0)  // execution error
                                error_message = error_message + "Execution Error : ";

                            if ((response & 8) != 0) // device specific errors
                            {
                                error_message = error_message + "Device Dependant Error : ";
                                retV = true;
                            }

                            if ((response & 4) != 0) // query error
                            {
                                error_message = error_message + "Query Error : ";
                                retV = true;
                            }

                            // Drains the error queue: each reply is appended on its own line, any
                            // reply not starting "0," marks failure, and the loop ends on a reply
                            // starting "0", containing "Error" or equal to "Not Implemented".
                            do // read all errors
                            {
                                GpibDevice.Write(unformatstr(@"SYST:ERR?\n"));
                                message = formatstr(GpibDevice.ReadString());
                                if (!(message.StartsWith("0,")))
                                    retV = true;
                                error_message = error_message + message + "\r\n";
                            }
                            while (!(message.StartsWith("0") | message.Contains("Error") | message == "Not Implemented"));
                        }
                    }
                }

                if (((int)PollFlags & 0x8) != 0) // The device specific event bit in STB (STB).
                {
                    // Three queries in one write; the reply is split on ';' and only the first
                    // value is parsed, and a parse failure leaves it 0 so the voltage check below
                    // is skipped.
                    GpibDevice.Write(unformatstr(@"STAT:QUES:EVENT?;VOLT:EVENT?;STAT:QUES:FREQ:EVENT?\n"));
                    message = formatstr(GpibDevice.ReadString());
                    error_message = error_message + "Ques. Events = " + message;
                    int iChkBits = 0;
                    try {
                        iChkBits = int.Parse(message.Split(';')[0]);
                    }
                    catch {
                    }

                    if ((iChkBits & 0x0001) != 0) // Only Check Volt report
                    {
                        GpibDevice.Write(unformatstr(@"STAT:QUES:VOLT:COND?"));
                        message = formatstr(GpibDevice.ReadString());
                        int iCondBits = int.Parse(message);
                        // The low byte and the higher bits of the event value are reported as
                        // separate channel values, so 0x0201 gives Ch1 = 1 and Ch2 = 2. A
                        // condition value with any of the bits 2, 4 or 8 set (mask 14) adds the
                        // invalid-measurement line.
                        int iVoltCh1 = (iChkBits & 0xFF);
                        int iVoltCh2 = (iChkBits >> 8);
                        error_message = error_message + "Ques. Status Volt Ch1 = " + iVoltCh1.ToString() + "\r\n";
                        error_message = error_message + "Ques. Status Volt Ch2 = " + iVoltCh2.ToString() + "\r\n";
                        if ((iCondBits & 14) != 0)
                            error_message = error_message + "Measured value ch1 invalid\r\n"; // 0 may be indicated when no signal present
                    }

                }
                // Questionable-status text alone does not set retV, so in that case it is
                // discarded here and the method reports success.
                if (!retV) {
                    GpibAccess.Exit();
                    error_message = "";
                    return true;
                }


                GpibAccess.Exit();
                return false;
            }
            catch (Exception ex) {
                error_message = ex.Message;
                if (locked)  //* not always locked, this kind of error occurs when no instrument on line
                {
                    try {
                        GpibAccess.Exit();
                    }
                    catch {
                    }
                    locked = false;
                }

                // A "Driver Error" message closes both handles, so later calls see the connection
                // as not connected.
                if (error_message == "Driver Error") {
                    Close();
                    error_message = "Error: not connected";
                    return false;
                }

                return false;
            }
        }

        /// <summary>
        /// Enabling writes the event, service-request and parallel-poll enable masks, configures
        /// the board's parallel poll for this address, sends one command byte, registers
        /// SerialPollService for DeviceServiceRequest, and then sets waitSrq so Wait blocks for
        /// SRQ. Disabling zeroes the masks, removes the parallel-poll configuration and clears
        /// waitSrq. On failure waitSrq keeps its previous value.
        /// </summary>
        public override void SerialPollEnable(bool enabled) {
            bool locked = false;

            try {
                if (GpibDevice is null || GpibBoard is null) {
                    return;
                }

                GpibAccess.TryEnter(locktimeout, ref locked);
                if (!locked) {
                    return;
                }
                if (enabled) {
                    GpibDevice.Write(unformatstr(@"*ese 60;*sre 120;*pre 4\n"));  //* check the appropriate bits in the status register
                    var myaddress = new Address(GpibDevice.PrimaryAddress);

                    GpibBoard.ParallelPollConfigure(myaddress, 4, 1);  //* 4 is the bit, 1 means response bit =1 
                    GpibBoard.SendCommands(new[] { (byte)0x18 });
                    GpibDevice.Notify(GpibStatusFlags.DeviceServiceRequest, SerialPollService, 0);  //* what to do when that bit is returned
                    GpibAccess.Exit();
                    waitSrq = true;
                }
                else {
                    GpibDevice.Write(unformatstr(@"*ese 0;*sre 0;*pre 0\n"));  //* reset registers
                    GpibBoard.ParallelPollUnconfigure();
                    GpibAccess.Exit();
                    waitSrq = false;
                }
            }
            catch (Exception ex) {
                Debug("SerialPollEnable: failure: " + ex.Message);
                if (locked) {
                    GpibAccess.Exit();
                    locked = false;
                }

            }

        }
    }
}
