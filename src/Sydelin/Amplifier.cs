/*
 * Wraps an instrument connection with amplifier commands, most of them properties whose getter
 * sends a keyword ending in "?" and returns the raw reply text, and whose setter sends the same
 * keyword followed by a value. Every call goes through the conn field inherited from Instrument.
 * Nothing reaches an amplifier until Instrument.Open has picked a transport; before that, conn is
 * the Connection_Default set by the constructor. Display is the one multi-step path: it requests
 * the display buffer, then fetches sixteen Base64 chunks and decodes each into a shared 512-byte
 * array. Properties returns the readable property names found by reflection.
 */
using System;
using System.Collections.Generic;

namespace Sydelin
{
    /// <summary>
    /// This is a class that implements low-level commands
    /// for generic SydeLin amplifiers.  It is based on
    /// functions that we have seen on several instruments,
    /// therefore it is liable to have mis-identified
    /// functions.
    /// </summary>
    internal class Amplifier : Instrument
    {
        /// <summary>
        /// Builds the list from the public methods of Amplifier, inherited ones included, whose
        /// names contain "get_", which is how C# names property getter methods; the first four
        /// characters are cut, so get_Uptime becomes Uptime. Write-only properties such as
        /// RemoteKey have no getter and do not appear. Getters inherited from Instrument, such as
        /// Identification and Type, do appear.
        /// </summary>
        public string[] Properties()
        {
            //get the methods of properties of this class using reflections
            System.Reflection.MethodInfo[] methodInfos = typeof(Amplifier).GetMethods();
            List<String> matchedMethod = new List<String>();

            //go through all the methods
            for (int i = 0; i < methodInfos.Length; i++)
            {
                String name = methodInfos[i].Name;
                //check if the method is a property getter
                //the method must contain the get_
                if (name.Contains("get_"))
                {
                    //remove the get_
                    matchedMethod.Add(name.Remove(0, 4));
                }
            }

            //return the array of method names in string
            return matchedMethod.ToArray();

        }

        //Create instruments properties
        #region properties

        #region identification

        //commands that are usually in get methods

        public String Uptime
        {
            get
            {
                // Each getter here returns the reply text unchanged, including any "Error: ..."
                // string the connection produces, so callers have to inspect the text themselves.
                return conn.Query("UPTIME?");
            }
        }

        public String Runtime
        {
            get
            {
                return conn.Query("RUNTIME?");
            }
        }

        public String Temp
        {
            get
            {
                return conn.Query("TEMP?");
            }
        }

        public String SupplyA
        {
            get
            {
                return conn.Query("SUPPLY_A?");
            }
        }

        public String SupplyB
        {
            get
            {
                return conn.Query("SUPPLY_B?");
            }
        }

        public String SupplyC
        {
            get
            {
                return conn.Query("SUPPLY_C?");
            }
        }

        public String Power
        {
            get
            {
                return conn.Query("POWER?");
            }
        }

        public String Reflected
        {
            get
            {
                return conn.Query("REFLECTED?");
            }
        }

        public String Operate
        {
            get
            {
                return conn.Query("OPERATE?");
            }
        }

        public String Fault
        {
            get
            {
                return conn.Query("FAULT?");
            }
        }

        public String Interlock
        {
            get
            {
                return conn.Query("INTERLOCK?");
            }
        }

        public String Demo
        {
            get
            {
                // The property is named Demo but queries MODE_DEMO?; SetDemo below sends the
                // matching setter keyword.
                return conn.Query("MODE_DEMO?");
            }
        }

        #endregion
        #region control

        // control of the instrument
        //read an write one command
        public String Locked
        {
            get
            {
                return conn.Query("LOCKED?");
            }
            // Only the exact string "1" locks; any other value, null and "true" included, sends
            // UNLOCK. Query is used, so the setter waits for a reply and then discards it.
            set
            {
                if (value == "1")
                {
                    conn.Query("LOCK");
                }
                else
                {
                    conn.Query("UNLOCK");
                }
            }
        }

        public String BootState
        {
            get
            {
                return conn.Query("BOOT_STATE?");
            }
            set
            {
                int val;
                // TryParse accepts surrounding whitespace and a leading sign, but the original
                // text, not val, is sent, so "01" passes the range check and goes out as
                // "BOOT_STATE 01". Values other than 0 and 1, and non-numeric text, are dropped
                // with no command sent and no error.
                if (int.TryParse(value, out val))
                {
                    //check if it is in range
                    if (val >= 0 && val < 2)
                    {
                        conn.Query("BOOT_STATE " + value);
                    }
                }
            }
        }

