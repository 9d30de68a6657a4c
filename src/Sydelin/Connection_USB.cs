using System;
using System.Text;

namespace Sydelin
{
    /// <summary>
    /// This file implements the Standard Commands message protocol,
    /// a Standard Test Commands Passthru to the USB Port (USB-STD-CMD).
    /// </summary>
    internal class Connection_USB : Connection_Default
    {
        // Message definitions

        // See Figure 1, USB-STD-CMD Message Packet
        // ASCII command string up to MAX_MSG_LENGTH chars not containing \n or \0 and terminated with \0

        // Message Packet Protocol Version
        private const int CMD_PROTOCOL_STDCMD = 1;

        // Total size of command packets with up to MAX_MSG_LENGTH chars of text
        private const int MAX_PKT_LENGTH = 65;

        // Max size of command text for command packets
        private const int MAX_MSG_LENGTH = 58;

        // USB-STD-CMD Message Packet Format
        //
        // FieldName            Bytes
        // Reserved              1
        // CommandProtocol       1
        // SequenceNumber        2
        // CommandLength         1
        // CommandChecksum       2
        // CommandText
        private struct CommandPacket
        {
            public byte protocol_version;
            public ushort sequence_number;
            public byte command_length;
            public byte[] command_text;
            public ushort command_checksum;
        };
		
        private CommandPacket cmd;

        // Respond Message Definitions
        // See Figure 2. USB-STD-CMD Response Packet
        //ASCII response string up to MAX_MSG_LENGTH chars not containing \n or \0 and terminated with \0

        // Message Packet Protocol Version
        private const int CMD_PROTOCOL_STDRESP = 2;
        // Response message packet
        // FieldName		Bytes
        // Reserved         1
        // ResponseProtocol  1
        // SequenceNumber	2
        // ResponseLength	1
        // ResponseChecksum	2
        // ResponseText    
        private struct ResponsePacket
        {
            public byte protocol_version;
            public ushort sequence_number;
            public byte response_length;
            public byte[] response_text;
            public ushort response_checksum;
        };

        private ResponsePacket resp;
        private System.Text.Encoding Encode = Encoding.GetEncoding(1252); // This is the Windows-1252 ANSI encoding

        protected override void Debug(string s)
        {
            if (Globals.DebugOn)
            {
                string myName;
                myName = System.Threading.Thread.CurrentThread.Name;
                Console.WriteLine(myName + name + s);
            }
        }

        private string VelriviaDeviceId = "Vid_282e&Pid_0001";

        private ushort sequence_num = 0;

        public Connection_USB()
        {
            name = ":USB:";

            PortConn = new Port_USB(MAX_PKT_LENGTH, VelriviaDeviceId);
        }

        public override string Query(string str)
        {
            string retVal;

            // Protect against other threads interrupting my
            // transactions	with this instrument.
            retVal = Lock.Enter(name);

            if (retVal != "")
            {
                return retVal;
            }

            if (!PortConn.Attached())
            {
                Lock.Leave(name);
                return "Error: not connected";
            }

            int numRetries = 0;

            retVal = "";

            try
            {
                do
                {
                    // Always "flush" any old data off the port before we send anything.
                    PortConn.Flush();

                    Debug("Query: " + str);
                    if (WritePacket(ref str) == true)
                    {
                        if (ReadPacket(ref retVal))
                        {
                            Lock.Leave(name);
                            Debug("Query: " + retVal);
                            return retVal;
                        }
                    }
                    else
                    {
                        Lock.Leave(name);
                        return "Error: sending";
                    }
                    numRetries++; // Let's try again...
                    try
                    {
                        System.Threading.Thread.Sleep(20 /* msec */);
                    }
                    catch (System.Threading.ThreadInterruptedException) { }

                } while (numRetries < 1);
            }
            catch (Exception ex)
            {
                Lock.Leave(name);
                Debug("Query: Error: " + ex.Message);
                return "Error: comms failure";
            }

            Lock.Leave(name);
            return "Error: waiting for receive";
        }

