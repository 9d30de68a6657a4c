/*
 * Drives a serial bootloader update of a device. It loads an Intel HEX image into in-memory
 * regions, then erases, programs, verifies and resets the target through a Connection_RS422. Each
 * operation starts on the UI thread in a public method that moves bootloaderState out of IDLE and
 * signals one long-lived worker thread, which runs the matching *Thread method against the device.
 * The worker passes status text and a final THREAD_STATE back through two one-slot AutoResetEvent
 * handshakes. A 1 ms WinForms timer drains them into the ListBox, updates the ProgressBar and
 * calls the matching *Main method, which returns the state to IDLE once the result is no longer
 * RUNNING. UpdateStart chains the steps query, hex load plus erase, program plus verify, and reset
 * by advancing update_step each time the timer finds the state IDLE after a success.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.Remoting.Messaging;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Sydelin;

namespace Sydelin
{
    /// <summary>
    /// The worker thread never touches ListBox1, progressBar_Status or the button delegates; it
    /// reaches the UI only through SendStatus, SendResults and the progressStatus field, which the
    /// timer tick reads.
    /// </summary>
    public class UpdaterRS422 : Updater
    {
        /// <summary>
        /// Intel HEX record types handled by OpenHexFile: 4 sets the upper 16 address bits, 1 ends
        /// parsing and 0 carries data; any other type falls through the switch and is ignored.
        /// </summary>
        private const int HEX_FILE_EXTENDED_LINEAR_ADDRESS = 4;
        private const int HEX_FILE_EOF = 1;
        private const int HEX_FILE_DATA = 0;
        private const int HEX_FILE_BYTES_PER_LINE = 16;
        private const int DEVICE_FAMILY_PIC18 = 1;
        private const int DEVICE_FAMILY_PIC24 = 2;
        private const int DEVICE_FAMILY_PIC32 = 3;
        private const int PIC24_RESET_REMAP_OFFSET = 5120;
        private const int MAX_DATA_REGIONS = 6;

        public enum MemType : byte
        {
            MEMORY_REGION_PROGRAM_MEM = 1,
            MEMORY_REGION_EEDATA = 2,
            MEMORY_REGION_CONFIG = 3,
            MEMORY_REGION_END = 255
        }

        public delegate void Buttons();

        // Thread-safe data transfer from the worker thread to the UI timer
        static int thread_state_last = (int)THREAD_STATE.THREAD_NULL;
        /// <summary>
        /// StatusSent and StatusReceived form a one-slot mailbox for StatusMessage. StatusReceived
        /// starts set, so the first SendStatus proceeds at once, and each later one blocks until
        /// the timer tick has copied the previous message into ListBox1.
        /// </summary>
        private AutoResetEvent StatusSent = new AutoResetEvent(false);
        private AutoResetEvent StatusReceived = new AutoResetEvent(true);
        private string StatusMessage;
        /// <summary>
        /// Same one-slot handshake for the worker's final result. ResultsMessage keeps its value
        /// after it is consumed, and the IDLE branch of ThreadStatus_Tick reads it to decide
        /// whether the UpdateStart chain continues.
        /// </summary>
        private AutoResetEvent ResultsSent = new AutoResetEvent(false);
        private AutoResetEvent ResultsReceived = new AutoResetEvent(true);
        private THREAD_STATE ResultsMessage;
        private Connection_RS422 conn;
        /// <summary>
        /// One target address window and its image: Address and Size come from QueryThread, and
        /// Data holds the expected bytes indexed by offset from Address, filled by OpenHexFile and
        /// read by ProgramThread and VerifyThread.
        /// </summary>
        class MEMORY_REGION
        {
            public MemType Type;
            public uint Address;
            public uint Size;
            public byte[] Data;
            /// <summary>
            /// Data gets Size + 1 bytes, so offset Size itself is a valid index; the 0xFF fill
            /// marks every byte blank, which ProgramThread and VerifyThread treat as nothing to
            /// send or check.
            /// </summary>
            public void Allocate()
            {
                Data = new byte[((int)Size + 1)];
                for (int i = 0; i <= Size; i++) Data[i] = 0xFF;
            }
            public void Clear()
            {
                Data = null;
            }
        }

        /// <summary>
        /// MAX_DATA_REGIONS + 1 = 7 slots; only the first memoryRegionsDetected entries are
        /// meaningful, and slots not replaced by QueryThread keep the constructor's objects, whose
        /// Type is 0 and matches no MemType value.
        /// </summary>
        MEMORY_REGION[] MemoryRegions = new MEMORY_REGION[(MAX_DATA_REGIONS + 1)];
        AutoResetEvent WorkerThreadStart = new AutoResetEvent(false);
        ListBox ListBox1;
        Thread WorkerThread;
        int WorkerThreadResults;
        /// <summary>
        /// Appends s and scrolls to it unless state repeats the previous call's state; THREAD_NULL
        /// always prints, and it is the only state passed in this class. thread_state_last is
        /// static, so the repeat check is shared by every instance.
        /// </summary>
        private void PRINT_STATUS(THREAD_STATE state, string s)
        {
            if (state == THREAD_STATE.THREAD_NULL || (int)state != thread_state_last)
            {
                ListBox1.Items.Add(s);
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1;
            }
            thread_state_last = (int)state;
        }
        public bool ConfigWordProgramming = false;
        bool inTimer = false;
        private ProgressBar progressBar_Status;

        #region "Updater Thread"
        /// <summary>
        /// Called on the worker thread; it blocks until the timer tick has taken the previous
        /// message, so the worker never runs more than one status line ahead of the ListBox.
        /// Thread.Sleep(0) then yields the rest of its time slice.
        /// </summary>
        private void SendStatus(string text)
        {
            StatusReceived.WaitOne();
            StatusMessage = text;
            StatusSent.Set();
            Thread.Sleep(0);
        }
        /// <summary>
        /// Blocks until the tick has consumed any earlier result, then publishes this one; the tick
        /// copies it into WorkerThreadResults, which the *Main methods test.
        /// </summary>
        private void SendResults(THREAD_STATE results)
        {
            ResultsReceived.WaitOne();
            ResultsMessage = results;
            ResultsSent.Set();
            Thread.Sleep(0);
        }
        public void DEBUG_OUT(object s)
        {
        }
        public void DEBUG_PRINT_BUFFER(object a, object b)
        {
        }
        int progressStatus;

        #endregion

        /// <summary>
        /// Wire format of one bootloader packet held in RawData: byte 0 is the command, byte 1 is
        /// Count, bytes 2-4 are a 24-bit little-endian address, and DataLength payload bytes follow
        /// from index 5. The DataLength setter resizes RawData to DataLength + 5 bytes.
        /// </summary>
        private class BootloaderCommand
        {
            public enum BCMND
            {
                RD_VER = 0x0,
                RD_MEM = 0x1,
                WR_MEM = 0x2,
                ER_MEM = 0x3,
                RD_EE = 0x4,
                WR_EE = 0x5,
                RD_CONFIG = 0x6,
                WT_CONFIG = 0x7,
                WR_MEM_EOF = 0x8,
                RESET = 0x9
            };

            const int MAX_PKT_LENGTH = 256;
            public byte[] RawData;
            private byte data_length;
            /// <summary>
            /// DataLength is assigned first because it creates RawData; the Command and Address
            /// setters write into that array and would fail on a null one.
            /// </summary>
            public BootloaderCommand(int command_byte, int data_length, int new_address)
            {
                DataLength = data_length;
                Command = (BCMND)command_byte;
                Address = new_address;
            }
            /// <summary>
            /// Loads a received reply. DataLength is set to the source length minus the 5 header
            /// bytes, which resizes RawData to exactly the source length before the copy, so
            /// Command, Count, Address and get_Data then describe the reply. A reply longer than
            /// 256 bytes is rejected.
            /// </summary>
            public void Read(byte[] src)
            {
                if (src.Count() < 4)
                    throw new Exception("not enough data in packet");
                if (src.Count() > MAX_PKT_LENGTH)
                    throw new Exception("too much data in packet");
                DataLength = src.Count() - (1 + 4);

                for (int i = 0; i <= src.Count() - 1; i++)
                    RawData[i] = src[i];
            }

            /// <summary>
            /// Setting this replaces RawData through Array.Resize, which keeps the existing header
            /// and payload bytes up to the new length; values outside 0..256 throw.
            /// </summary>
            public int DataLength
            {
                get
                {
                    return data_length;
                }
                set
                {
                    if (value > MAX_PKT_LENGTH)
                    {
                        throw new Exception("Data Length " + value.ToString() + " too long for packet (max " + MAX_PKT_LENGTH.ToString() + ")");
                    }
                    else if (value < 0)
                    {
                        throw new Exception("Data Length cannot be negative");
                    }
                    Array.Resize(ref RawData, value + 1 + 4); // +1 for command byte, +4 for address and count
                    data_length = (byte)value;
                }
            }

            public BCMND Command
            {
                get
                {
                    return (BCMND)RawData[0];
                }
                set
                {
                    RawData[0] = (byte)value;
                }
            }

            /// <summary>
            /// A single byte at RawData[1] whose meaning depends on the command: ProgramThread
            /// stores 8-byte units here, while VerifyThread stores a byte count.
            /// </summary>
            public int Count
            {
                get
                {
                    return RawData[1];
                }
                set
                {
                    if (value > 255)
                        throw new Exception("Count limit is 255");
                    else if (value < 0)
                        throw new Exception("Count can not be negative");
                    RawData[1] = (byte)value;
                }
            }
            /// <summary>
            /// 24-bit little-endian: 0x300000 is stored as 00 00 30 in RawData[2..4], and bits
            /// above 23 are dropped on set.
            /// </summary>
            public int Address
            {
                get
                {
                    return RawData[2] | (RawData[3] << 8) | (RawData[4] << 16);
                }
                set
                {
                    RawData[2] = (byte)(value & 0xFF);
                    RawData[3] = (byte)((value >> 8) & 0xFF);
                    RawData[4] = (byte)((value >> 16) & 0xFF);
                }
            }
            /// <summary>
            /// Payload index i maps to RawData[i + 5]; the bounds check compares against
            /// data_length, not against the Count field.
            /// </summary>
            public byte get_Data(int index)
            {
                if (index > data_length)
                {
                    throw new Exception("Index " + index.ToString() + " out of bounds (" + (RawData[1] - 1).ToString() + ")");
                }

                return RawData[index + 5]; // first 5 bytes are command, count and address
            }
            public void set_Data(int index, byte value)
            {
                if (index > data_length)
                {
                    throw new Exception("Index " + index.ToString() + " out of bounds (" + (RawData[1] - 1).ToString() + ")");
                }
                RawData[index + 5] = value; // first 5 bytes are command, count and address
            }
        }

        /// <summary>
        /// Held as an int in bootloaderState; the worker dispatch and the timer dispatch both
        /// switch on it, the public start methods move it out of IDLE and the *Main methods move it
        /// back.
        /// </summary>
        private enum BOOTLOADER_STATE
        {
            IDLE = 0x0,
            QUERY = 0x1,
            PROGRAM = 0x2,
            ERASEDEV = 0x3,
            VERIFY = 0x4,
            READ = 0x5,
            UNLOCK_CONFIG = 0x6,
            RESET = 0x7
        }
        /// <summary>
        /// The progress of the worker's current job as seen by the UI: start methods set RUNNING,
        /// the worker reports SUCCESS or FAILED through SendResults, and the *Main methods reset it
        /// to IDLE.
        /// </summary>
        private enum THREAD_STATE
        {
            THREAD_NULL = 0x0,
            IDLE = 0x1,
            RUNNING = 0x2,
            SUCCESS = 0x3,
            FAILED = 0x4
        }

        #region "Updater/Worker Thread Functions"
        int bootloaderState;
        int bytesPerInstructionWord;
        int bytesPerAddressInHex;
        bool unlockStatus;
        int bytesPerPacket;
        int memoryRegionsDetected;
        bool deviceAttached;
        private System.ComponentModel.IContainer components;
        Buttons EnableButtons;
        Buttons DisableButtons;
        Buttons DetachButtons;
        private System.Windows.Forms.Timer tmr_ThreadStatus;
        /// <summary>
        /// Order matters here. The region slots are filled before anything can read them. The
        /// worker thread starts but parks on WorkerThreadStart until a start method signals it. The
        /// timer is enabled before conn exists, but it can only tick through the UI message loop,
        /// so its first tick, which calls conn.Attached(), runs after the constructor returns.
        /// </summary>
        public UpdaterRS422(string port, ListBox out_lbx, ProgressBar prog_bar, Buttons on_sub, Buttons busy_sub, Buttons off_sub)
        {
            components = new Container();
            ListBox1 = out_lbx;
            progressBar_Status = prog_bar;
            EnableButtons = on_sub;
            DisableButtons = busy_sub;
            DetachButtons = off_sub;
            // Slots are created empty (Data null) so that DeviceRemove, Dispose and EraseThread
            // can index every one of them before any query.
            for (int i = 0; i <= MAX_DATA_REGIONS; i++)
            {
                MemoryRegions[i] = new MEMORY_REGION();
                MemoryRegions[i].Clear();
            }
            memoryRegionsDetected = 0;
            unlockStatus = false;
            progressStatus = 0;
            bootloaderState = (int)BOOTLOADER_STATE.IDLE;
            WorkerThreadResults = (int)THREAD_STATE.IDLE;
            tmr_ThreadStatus = new System.Windows.Forms.Timer();
            // 1 ms polling; the tick stops the timer itself once it sees bootloaderState IDLE, and
            // each start method restarts it.
            tmr_ThreadStatus.Interval = 1;
            tmr_ThreadStatus.Tick += (sender, e) => ThreadStatus_Tick();
            tmr_ThreadStatus.Enabled = true;
            components.Add(tmr_ThreadStatus);
            WorkerThread = new Thread(WorkerThreadMain);
            WorkerThread.Name = "Updater";
            WorkerThread.Start();
            deviceAttached = false;
            conn = NewConnection();
            conn.Open(port);
            deviceAttached = conn.Attached();
            if (deviceAttached)
            {
                DeviceAttach();
            }
            else
            {
                PRINT_STATUS(THREAD_STATE.THREAD_NULL, "No device attached.");
                DeviceRemove();
            }
            tmr_ThreadStatus.Start();
        }
        /// <summary>
        /// Overridable factory for the connection that the constructor opens and every worker job
        /// uses; the base returns a plain Connection_RS422.
        /// </summary>
        private protected virtual Connection_RS422 NewConnection()
        {
            return new Connection_RS422();
        }
        /// <summary>
        /// Aborts the worker wherever it is, even mid-packet, then disposes the timer through
        /// components, drops region buffers, closes conn and shows the detached button state. The
        /// instance is not usable afterwards: EnableButtons and DisableButtons are null, so start
        /// methods that invoke them throw.
        /// </summary>
        public void Dispose()
        {
            if (WorkerThread != null)
            {
                WorkerThread.Abort();
            }
            if (components != null)
            {
                components.Dispose();
            }
            for (int i = 0; i < MAX_DATA_REGIONS; i++)
                MemoryRegions[i].Clear();
            conn.Close();
            deviceAttached = conn.Attached();
            DetachButtons();
            EnableButtons = null;
            DisableButtons = null;
        }
        /// <summary>
        /// Clears the log before printing, so messages from an earlier session disappear on attach.
        /// </summary>
        private void DeviceAttach()
        {
            deviceAttached = true;
            EnableButtons();
            ListBox1.Items.Clear();
            PRINT_STATUS(THREAD_STATE.THREAD_NULL, "Device attached.");
        }
        /// <summary>
        /// Forgets what the query learned: regions lose their buffers and memoryRegionsDetected
        /// drops to 0, so ProgramThread and VerifyThread report nothing to do until another query
        /// succeeds. The removal message prints only if a device was attached.
        /// </summary>
        private void DeviceRemove()
        {
            if (deviceAttached)
            {
                PRINT_STATUS(THREAD_STATE.THREAD_NULL, "Device removed");
                deviceAttached = false;
            }
            unlockStatus = false;
            for (int i = 0; i <= MAX_DATA_REGIONS; i++)
                MemoryRegions[i].Clear();
            memoryRegionsDetected = 0;
            DetachButtons();
        }
        public void DeviceChange(Message m)
        {
        }
        int update_step = 0;
        /// <summary>
        /// Trace of a full update. When the query succeeds, the tick sees IDLE with update_step 1,
        /// runs OpenHexFile and then EraseDevice, and update_step becomes 2. A successful erase
        /// leads to ProgramVerify and step 3, and ProgramMain chains straight into Verify. A
        /// successful verify leads to ResetDevice and step 4. After the reset, UpdateStep(4)
        /// returns false and update_step goes back to 0. Any FAILED result, or a cancelled file
        /// dialog, ends the chain the same way.
        /// </summary>
        public void UpdateStart()
        {
            update_step = 1;
            QueryStart();
        }
        /// <summary>
        /// Returns whether a new operation was launched. The start methods always return true, so
        /// only a failed OpenHexFile or an unknown step stops the chain here. Step 1 runs
        /// OpenHexFile synchronously on the UI thread, inside the timer tick, before the erase is
        /// queued.
        /// </summary>
        private bool UpdateStep(int step)
        {
            switch (step)
            {
                case 1: return OpenHexFile() && EraseDevice();
                case 2: return ProgramVerify(); // ProgramMain goes on to Verify
                case 3: return ResetDevice();
            }
            return false;
        }
        /// <summary>
        /// Pattern shared by every start method: nothing happens unless the state is IDLE, yet true
        /// is returned either way. WorkerThreadResults is set to RUNNING before the signal, so the
        /// matching *Main cannot treat the job as finished before the worker reports.
        /// </summary>
        public bool QueryStart()
        {
            if (bootloaderState == (int)BOOTLOADER_STATE.IDLE)
            {
                bootloaderState = (int)BOOTLOADER_STATE.QUERY;
                WorkerThreadResults = (int)THREAD_STATE.RUNNING;
                WorkerThreadStart.Set();
                tmr_ThreadStatus.Start();
            }
            return true;
        }
        /// <summary>
        /// Checks that a bootloader answers RD_VER, then installs three fixed regions rather than
        /// reading a layout from the device: 64 KB of program memory at 0, 64 KB of EEDATA at
        /// 0xF00000 and 14 config bytes at 0x300000. On any exception from QueryEx or Read, the
        /// earlier region state is left untouched.
        /// </summary>
        private void QueryThread()
        {
            BootloaderCommand cmd_to_send = new BootloaderCommand((int)BootloaderCommand.BCMND.RD_VER, 0, 0);
            // Count 2 with no payload: the request is only the 5-byte header.
            cmd_to_send.Count = 2;
            BootloaderCommand cmd_received = new BootloaderCommand((int)BootloaderCommand.BCMND.RD_VER, 0, 0);
            SendStatus("Query requested..");
            progressStatus = 0;
            byte[] data = null;
            try
            {
                data = conn.QueryEx(cmd_to_send.RawData);
                cmd_received.Read(data);
            }
            catch
            {
                SendStatus("Query Failed");
                SendResults(THREAD_STATE.FAILED);
                return;
            }
            // The version is printed as RawData[3].RawData[2], which are the address bytes of the
            // reply.
            SendStatus("Query: got bootloader version: " + cmd_received.RawData[3].ToString() + "." + cmd_received.RawData[2].ToString());
            SendStatus("Using maximum defaults.");

            MEMORY_REGION m;
            m = new MEMORY_REGION();
            m.Type = MemType.MEMORY_REGION_PROGRAM_MEM;
            m.Address = 0x0;
            m.Size = 0x10000; // 64KB

            MemoryRegions[0] = m;

            m = new MEMORY_REGION();
            m.Type = MemType.MEMORY_REGION_EEDATA;
            m.Address = 0xf00000;
            m.Size = 0x10000;        // 64KB


            MemoryRegions[1] = m;

            m = new MEMORY_REGION();

            m.Type = MemType.MEMORY_REGION_CONFIG;
            m.Address = 0x300000;
            m.Size = 0x0e;

            MemoryRegions[2] = m;

            memoryRegionsDetected = 3;  // program mem, eedata, config

            // The packet size ProgramThread and VerifyThread use for every region.
            bytesPerPacket = 64;

            // clear ranges before allocating them
            for (int i = 0; i <= MAX_DATA_REGIONS; i++)
                MemoryRegions[i].Clear();

            // Because all slots were cleared first, slots 3-6 keep Data null; Allocate gives each
            // detected region Size + 1 bytes of 0xFF.
            for (int i = 0; i <= memoryRegionsDetected - 1; i++)
            {
                MemoryRegions[i].Allocate();
                SendStatus(" Region at " + MemoryRegions[i].Address.ToString("X") + " size " + MemoryRegions[i].Size.ToString("X"));
            }
            SendStatus("Query Successful");
            SendResults(THREAD_STATE.SUCCESS);
            progressStatus = 100;
        }
        /// <summary>
        /// Polled each tick while in QUERY. Once the tick has copied SUCCESS or FAILED into
        /// WorkerThreadResults, the state returns to IDLE, where the tick decides whether to
        /// continue an update.
        /// </summary>
        private void QueryMain()
        {
            if (!(WorkerThreadResults == (int)THREAD_STATE.RUNNING))
            {
                bootloaderState = (int)BOOTLOADER_STATE.IDLE;
                WorkerThreadResults = (int)THREAD_STATE.IDLE;
            }
        }
        /// <summary>
        /// Buttons are disabled here and come back from the IDLE branch of the tick once the job
        /// ends.
        /// </summary>
        public bool EraseDevice()
        {
            if (bootloaderState == (int)BOOTLOADER_STATE.IDLE)
            {
                DisableButtons();
                bootloaderState = (int)BOOTLOADER_STATE.ERASEDEV;
                WorkerThreadResults = (int)THREAD_STATE.RUNNING;
                WorkerThreadStart.Set();
                tmr_ThreadStatus.Start();
            }
            return true;
        }
        /// <summary>
        /// Erases user program memory from 0x800 upward, one ER_MEM command per rows_at_a_time *
        /// bytes_in_row = 1024 addresses, and leaves 0..0x7FF alone. It scans every slot, so it
        /// needs a prior query to find a PROGRAM_MEM region. With no such region, or one too small
        /// for a single block, it reports Nothing to do.
        /// </summary>
        private void EraseThread()
        {
            bool did_anything = false;
            SendStatus("Erasing Device");
            progressStatus = 0;

            for (int region_index = 0; region_index <= MAX_DATA_REGIONS; region_index++)
            {
                if ((MemoryRegions[region_index].Type == MemType.MEMORY_REGION_PROGRAM_MEM))
                {   // PROGRAM MEMORY
                    int rows_at_a_time = 64;
                    int start_program_memory_address = 0x00000800; // don't erase bootloader area, only erase user program. This not only protects the bootloader from erasing it, it protects it from accidentally erasing itself and requiring PICKIT to reflash
                    int total_program_memory_bytes = (int)MemoryRegions[region_index].Size;
                    int bytes_in_row = 16;// the .hex addressing is a byte count, not a word count
                    BootloaderCommand cmd_to_send = new BootloaderCommand((int)BootloaderCommand.BCMND.ER_MEM, 0, 0);
                    byte[] data = null;

                    // With Size 0x10000 the loop sends i = 2048, 3072, ... 64512, which is (64512
                    // - 2048) / 1024 + 1 = 62 commands, and the last block ends exactly at 65536.
                    // Count carries bytes_in_row (16) while Address steps by 1024.
                    for (int i = start_program_memory_address; i <= total_program_memory_bytes - rows_at_a_time * bytes_in_row; i += rows_at_a_time * bytes_in_row)
                    {
                        cmd_to_send.Address = i;
                        cmd_to_send.Count = bytes_in_row;
                        data = conn.QueryEx(cmd_to_send.RawData);
                        // An empty reply is the only failure test; any non-empty reply counts as
                        // success.
                        if (data.Length == 0)
                        {
                            SendStatus("Error erasing address " + i.ToString());
                            SendResults(THREAD_STATE.FAILED);
                            return;
                        }
                        // For i = 64512 this gives 100 * 62464 / 63488 = 98; the final 100 is set
                        // after the loop.
                        progressStatus = (100 * (i - start_program_memory_address)) / (total_program_memory_bytes - start_program_memory_address);
                        did_anything = true;
                    }
                }
            }
            if (!did_anything)
            {
                SendStatus("Erase Failed: Nothing to do");
                SendResults(THREAD_STATE.FAILED);
                return;
            }
            progressStatus = 100;
            SendStatus("Erase Complete");
            SendResults(THREAD_STATE.SUCCESS);
        }
        /// <summary>
        /// Reaches IDLE on either outcome, while ResultsMessage keeps the result for the IDLE
        /// branch of the tick.
        /// </summary>
        private void EraseMain()
        {
            switch (WorkerThreadResults)
            {
                case (int)THREAD_STATE.RUNNING:
                    break;
                default:
                    bootloaderState = (int)BOOTLOADER_STATE.IDLE;
                    WorkerThreadResults = (int)THREAD_STATE.IDLE;
                    break;
            }
        }
        public bool ConfigWordProgramming_Changed(bool @checked)
        {
            return false;
        }
        private void UnlockConfigThread()
        {
        }
        private void UnlockMain()
        {
        }
        public bool ReadDevice()
        {
            return false;
        }
        private void ReadThread()
        {
        }
        private void ReadMain()
        {
        }
        public bool Verify()
        {
            if (bootloaderState == (int)BOOTLOADER_STATE.IDLE)
            {
                DisableButtons();
                bootloaderState = (int)BOOTLOADER_STATE.VERIFY;
                WorkerThreadResults = (int)THREAD_STATE.RUNNING;
                WorkerThreadStart.Set();
                tmr_ThreadStatus.Start();
            }
            return true;
        }
        /// <summary>
        /// Reads back every non-blank packet of each detected region with RD_MEM and compares it
        /// with region.Data. A header mismatch throws and ends the verify at once. Byte mismatches
        /// are each logged and only fail the run after all regions are checked.
        /// </summary>
        private void VerifyThread()
        {
            try
            {
                SendStatus("Verify start");
                progressStatus = 0;
                uint current_address;
                int length;
                bool abort_flag = false;

                if (memoryRegionsDetected < 1)
                {
                    throw (new Exception("Nothing to verify"));
                }
                MEMORY_REGION region;

                for (int region_index = 0; region_index <= memoryRegionsDetected - 1; region_index++)
                {
                    region = MemoryRegions[region_index];
                    // The config region is compared only when ConfigWordProgramming is set, which
                    // matches ProgramThread, because that is the only case in which it writes
                    // config.
                    if (!ConfigWordProgramming & region.Type == MemType.MEMORY_REGION_CONFIG)
                    {
                        // If the application is running off of a damaged config word, we could lock ourselves out trying to program it
                        continue;
                    }

                    current_address = region.Address;
                    length = (int)region.Size;

                    // The request keeps DataLength 0, so only the 5-byte header is sent;
                    // cmd_received is reused and resized by each Read.
                    BootloaderCommand cmd_to_send = new BootloaderCommand((int)BootloaderCommand.BCMND.RD_MEM, 0, 0);
                    BootloaderCommand cmd_received = new BootloaderCommand((int)BootloaderCommand.BCMND.RD_VER, 0, 0);
                    // The step is always bytesPerPacket, even after a shortened final packet; this
                    // condition then ends the region.
                    while (current_address < (region.Address + region.Size))
                    {
                        progressStatus = (int)((100 * (current_address - region.Address)) / region.Size);
                        Thread.Sleep(0);
                        //create packet
                        cmd_to_send.Address = (int)current_address;
                        int nominal_bytes_to_read;
                        // The final packet is shortened to the bytes left. For the 14-byte config
                        // region at 0x300000, 64 - (0x300000 + 64 - 0x30000E) = 14, so one 14-byte
                        // read covers it.
                        if (((current_address + bytesPerPacket > (region.Address + region.Size))))
                        {   // near end of region
                            nominal_bytes_to_read = (int)(bytesPerPacket - (current_address + bytesPerPacket - (region.Address + region.Size)));
                        }
                        else
                        {
                            nominal_bytes_to_read = bytesPerPacket;
                        }
                        cmd_to_send.Count = nominal_bytes_to_read; //one tx packet = 64B
                        // only verify memory which has been programmed
                        // to keep verification process lightning fast
                        byte[] data;
                        // Scans the expected image over the packet's range; if every byte is 0xFF,
                        // the device is not read at all.
                        bool blank_block = true;
                        for (int i = (int)(cmd_to_send.Address - region.Address); i <= (cmd_to_send.Address - region.Address + nominal_bytes_to_read - 1); i++)
                        {
                            if ((region.Data[i] != 0xFF))
                            {
                                blank_block = false;
                                break;
                            }
                        }
                        // Addresses below 2048 (0x800) are skipped, which is the same area
                        // EraseThread and ProgramThread leave alone.
                        if (region.Type == MemType.MEMORY_REGION_PROGRAM_MEM & (current_address) < 2048) // don't verify bootloader area
                        {
                            blank_block = true;
                        }
                        if (!blank_block)
                        {
                            // The reply must echo the command, address and Count, and its
                            // DataLength must be Count + 1, so a valid reply is Count + 6 bytes
                            // long; a full packet needs 70 bytes.
                            data = conn.QueryEx(cmd_to_send.RawData);
                            cmd_received.Read(data);

                            /* Do bookkeeping to verify received packet. */
                            if (!(cmd_received.Count == nominal_bytes_to_read && cmd_received.Command == cmd_to_send.Command) || (cmd_received.Address != cmd_to_send.Address))
                            {
                                throw (new Exception("Send request failed"));
                            }
                            else if (cmd_received.Command != BootloaderCommand.BCMND.RD_MEM)
                            {
                                throw (new Exception("Received wrong type of packet"));
                            }
                            else if (cmd_received.Address != (current_address))
                            {
                                throw (new Exception("Received wrong address: Asked for 0x" + this.HexToString(current_address, 3) + " got 0x" + this.HexToString((uint)cmd_received.Address, 3)));
                            }
                            else if (cmd_received.Count != nominal_bytes_to_read)
                            {
                                throw (new Exception("Received wrong length"));
                            }
                            else if ((cmd_received.DataLength) != cmd_received.Count + 1)
                            {
                                throw (new Exception("Received packet actual length does Not match"));
                            }

                            /* Verify the actual data values. */
                            byte dataexpect, dataactual;
                            // The offset into region.Data is recomputed from the reply's address,
                            // which the checks above have already forced to equal current_address.
                            for (int i = 0; i <= (nominal_bytes_to_read - 1); i++)
                            {
                                dataexpect = region.Data[(i + (cmd_received.Address - region.Address))];
                                dataactual = cmd_received.get_Data(i);
                                if ((dataexpect != dataactual))
                                {
                                    abort_flag = true;
                                    SendStatus("Addr " + this.HexToString((uint)((current_address) + i), 4) + " Expect " + this.HexToString(dataexpect, 1) + " Got " + this.HexToString(dataactual, 1));
                                }
                            }
                        }
                        current_address += (uint)bytesPerPacket;
                    }
                }

                // abort_flag is set only by byte mismatches, because header problems have already
                // left through the catch.
                if (abort_flag)
                {
                    SendStatus("Verify Failed");
                    SendResults(THREAD_STATE.FAILED);
                    return;
                }
                progressStatus = 100;
                SendStatus("Verify completed ok");
                SendResults(THREAD_STATE.SUCCESS);
            }
            catch (Exception ex)
            {
                SendStatus("Verify Failed: " + ex.Message);
                SendResults(THREAD_STATE.FAILED);
            }

        }
        /// <summary>
        /// Same completion rule as QueryMain. When Verify was chained from ProgramMain, this is
        /// where a full update reaches IDLE before the reset step.
        /// </summary>
        private void VerifyMain()
        {
            if (!(WorkerThreadResults == (int)THREAD_STATE.RUNNING))
            {
                bootloaderState = (int)BOOTLOADER_STATE.IDLE;
                WorkerThreadResults = (int)THREAD_STATE.IDLE;
            }
        }

        /// <summary>
        /// Runs entirely on the calling UI thread, including the modal file dialog. The detected
        /// regions are first reset to 0xFF, so bytes the file does not mention count as blank. Any
        /// failure, including an out-of-range Substring on a short line, ends with Load Failed and
        /// false, and the regions keep whatever was written before the error. Before a query,
        /// memoryRegionsDetected is 0, so the first data record fails with Memory not found on
        /// device.
        /// </summary>
        public bool OpenHexFile()
        {
            string data;
            FileStream stream = null;
            StreamReader reader = null;
            Stream str = null;
            uint extended_linear_address_seen = 0;

            DisableButtons();
            OpenFileDialog OpenFile = new OpenFileDialog();
            OpenFile.Filter = "Hex files (*.hex)|*.hex|All files (*.*)|*.*";
            OpenFile.FilterIndex = 1;
            OpenFile.RestoreDirectory = true;
            try
            {
                if (OpenFile.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                {
                    throw (new Exception("No Valid File Selected"));
                }

                /* Open the file stream. */
                try
                {
                    stream = new FileStream(OpenFile.FileName, FileMode.Open, FileAccess.Read);
                    reader = new StreamReader(stream);
                }
                catch
                {
                    throw (new Exception("Could not open file"));
                }

                /* Blank the regions, then parse the hex file. */
                for (int i = 0; i <= memoryRegionsDetected - 1; i++)
                    MemoryRegions[i].Allocate();
                bool hex_end_of_file_recordseen = false;
                // Lines after the type 1 record are not read; a file without one is read to its
                // end.
                while (reader.EndOfStream == false & hex_end_of_file_recordseen == false)
                {
                    uint count;
                    uint address;
                    uint record_type;
                    byte checksum;

                    data = reader.ReadLine().Trim();
                    if (data.Length == 0)
                    {   // empty lines ok
                        continue;
                    }
                    if (data[0] != ':')
                        throw (new Exception("Missing : in hex file"));   // every line starts with a :
                    // The fields below are pairs of hex digits counted from after the colon: count
                    // at 0, address at 2, type at 6, data at 8 and the checksum at 8 + 2 * count.
                    data = data.Substring(1, (data.Length - 1));

                    /* Get the record data fields and checksum. */
                    count = StringToHex(data.Substring(0, 2));
                    address = StringToHex(data.Substring(2, 4));
                    record_type = StringToHex(data.Substring(6, 2));
                    string data_bytes_str = data.Substring(8, ((int)count * 2));
                    checksum = (byte)StringToHex(data.Substring((int)((count * 2) + 8), 2));

                    /* Validate the checksum. */
                    uint checksum_calc = 0;
                    // Sums count + 4 bytes (count, two address bytes, type and the data), and the
                    // expected checksum is the two's complement of the low byte. For
                    // :0200000400F00A the sum is 02+00+00+04+00+F0 = 0xF6, and ~0xF6 + 1 truncated
                    // to a byte gives 0x0A, which matches.
                    for (int i = 0; i <= (int)(count + 3); i++)
                        checksum_calc += StringToHex(data.Substring(i * 2, 2));
                    checksum_calc = (byte)(~(checksum_calc & 0xFF) + 1);
                    if (((checksum_calc & 0xFF) != checksum))
                        throw (new Exception("Checksum error in the hex file."));

                    /* Interpret the hex fields. */
                    switch (record_type)
                    {
                        // Sets the upper 16 address bits for later data records; with the record
                        // above, 0x00F0 makes a data record at 0x0010 land at 0xF00010, inside the
                        // EEDATA region.
                        case HEX_FILE_EXTENDED_LINEAR_ADDRESS:
                            extended_linear_address_seen = StringToHex(data_bytes_str);
                            break;
                        case HEX_FILE_EOF:
                            hex_end_of_file_recordseen = true;
                            break;
                        case HEX_FILE_DATA:
                            // The full address is extended_linear_address_seen * 0x10000 +
                            // address. The record is placed by its start address only, and its
                            // bytes are written consecutively from there.
                            uint hex_file_address;

                            /* Construct our full 32-bit address. */
                            hex_file_address = extended_linear_address_seen * 0x10000 + address;
                            /* Search all supported address ranges to see if this address
                             * falls into the bounds of one of our memory regions. */
                            int region_index;
                            bool region_found = false;
                            // The first region whose range Address to Address + Size contains the
                            // start address takes the whole record.
                            for (region_index = 0; region_index <= memoryRegionsDetected - 1; region_index++)
                            {

                                if ((hex_file_address >= MemoryRegions[region_index].Address) & (hex_file_address < (MemoryRegions[region_index].Address + MemoryRegions[region_index].Size)))
                                {
                                    // now we know region_index
                                    if (MemoryRegions[region_index].Data is null)
                                        throw (new Exception("Memory region not allocated"));

                                    region_found = true;
                                    uint value;
                                    int write_address = (int)(hex_file_address - MemoryRegions[region_index].Address);
                                    int size = (int)MemoryRegions[region_index].Size;
                                    for (int i = 0; i <= (int)(count - 1); i++)
                                    {
                                        value = StringToHex(data_bytes_str.Substring(i * 2, 2));
                                        // Writing stops once the offset passes Size. Because Data
                                        // has Size + 1 bytes, offset Size itself is still written,
                                        // and the rest of a record that runs past the region end
                                        // is dropped rather than carried into another region.
                                        if ((write_address > size))
                                        {
                                            break;
                                        }
                                        MemoryRegions[region_index].Data[write_address] = (byte)value;
                                        write_address++;
                                    }
                                    break;
                                }
                            }
                            if (!region_found)
                            {
                                throw (new Exception("Memory not found on device"));
                            }
                            break;
                    }
                }

                PRINT_STATUS(THREAD_STATE.THREAD_NULL, "Loading Hex File Complete");
            }
            catch (Exception ex)
            {
                // A parse error shows its exception message here; returning false also stops an
                // UpdateStart chain at step 1.
                PRINT_STATUS(THREAD_STATE.THREAD_NULL, "Load Failed: " + ex.Message);
                return false;
            }
            finally
            {
                // StreamReader.Close also closes the underlying FileStream; errors while closing
                // are swallowed.
                try
                {
                    if (reader is object)
                    {
                        reader.Close();
                        reader = null;
                    }
                }
                catch
                {
                }
                try
                {
                    if (str is object)
                    {
                        str.Close();
                        str = null;
                    }
                }
                catch
                {
                }
                // Buttons are re-enabled even on success; when this runs from UpdateStep, the
                // following EraseDevice disables them again.
                EnableButtons();
            }
            return true;
        }
        public void ExportHex()
        {
        }
        /// <summary>
        /// Writes up to 8 hex digits right-aligned into bin[0..7], lowest nibble at index 7, then
        /// returns the last bytes * 2 characters; bytes must be 1 to 4. For 0x300000 with bytes 3
        /// the buffer reads 00300000 and the result is 300000. Higher digits are cut off, so 0x1234
        /// with bytes 1 gives 34.
        /// </summary>
        private string HexToString(uint input, int bytes)
        {
            string val;
            char[] bin = new char[(10)];  // 32-bit hex requires 8+null+1
            for (int i = 0; i <= 9; i++) bin[(i)] = '0';  // default to 0000000
            byte tmp;

            for (int i = 0; i <= ((bytes * 2) - 1); i++)
            {
                tmp = (byte)(input & 0xFU); // get 4 LSB's
                if (tmp <= 9)
                {
                    bin[(7 - i)] = (char)(tmp + '0');
                }
                else
                { // 10-15
                    bin[(7 - i)] = (char)(tmp + 'A' - 10);
                }
                input >>= 4;
            }
            bin[(9)] = '\0';// null terminate
            val = new string(bin);
            val = val.Substring((8 - (bytes * 2)), (bytes * 2));
            return val;
        }
        /// <summary>
        /// Reads s from its last character leftwards and weights each digit by a growing power of
        /// 16, so F0 gives 0 * 1 + 15 * 16 = 240; letters are accepted in either case and an empty
        /// string gives 0. No character is rejected: anything outside the hex ranges goes through
        /// the c - '0' byte arithmetic.
        /// </summary>
        private uint StringToHex(string s)
        {
            uint ret = 0;
            int incrementSize = 1;

            for (int i = 0; i <= (s.Length - 1); i++)
            {
                byte c = (byte)Strings.Asc(s[s.Length - i - 1]);
                if (c > 'A' - 1 & c < 'F' + 1)
                {
                    c = (byte)(10 + (c - 'A'));
                }
                else if (c > 'a' - 1 & c < 'f' + 1)
                {
                    c = (byte)(10 + (c - 'a'));
                }
                else
                {
                    c = (byte)(c - '0');
                }
                ret += (uint)(c * incrementSize);
                incrementSize *= 16;
            }
            return ret;
        }
        /// <summary>
        /// Starts programming only; the verify half is launched by ProgramMain when the worker
        /// reports SUCCESS.
        /// </summary>
        public bool ProgramVerify()
        {
            if (bootloaderState == (int)BOOTLOADER_STATE.IDLE)
            {
                DisableButtons();
                bootloaderState = (int)BOOTLOADER_STATE.PROGRAM;
                WorkerThreadResults = (int)THREAD_STATE.RUNNING;
                WorkerThreadStart.Set();
                tmr_ThreadStatus.Start();
            }
            return true;
        }
        /// <summary>
        /// Writes each detected region in bytesPerPacket chunks with a write command chosen by
        /// region type, skipping all-0xFF chunks and program memory below 2048. The outer loop
        /// makes up to two passes: with pointed_at_config_space false only CONFIG regions are
        /// written, and with it true only the others. With ConfigWordProgramming off, the loop
        /// starts in the second pass and config is not written; with it on, config is written first
        /// and the rest afterwards.
        /// </summary>
        private void ProgramThread()
        {
            int region_index = 0;
            bool pointed_at_config_space = false;
            bool configword_at_end = false;
            SendStatus("Programming Started");
            // This check also covers the packet size. memoryRegionsDetected and bytesPerPacket are
            // set together in QueryThread, and current_address only advances inside the fill loop
            // below, which needs bytesPerPacket above 0.
            if (memoryRegionsDetected < 1)
            {
                SendStatus("Programming Failed: Nothing to program");
                SendResults(THREAD_STATE.FAILED);
                return;
            }
            /* Do not mess with configuration words unless the user specifically wants us to */
            if (!ConfigWordProgramming)
            {
                pointed_at_config_space = true; // skip the config space
            }
            while (!(pointed_at_config_space & configword_at_end))
            {
                for (region_index = 0; region_index <= memoryRegionsDetected - 1; region_index++)
                {
                    MEMORY_REGION region = MemoryRegions[region_index];
                    if (!pointed_at_config_space & region.Type != MemType.MEMORY_REGION_CONFIG)
                        continue;
                    else if (pointed_at_config_space & region.Type == MemType.MEMORY_REGION_CONFIG)
                        continue;

                    // Created per region with a 64-byte payload, so RawData is 69 bytes; the
                    // packet stays that length for a short final chunk, and only Count changes.
                    BootloaderCommand cmd_to_send = new BootloaderCommand(0, bytesPerPacket, 0);

                    /* Select the appropriate write memory command type. */
                    switch (region.Type)
                    {
                        case MemType.MEMORY_REGION_CONFIG:
                            cmd_to_send.Command = BootloaderCommand.BCMND.WT_CONFIG;
                            break;
                        case MemType.MEMORY_REGION_EEDATA:
                            cmd_to_send.Command = BootloaderCommand.BCMND.WR_EE;
                            break;
                        case MemType.MEMORY_REGION_PROGRAM_MEM:
                            cmd_to_send.Command = BootloaderCommand.BCMND.WR_MEM;
                            break;
                    }
                    uint current_address = region.Address;
                    while (current_address < (region.Address + region.Size))
                    {
                        cmd_to_send.Address = (int)current_address;
                        progressStatus = (int)((100 * (current_address - region.Address)) / region.Size);
                        int hexfilebuffer_address = (int)(current_address - region.Address);
                        int j;
                        bool blank_block = true;

                        /* For each packet, build up the data to write. */
                        byte newDataByte;
                        // Bytes left in the region, capped at bytesPerPacket; for the config
                        // region this is 14.
                        int count = (int)((region.Size - hexfilebuffer_address)); // handle end of message stuff
                        if ((count > bytesPerPacket))
                        {
                            count = bytesPerPacket;
                            cmd_to_send.DataLength = count;
                        }
                        // Count is the chunk length in 8-byte units, rounded up: 64 bytes give 8,
                        // and the 14-byte config chunk gives 1, plus 1 for the remainder of 6, so
                        // 2.
                        cmd_to_send.Count = count / 8;
                        if ((count & 7) != 0)
                        {
                            cmd_to_send.Count += 1;
                        }

                        // Copies the chunk and advances current_address itself, so the outer while
                        // needs no separate step; the break at the region end leaves
                        // current_address equal to Address + Size.
                        for (j = 0; j <= bytesPerPacket - 1; j++)
                        {
                            newDataByte = region.Data[hexfilebuffer_address];
                            cmd_to_send.set_Data(j, newDataByte);
                            if (blank_block & newDataByte != 0xFF)
                                blank_block = false;
                            current_address++;
                            if (!(current_address < (region.Address + region.Size)))
                            {
                                break;
                            }
                            hexfilebuffer_address += 1;
                        }
                        // Uses the chunk's start address, so the chunk starting at 0x7C0 is
                        // skipped whole while the one at 0x800 is sent.
                        if (region.Type == MemType.MEMORY_REGION_PROGRAM_MEM & (cmd_to_send.Address) < 2048) // don't overwrite self
                        {
                            blank_block = true;
                        }
                        if (!blank_block)
                        {
                            byte[] data = conn.QueryEx(cmd_to_send.RawData);
                            // A write is accepted only as a 2-byte reply whose first byte echoes
                            // the command; anything else stops programming at that block and
                            // leaves later blocks unwritten.
                            if ((data.Length != 2 || data[0] != cmd_to_send.RawData[0]))
                            {
                                SendStatus("Error programming block at address " + cmd_to_send.Address.ToString());
                                SendResults(THREAD_STATE.FAILED);
                                return;
                            }
                        }
                    }
                }
                // The passes go false, then true, then end, so the loop runs twice when
                // ConfigWordProgramming is set; otherwise it started at true and ends after one
                // pass.
                if (!pointed_at_config_space)
                {
                    pointed_at_config_space = true;
                }
                else
                {
                    configword_at_end = true;
                }
            }

            /* We are now done programming. */
            SendStatus("Programming Complete");
            SendResults(THREAD_STATE.SUCCESS);
        }
        /// <summary>
        /// On SUCCESS the state is set to IDLE so that Verify's IDLE guard passes. Verify then sets
        /// VERIFY and RUNNING within the same tick, so the tick never sees IDLE between programming
        /// and verifying, and update_step does not advance.
        /// </summary>
        private void ProgramMain()
        {
            switch (WorkerThreadResults)
            {
                case (int)THREAD_STATE.RUNNING:
                    break;
                case (int)THREAD_STATE.SUCCESS:
                    bootloaderState = (int)BOOTLOADER_STATE.IDLE;
                    Verify();
                    break;
                default:
                    bootloaderState = (int)BOOTLOADER_STATE.IDLE;
                    WorkerThreadResults = (int)THREAD_STATE.IDLE;
                    break;
            }
        }
        /// <summary>
        /// ConfigWordProgramming and unlockStatus are cleared before the IDLE check, so they are
        /// cleared even when no reset starts.
        /// </summary>
        public bool ResetDevice()
        {
            ConfigWordProgramming = false;
            unlockStatus = false;
            if (bootloaderState == (int)BOOTLOADER_STATE.IDLE)
            {
                DisableButtons();
                bootloaderState = (int)BOOTLOADER_STATE.RESET;
                WorkerThreadResults = (int)THREAD_STATE.RUNNING;
                WorkerThreadStart.Set();
                tmr_ThreadStatus.Start();
            }
            return true;
        }
        /// <summary>
        /// Sends RESET with Count 1 and no payload. Unlike the other commands, success here is an
        /// empty reply, and any returned bytes count as failure.
        /// </summary>
        private void ResetThread()
        {
            BootloaderCommand reset_cmd = new BootloaderCommand((int)BootloaderCommand.BCMND.RESET, 0, 0);
            reset_cmd.Count = 1;
            if (conn.Attached() == false)
            {
                SendStatus("Comms Error");
                SendResults(THREAD_STATE.FAILED);
            }
            else
            {
                progressStatus = (10);
                byte[] tmp = conn.QueryEx(reset_cmd.RawData);
                if (tmp.Length == 0)
                {
                    SendStatus("Device Successfully Reset");
                    SendResults(THREAD_STATE.SUCCESS);
                    progressStatus = 100;
                }
                else
                {
                    SendStatus("Unable to reset the device");
                    SendResults(THREAD_STATE.FAILED);
                }
            }
        }
        private void ResetMain()
        {
            if (!(WorkerThreadResults == (int)THREAD_STATE.RUNNING))
            {
                bootloaderState = (int)BOOTLOADER_STATE.IDLE;
                WorkerThreadResults = (int)THREAD_STATE.IDLE;
            }
        }
        /// <summary>
        /// Runs on the UI thread every millisecond while an operation is active. It shows
        /// progressStatus and takes at most one status line and one result per tick from the
        /// handshakes. Then the state's *Main method, or the IDLE branch, decides what happens
        /// next.
        /// </summary>
        private void ThreadStatus_Tick()
        {
            // Guards against nested ticks: OpenHexFile's modal dialog is shown from inside this
            // method through UpdateStep and pumps messages, so the timer can fire again before
            // this call returns.
            if (inTimer)
                return;
            inTimer = true;
            // Clamped here because the worker writes progressStatus freely, and assigning
            // ProgressBar.Value outside its range throws.
            if (progressStatus > 100)
                progressStatus = 100;
            else if (progressStatus < 0)
                progressStatus = 0;
            progressBar_Status.Value = progressStatus;
            // WaitOne(0) polls without blocking the UI; setting StatusReceived afterwards releases
            // a worker waiting in SendStatus.
            if (StatusSent.WaitOne(0))
            {
                ListBox1.Items.Add(StatusMessage);
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1;
                StatusReceived.Set();
            }
            if (ResultsSent.WaitOne(0))
            {
                WorkerThreadResults = (int)ResultsMessage;
                ResultsReceived.Set();
            }
            switch (bootloaderState)
            {
                case (int)BOOTLOADER_STATE.IDLE:
                    // In IDLE, ResultsMessage still holds the last reported result. The next step
                    // is tried only after a SUCCESS with an update in progress, and update_step++
                    // runs only then. Otherwise the chain ends, the buttons follow the connection
                    // state and the timer stops until the next start method restarts it.
                    if (update_step > 0 && ResultsMessage == THREAD_STATE.SUCCESS && UpdateStep(update_step++))
                        break;
                    update_step = 0;
                    if (conn.Attached())
                        EnableButtons();
                    else
                        DetachButtons();
                    tmr_ThreadStatus.Stop();
                    break;
                case (int)BOOTLOADER_STATE.RESET:
                    this.ResetMain();
                    break;
                case (int)BOOTLOADER_STATE.UNLOCK_CONFIG:
                    this.UnlockMain();
                    break;
                case (int)BOOTLOADER_STATE.READ:
                    this.ReadMain();
                    break;
                case (int)BOOTLOADER_STATE.VERIFY:
                    this.VerifyMain();
                    break;
                case (int)BOOTLOADER_STATE.PROGRAM:
                    this.ProgramMain();
                    break;
                case (int)BOOTLOADER_STATE.ERASEDEV:
                    this.EraseMain();
                    break;
                case (int)BOOTLOADER_STATE.QUERY:
                    this.QueryMain();
                    break;
            }
            inTimer = false;
        }

        // Worker Thread
        private void WorkerThreadMain()
        {
            // Waits for a start signal, runs one job to completion and waits again. Query, erase,
            // verify, program and reset each end with SendResults, which is how the tick learns
            // that a job finished. If the connection reports no device attached, FAILED is sent
            // and the job is not run.
            while (true)
            {
                WorkerThreadStart.WaitOne();
                if (conn.Attached() == false)
                {
                    SendStatus("Error USB Device not attached");
                    SendResults(THREAD_STATE.FAILED);
                }
                else
                {
                    switch (bootloaderState)
                    {
                        case (int)BOOTLOADER_STATE.IDLE:
                            break;
                        case (int)BOOTLOADER_STATE.RESET:
                            ResetThread();
                            break;
                        case (int)BOOTLOADER_STATE.UNLOCK_CONFIG:
                            UnlockConfigThread();
                            break;
                        case (int)BOOTLOADER_STATE.READ:
                            ReadThread();
                            break;
                        case (int)BOOTLOADER_STATE.VERIFY:
                            VerifyThread();
                            break;
                        case (int)BOOTLOADER_STATE.PROGRAM:
                            ProgramThread();
                            break;
                        case (int)BOOTLOADER_STATE.ERASEDEV:
                            EraseThread();
                            break;
                        case (int)BOOTLOADER_STATE.QUERY:
                            QueryThread();
                            break;
                    }
                }
            }
        }
        #endregion
    }
}