        public String GpibAddress
        {
            get
            {
                return conn.Query("GPIB_ADDR?");
            }
            set
            {
                int val;
                // Only 1 to 30 passes, and the parsed number is sent rather than the text, so "05"
                // goes out as "GPIB_ADDR 5"; anything else is ignored silently.
                if (int.TryParse(value, out val))
                {
                    //check if it is in range
                    if (val > 0 && val < 31)
                    {
                        conn.Query("GPIB_ADDR " + val);
                    }
                }
            }
        }

        public String GpibMode
        {
            get
            {
                return conn.Query("GPIB_MODE?");
            }
            // Any value other than the exact string "1" selects mode 0.
            set
            {
                if (value == "1")
                {
                    conn.Query("GPIB_MODE 1");
                }
                else
                {
                    conn.Query("GPIB_MODE 0");
                }
            }
        }

        public string Standby()
        {
            return conn.Query("STANdby");
        }

        #endregion

        #region display

        /// <summary>
        /// Decodes Base64 text into bytestream starting at bytepos, writing three bytes per four
        /// characters, except in a padded last group. Characters outside the table, or a write past
        /// the array end, raise an Exception. Output size is not checked in advance, so the array
        /// must have room for every decoded byte.
        /// </summary>
        private void decode_base64(string in_str, ref byte[] bytestream, int bytepos)
        {
            try
            {
                // The lookup table is built on first use and kept in fields for later calls; 0xFF
                // marks every character code that is not in the alphabet.
                if (!decoder_initialised)
                {
                    for (int i = 0; i <= decode_vector.Length - 1; i++)
                        decode_vector[i] = 0xFF;

                    byte j = 0;
                    foreach (char c in decode_string)
                    {
                        // Each alphabet character maps to its position, 0 to 63.
                        decode_vector[(int)c] = j;
                        j += 1;
                    }

                    // extra values
                    decode_vector[(int)'='] = 0x00;

                    decoder_initialised = true;
                }

                // Input whose length is not a multiple of four is padded, e.g. 6 characters become
                // 8 with two '=' added, so the final group is then handled as padded.
                while (in_str.Length % 4 != 0)
                {
                    in_str = in_str + "=";
                }

                int in_len;

                in_len = in_str.Length;

                // After padding, only an empty string is shorter than four characters.
                if (in_len < 4)
                {
                    throw new Exception("Error: Bad Base64 length");
                }

                int pad_len = 0;

                // Only trailing padding shortens the output: pad_len 2 keeps one byte of the last
                // group and pad_len 1 keeps two.
                if (in_str.EndsWith("=="))
                {
                    pad_len = 2;
                }
                else if (in_str.EndsWith("="))
                {
                    pad_len = 1;
                }

                System.IO.StringReader sr = new System.IO.StringReader(in_str);

                UInt32 temp, temp2, temp3, temp4, three_bytes;

                byte the_one, the_two, the_three;

                int len;

                len = (in_len * 3 / 4) - 3;

                int outpos = bytepos;

                for (int i = 0; i <= in_len - 4; i = i + 4)
                {
                    // Each character code is used as a table index; a code above 255 falls outside
                    // the 256-entry table and ends in the catch below.
                    temp = decode_vector[sr.Read()];
                    temp2 = decode_vector[sr.Read()];
                    temp3 = decode_vector[sr.Read()];
                    temp4 = decode_vector[sr.Read()];

                    if (temp == 0xFF || temp2 == 0xFF || temp3 == 0xFF || temp4 == 0xFF)
                    {
                        throw new Exception("Error: Invalid Base64 data");
                    }

                    //I had to break up the steps to get the math to line up with the C version.
                    three_bytes = ((temp) << 18) | ((temp2) << 12) | ((temp3) << 6) | (temp4);

                    // Four 6-bit values pack into 24 bits. For sextets 1, 2, 3 and 4:
                    // (1<<18)|(2<<12)|(3<<6)|4 = 0x0420C4, which splits into the bytes 0x04, 0x20
                    // and 0xC4.
                    the_one = (byte)((three_bytes & 0x00ff0000) >> 16);
                    the_two = (byte)((three_bytes & 0x0000ff00) >> 8);
                    the_three = (byte)((three_bytes & 0x000000ff));

                    // Every group but the last, and the last group when it is unpadded, writes all
                    // three bytes.
                    if (i != in_len - 4 || pad_len == 0)
                    {
                        bytestream[outpos + 0] = the_one;
                        bytestream[outpos + 1] = the_two;
                        bytestream[outpos + 2] = the_three;

                        outpos = outpos + 3;
                    }
                    else
                    {
                        if (pad_len == 1)
                        {
                            bytestream[outpos + 0] = the_one;
                            bytestream[outpos + 1] = the_two;

                            outpos = outpos + 2;
                        }
                        else
                        {
                            bytestream[outpos + 0] = the_one;
                            outpos++;
                        }
                    }
                }
            }
            catch (IndexOutOfRangeException)
            {
                // Both a bad table index and a write past the end of bytestream are reported with
                // this one message.
                throw new Exception("Error: Index out of range");
            }
        }