        public override string Command(string str)
        {
            if (Lock.Enter(name) != "")
                return "Error: couldn't get lock";

            if (!PortConn.Attached())
            {
                Lock.Leave(name);
                return "Error: not connected";
            }

            if (WritePacket(ref str) == true)
            {
                Lock.Leave(name);
                return "";
            }
            else
            {
                Lock.Leave(name);
                return "Error: sending";
            }
        }


        /// <summary>
        /// Reads an answer in the USB-STD-CMD version 1 message protocol.
        /// The bytes of the multi-byte fields are in little-endian order (the low byte is first in the byte stream).
        /// </summary>
        private bool ReadPacket(ref string str)
        {
            int checksum;

            byte[] buffer = new byte[66];

            // Read serial port
            // Packet is between 7 and 65 bytes long (7 bytes + 58 bytes + 0)

            if (PortConn.Read(ref buffer, 0, MAX_PKT_LENGTH, 1000) > 0)
            {
                if (BitConverter.IsLittleEndian == true)
                {
                    // This is the correct endianness already.
                }
                else
                {
                    while (true)    // hang!
                    { }
                }

                // Decode response packet
                resp.protocol_version = buffer[1];
                resp.sequence_number = BitConverter.ToUInt16(buffer, 2);
                resp.response_length = buffer[4];
                resp.response_checksum = BitConverter.ToUInt16(buffer, 5);

                // calculate checksum from the message string
                checksum = 0;
                for (int i = 0; i <= Math.Min((int)resp.response_length, MAX_MSG_LENGTH) - 1; i++)
                    checksum += buffer[7 + i];
                // correct conversion to ASCII
                str = Encode.GetString(buffer, 7, Math.Min((int)resp.response_length, MAX_MSG_LENGTH));

                if (resp.protocol_version != CMD_PROTOCOL_STDRESP)
                {
                    Debug("Packet error: protocol: " + resp.protocol_version + " != " + CMD_PROTOCOL_STDRESP);
                    return false;
                }
                else if (resp.response_length > MAX_MSG_LENGTH)
                {
                    Debug("Packet error: length: " + resp.response_length + " > " + MAX_MSG_LENGTH);
                    return false;
                }
                else if (checksum != resp.response_checksum)
                {
                    Debug("Packet error: checksum: " + checksum + " != " + resp.response_checksum);
                    return false;
                }
                else if (resp.sequence_number != sequence_num)
                {
                    Debug("Packet error: sequence: " + resp.sequence_number + " != " + sequence_num);
                    return false;
                }

                return true;
            }
            return false;
        }


        /// <summary>
        /// Writes a packet in the format of Standard USB commands version 1.
        /// </summary>
        private bool WritePacket(ref string str)
        {
            byte[] buffer = new byte[MAX_PKT_LENGTH + 1];

            int i;

            int retries = 1000;

            //Convert the string to an array of bytes
            cmd.command_text = Encode.GetBytes(str);//make this a byte array
            cmd.command_checksum = 0;

            // Calculate the checksum for this packet
            if (str.Length > MAX_MSG_LENGTH)
                return false;    // Serial command text is too long

            for (i = 0; i <= str.Length - 1; i++)
            {
                cmd.command_checksum += cmd.command_text[i];
                buffer[7 + i] = cmd.command_text[i];
            }

            buffer[7 + str.Length] = (byte)'\0';		// null termination
            cmd.command_length = Convert.ToByte(str.Length);

            if (sequence_num == ushort.MaxValue)
            {
                sequence_num = 0;
            }
            else
            {
                sequence_num++;
            }

            cmd.sequence_number = sequence_num;
            //conversion to the bytes with lsb first
            buffer[0] = 0;
            buffer[1] = 1; //one for standard commands 
            buffer[2] = (byte)(cmd.sequence_number & 0xFF); //lsb
            buffer[3] = (byte)(cmd.sequence_number >> 8); //msb
            buffer[4] = cmd.command_length;
            buffer[5] = (byte)(cmd.command_checksum & 0xFF);//lsb
            buffer[6] = (byte)(cmd.command_checksum >> 8); //msb

            return PortConn.Write(buffer, 0, MAX_PKT_LENGTH, retries);
        }
    }
}