        /// <summary>
        /// Shared result buffer for Display: 16 chunks of 32 bytes fill it exactly. Every Display
        /// call overwrites it and returns this same array.
        /// </summary>
        Byte[] pixel_bytes = new Byte[512];

        /// <summary>
        /// Indexed by character code; filled lazily by decode_base64.
        /// </summary>
        byte[] decode_vector = new byte[256];

        bool decoder_initialised = false;

        /// <summary>
        /// The standard Base64 alphabet, whose order gives each character its 6-bit value.
        /// </summary>
        string decode_string = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/";

        public Byte[] Display

        {
            get
            {
                //read the display command
                string temp;

                // DISP_BUF without "?" is sent first, and an "Error" reply stops the read before
                // any chunk is fetched.
                temp = conn.Query("DISP_BUF");

                if (temp.StartsWith("Error"))
                    throw new Exception(temp);

                // Chunk i is written at offset i*32, so chunk 15 lands at bytes 480 to 511. A
                // chunk that decodes to more than 32 bytes spills into the next chunk's slot, and
                // anything past byte 511 raises the range error.
                for (int i = 0; i <= 15; i++)
                {
                    string query = "DISP_BUF? " + i;

                    temp = conn.Query(query);

                    if (temp.StartsWith("Error"))
                        throw new Exception(temp);

                    // On a reply starting with NUL, this calls InterfaceClear on the connection
                    // directly, bypassing Instrument's GPIB-only check, and the loop then goes on
                    // to decode that same reply.
                    if (temp.StartsWith("\0"))
                    {
                        //We must have seen a FAULT, restart as the command was unable to complete.
                        conn.InterfaceClear();
                    }

                    // get decoded bits, and insert into this byte string...
                    decode_base64(temp, ref pixel_bytes, (i * 32));
                }
                // A caller that keeps this array sees its contents change on the next Display
                // read.
                return pixel_bytes;
            }
        }

        /// <summary>
        /// Write-only. The value is concatenated through its string form, so null sends "DISP_KEY "
        /// with nothing after it.
        /// </summary>
        public Object RemoteKey
        {
            set
            {
                //write to the remote key the given value
                conn.Query("DISP_KEY " + value);
            }
        }

        //create structure for the LED values
        public struct Leds
        {
            /// <summary>
            /// Each field mirrors one bit of the DISP_LEDS? reply, from bit 0 for Fault up to bit 7
            /// for Unused4.
            /// </summary>
            public bool Fault;
            public bool Interlock;
            public bool Local;
            public bool Standby;
            public bool Unused1;
            public bool Unused2;
            public bool Unused3;
            public bool Unused4;
        }

        /// <summary>
        /// Reused on every RemoteLeds read; because Leds is a struct, callers receive a copy that
        /// later reads do not change.
        /// </summary>
        Leds led_return;

        int led_value;

        public Leds RemoteLeds
        {
            get
            {
                string temp;

                temp = conn.Query("DISP_LEDS?");
                try
                {
                    // This uses Contains, not StartsWith, so "Error" anywhere in the reply counts
                    // as a failure.
                    if (temp.Contains("Error"))
                    {
                        throw new Exception(temp);
                    }

                    // Example: a reply of "5" sets bits 0 and 2, so Fault and Local are true and
                    // the rest false. Bits above 7 are ignored.
                    led_value = int.Parse(temp);

                    led_return.Fault = Convert.ToBoolean(led_value & 1);
                    led_return.Interlock = Convert.ToBoolean(led_value & 2);
                    led_return.Local = Convert.ToBoolean(led_value & 4);
                    led_return.Standby = Convert.ToBoolean(led_value & 8);
                    led_return.Unused1 = Convert.ToBoolean(led_value & 16);
                    led_return.Unused2 = Convert.ToBoolean(led_value & 32);
                    led_return.Unused3 = Convert.ToBoolean(led_value & 64);
                    led_return.Unused4 = Convert.ToBoolean(led_value & 128);
                }
                catch (Exception)
                {
                    // Error replies and text that int.Parse rejects both end here, so an all-false
                    // result cannot be told apart from a failed read.
                    led_return.Fault = false;
                    led_return.Interlock = false;
                    led_return.Local = false;
                    led_return.Standby = false;
                    led_return.Unused1 = false;
                    led_return.Unused2 = false;
                    led_return.Unused3 = false;
                    led_return.Unused4 = false;
                }

                return led_return;
            }
        }
        #endregion

        #region amplifier configuration

        // amplifier configuration
        public void StartBootloader()
        {
            // Uses Command rather than Query, then blocks the calling thread for 200 ms before
            // returning.
            conn.Command("BOOTLOAD_LKWS");
            System.Threading.Thread.Sleep(200);
        }

        public string SetSN(object serial_number)
        {
            // The object goes in through concatenation, so its ToString output is what gets sent.
            return conn.Query("SERIAL_QKS " + serial_number);
        }

        public string SetSNText(string serial_text)
        {
            // The text is placed between double quotes as given, and the reply is returned
            // unchanged.
            return conn.Query("SERIAL_TXT_QKS \"" + serial_text + "\"");
        }

        public string ClearTime()
        {
            // this resets the Iso?/Uptime? timer
            return conn.Query("RESETTIME_SIJ");
        }

        public string ClearTemp()
        {
            // clears the max temperature
            return conn.Query("RESETTEMP_SIJ");
        }

        public string ClearAll()
        {
            // clears the power and temperature
            return conn.Query("RESETALL_OPWNUJB");
        }

        public string SetManuf(string str)
        {
            // sets the manufacturing identify
            return conn.Query("MANUF_SET_TEO \"" + str + "\"");
        }

        public string SetModel(string str)
        {
            return conn.Query("MODEL_SET_RSM \"" + str + "\"");
        }

        public string SetDemo(string str)
        {
            // Unlike SetModel and SetManuf, the value is sent without quotes.
            return conn.Query("MODE_DEMO_WOS " + str);
        }

        #endregion

        #region Scaler

        /// <summary>
        /// These scaler and limit properties pass values through with no parsing or range check,
        /// and their setters discard the reply.
        /// </summary>
        public string ScaleFwd
        {
            get
            {
                return conn.Query("SCALE_FWD_OPW?");
            }
            set
            {
                conn.Query("SCALE_FWD_OPW " + value);
            }
        }

        public string ScaleRef
        {
            get
            {
                return conn.Query("SCALE_REF_OPW?");
            }
            set
            {
                conn.Query("SCALE_REF_OPW " + value);
            }
        }

        public string ScaleFwd2
        {
            get
            {
                return conn.Query("SCALE_FWD2_OPW?");
            }
            set
            {
                conn.Query("SCALE_FWD2_OPW " + value);
            }
        }

        public string ScaleRef2
        {
            get
            {
                return conn.Query("SCALE_REF2_OPW?");
            }
            set
            {
                conn.Query("SCALE_REF2_OPW " + value);
            }
        }

        /// <summary>
        /// CoolDownTime and FanTemperature differ only by COOLTIME versus COOLTEMP in their
        /// keywords.
        /// </summary>
        public string CoolDownTime
        {
            get
            {
                return conn.Query("COOLTIME_HUK?");
            }
            set
            {
                conn.Query("COOLTIME_HUK " + value);
            }
        }

        public string OutputLimit
        {
            get
            {
                return conn.Query("POWERLIMIT_IOX?");
            }
            set
            {
                conn.Query("POWERLIMIT_IOX " + value);
            }
        }

        public string TemperatureLimit
        {
            get
            {
                return conn.Query("TEMPLIMIT_KLW?");
            }
            set
            {
                conn.Query("TEMPLIMIT_KLW " + value);
            }
        }

        public string FanTemperature
        {
            get
            {
                return conn.Query("COOLTEMP_HUK?");
            }
            set
            {
                conn.Query("COOLTEMP_HUK " + value);
            }
        }

        #endregion
        #endregion
        #region initialise

        /// <summary>
        /// The body is empty; Instrument's constructor runs first and builds every connection,
        /// leaving conn on the default connection until Open succeeds.
        /// </summary>
        public Amplifier()
        {

        }
        #endregion

    }
}
