// Stand-in for the amplifier (the device). It answers the line command set that Sydelin's
// Instrument/Amplifier and the two forms send, one reply line per line received, over TCP with
// one thread per connection. The device state is shared by all connections. A connection whose
// first line is "@GPIB" is the GPIB link of the NI-488.2 stand-in: there, with GPIB_MODE 1, each
// reply is framed [length][checksum][data]['\n']. Port+1 is the serial side (socat links it to a
// pty): the same line commands, and after BOOTLOAD_LKWS the RS-422 bootloader frames, answered
// from a memory image.
// Usage: mono AmpSim.exe [--gsi] <address> [port]      (default port 9761)
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

/// <summary>
/// Serve hands each received line to Execute under the gate lock, so commands run one at a time on
/// the static state. Execute passes the upper-cased first word to Run between two calls: Tick,
/// which adds the time since the last command to runtime if the output is active, and Update, which
/// raises maxTemp and counts a fault when one first appears. Heat, the powers and the fault flag
/// are worked out on each call from powerLimit, the scales and the standby and mute flags: at
/// powerLimit 100, heat is 25 + 0.2 × 100 = 45, under the default tempLimit of 60. Once the
/// bootloader flag is set, bytes on the serial side go to Boot instead.
/// </summary>
static class AmpSim
{
    const string Unknown = "Error: UNRECOGNISED COMMAND";
    const string Bad = "Error: INVALID PARAMETER";
    const string Version = "1.0";
    const double RatedWatts = 100;
    static readonly object gate = new object();
    static readonly CultureInfo inv = CultureInfo.InvariantCulture;

    // Device state (guarded by gate).
    static bool gsi, locked, standby, muted, bootloader, faultWas;
    static string maker = "AmpSim", model = "AMP100", serial = "0";
    static int bootState, gpibMode, gpibAddr = 1, demo, page = 1, faultCount, trips;
    static int powerLimit = 100, tempLimit = 60, coolTime = 30, coolTemp = 40;
    static double scaleFwd = 1, scaleRef = 1, scaleFwd2 = 1, scaleRef2 = 1, maxTemp, runtime;
    static DateTime upSince = DateTime.UtcNow, lastTick = DateTime.UtcNow;
    static readonly byte[] display = new byte[512];

    // Bootloader memory: program flash 32 KB, EEPROM 1 KB, 14 config bytes. Erased = 0xFF.
    // Writes elsewhere are dropped and reads elsewhere give 0xFF.
    static readonly int[] memStart = { 0x000000, 0xF00000, 0x300000 };
    static readonly byte[][] mem = { new byte[0x8000], new byte[0x400], new byte[14] };

    static readonly string[][] helpPublic =
    {
        new[] { "*IDN?", "identification: maker,model,serial,version" },
        new[] { "*TST?", "self test, 1 = pass" },
        new[] { "*STB?", "status byte" },
        new[] { "TYPE?", "amplifier type" },
        new[] { "UPTIME?", "seconds since power on or RESETTIME" },
        new[] { "RUNTIME?", "seconds in operate" },
        new[] { "TEMP?", "temperature now,maximum (C)" },
        new[] { "SUPPLY_A?", "supply A (V)" }, new[] { "SUPPLY_B?", "supply B (V)" }, new[] { "SUPPLY_C?", "supply C (V)" },
        new[] { "POWER?", "forward power (W)" }, new[] { "REFLECTED?", "reflected power (W)" },
        new[] { "OPERATE?", "1 = operating" }, new[] { "FAULT?", "1 = fault" }, new[] { "INTERLOCK?", "1 = interlock open" },
        new[] { "MUTE", "mute the output" }, new[] { "UNMUTE", "operate" }, new[] { "STANDBY", "go to standby" },
        new[] { "LOCK", "lock the front panel" }, new[] { "UNLOCK", "unlock the front panel" }, new[] { "LOCKED?", "1 = locked" },
        new[] { "BOOT_STATE n", "state at power on, 0 = standby, 1 = operate" }, new[] { "BOOT_STATE?", "state at power on" },
        new[] { "GPIB_MODE n", "1 = checksummed GPIB replies" }, new[] { "GPIB_MODE?", "GPIB reply mode" },
        new[] { "GPIB_ADDR n", "GPIB address 1-30" }, new[] { "GPIB_ADDR?", "GPIB address" },
        new[] { "MODE_DEMO?", "1 = demo mode" },
        new[] { "DISP_KEY n", "press front panel key n (1-4)" }, new[] { "DISP_LEDS?", "front panel LEDs" },
        new[] { "DISP_BUF", "take a snapshot of the display" }, new[] { "DISP_BUF? n", "display snapshot part n (0-15), Base64" },
        new[] { "help_all", "this help" }, new[] { "list", "list of commands" },
    };
    static readonly string[][] helpInternal =
    {
        new[] { "SCALE_FWD_OPW x", "forward scale" }, new[] { "SCALE_REF_OPW x", "reflected scale" },
        new[] { "SCALE_FWD2_OPW x", "second forward scale" }, new[] { "SCALE_REF2_OPW x", "second reflected scale" },
        new[] { "COOLTIME_HUK n", "cool down time (x100 ms)" }, new[] { "POWERLIMIT_IOX n", "output limit (%)" },
        new[] { "TEMPLIMIT_KLW n", "temperature limit (C)" }, new[] { "COOLTEMP_HUK n", "fan temperature (C)" },
        new[] { "MODE_DEMO_WOS n", "demo mode 0/1" }, new[] { "SERIAL_QKS n", "set serial number" },
        new[] { "SERIAL_TXT_QKS \"text\"", "set serial text" }, new[] { "MANUF_SET_TEO \"text\"", "set maker" },
        new[] { "MODEL_SET_RSM \"text\"", "set model" }, new[] { "RESETTIME_SIJ", "reset the up time" },
        new[] { "RESETTEMP_SIJ", "reset the maximum temperature" }, new[] { "RESETALL_OPWNUJB", "reset times, temperature and trips" },
        new[] { "BOOTLOAD_LKWS", "enter the bootloader" },
    };

    static int Main(string[] args)
    {
        var a = args.ToList();
        gsi = a.Remove("--gsi");
        if (a.Count < 1)
        {
            Console.Error.WriteLine("usage: AmpSim.exe [--gsi] <address> [port]");
            return 2;
        }
        IPAddress ip = IPAddress.Parse(a[0]);
        int port = a.Count > 1 ? int.Parse(a[1]) : 9761;
        if (gsi) model = "GSI100";
        foreach (var m in mem) for (int i = 0; i < m.Length; i++) m[i] = 0xFF;
        Update();
        var tcp = new TcpListener(ip, port);
        var ser = new TcpListener(ip, port + 1);
        tcp.Start();
        ser.Start();
        new Thread(() => Accept(ser, true)) { IsBackground = true }.Start();
        Accept(tcp, false);
        return 0;
    }

    static void Accept(TcpListener listener, bool serialSide)
    {
        while (true)
        {
            TcpClient c = listener.AcceptTcpClient();
            new Thread(() => Serve(c, serialSide)) { IsBackground = true }.Start();
        }
    }

    static void Serve(TcpClient c, bool serialSide)
    {
        try
        {
            using (c)
            {
                c.NoDelay = true;
                NetworkStream s = c.GetStream();
                var line = new List<byte>();
                List<byte> frame = null;
                bool gpibLink = false, first = true, esc = false;
                int b;
                while ((b = s.ReadByte()) >= 0)
                {
                    bool boot;
                    lock (gate) boot = serialSide && bootloader;
                    if (boot)
                    {
                        line.Clear();
                        // 0x0F starts a frame (repeats are skipped), 0x05 escapes the next byte,
                        // 0x04 ends it. Bytes outside a frame are ignored.
                        if (frame == null) { if (b == 0x0F) frame = new List<byte>(); }
                        else if (esc) { frame.Add((byte)b); esc = false; }
                        else if (b == 0x05) esc = true;
                        else if (b == 0x04) { Send(s, Boot(frame)); frame = null; }
                        else if (b != 0x0F) frame.Add((byte)b);
                        continue;
                    }
                    if (b != '\n')
                    {
                        if (b >= 0x20) line.Add((byte)b);   // control bytes are dropped
                        continue;
                    }
                    string text = Encoding.ASCII.GetString(line.ToArray());
                    line.Clear();
                    if (first && !serialSide && text == "@GPIB")
                    {
                        gpibLink = true;
                        first = false;
                        continue;
                    }
                    first = false;
                    byte[] reply;
                    lock (gate)
                    {
                        string r = Execute(text);
                        reply = gpibLink && gpibMode == 1 && r != "" ? GpibFrame(r) : Encoding.ASCII.GetBytes(r + "\n");
                    }
                    Send(s, reply);
                }
            }
        }
        catch (IOException) { }
        catch (SocketException) { }
        catch (ObjectDisposedException) { }
    }

    static void Send(Stream s, byte[] data)
    {
        if (data != null) s.Write(data, 0, data.Length);
    }

    // [data length][sum of data bytes & 0xFF][data]['\n'], as Connection_GPIB.Query checks it.
    static byte[] GpibFrame(string r)
    {
        byte[] d = Encoding.ASCII.GetBytes(r);
        var f = new List<byte> { (byte)d.Length, (byte)d.Sum(x => x) };
        f.AddRange(d);
        f.Add((byte)'\n');
        return f.ToArray();
    }

    #region line commands

    static string Execute(string text)
    {
        Tick();
        string t = text.Trim();
        int sp = t.IndexOf(' ');
        string word = (sp < 0 ? t : t.Substring(0, sp)).ToUpperInvariant();
        string arg = sp < 0 ? "" : t.Substring(sp + 1).Trim();
        string r = Run(word, arg);
        Update();
        return r;
    }

    static string Run(string word, string arg)
    {
        int n;
        double x;
        switch (word)
        {
            case "*IDN?": return maker + "," + model + "," + serial + "," + Version;
            case "*TST?": return "1";
            case "*ESE": case "*SRE": case "*PRE": return "";   // status enables: no message
            case "*STB?": return Leds().ToString(inv);
            case "TYPE?": return gsi ? "AMP, GSI, 1" : "AMP, STD, 1";
            case "UPTIME?": return ((long)(DateTime.UtcNow - upSince).TotalSeconds).ToString(inv);
            case "RUNTIME?": return ((long)runtime).ToString(inv);
            case "TEMP?": return F(Heat()) + "," + F(maxTemp);
            case "SUPPLY_A?": return F(SupplyA());
            case "SUPPLY_B?": return F(15.0);
            case "SUPPLY_C?": return F(5.0);
            case "POWER?": return F(Fwd());
            case "REFLECTED?": return F(Ref());
            case "OPERATE?": return Active() ? "1" : "0";
            case "FAULT?": return Fault() ? "1" : "0";
            case "INTERLOCK?": return "0";
            case "MODE_DEMO?": return demo.ToString(inv);
            case "LOCKED?": return locked ? "1" : "0";
            case "BOOT_STATE?": return bootState.ToString(inv);
            case "GPIB_MODE?": return gpibMode.ToString(inv);
            case "GPIB_ADDR?": return gpibAddr.ToString(inv);
            case "SCALE_FWD_OPW?": return G(scaleFwd);
            case "SCALE_REF_OPW?": return G(scaleRef);
            case "SCALE_FWD2_OPW?": return G(scaleFwd2);
            case "SCALE_REF2_OPW?": return G(scaleRef2);
            case "COOLTIME_HUK?": return coolTime.ToString(inv);
            case "POWERLIMIT_IOX?": return powerLimit.ToString(inv);
            case "TEMPLIMIT_KLW?": return tempLimit.ToString(inv);
            case "COOLTEMP_HUK?": return coolTemp.ToString(inv);
            case "LOCK": locked = true; return "OK";
            case "UNLOCK": locked = false; return "OK";
            case "MUTE": muted = true; return "OK";
            case "UNMUTE": muted = false; standby = false; return "OK";
            case "STANDBY": standby = true; return "OK";
            case "BOOT_STATE": if (!Int(arg, 0, 1, out n)) return Bad; bootState = n; return "OK";
            case "GPIB_MODE": if (!Int(arg, 0, 1, out n)) return Bad; gpibMode = n; return "OK";
            case "GPIB_ADDR": if (!Int(arg, 1, 30, out n)) return Bad; gpibAddr = n; return "OK";
            case "MODE_DEMO_WOS": if (!Int(arg, 0, 1, out n)) return Bad; demo = n; return "OK";
            case "COOLTIME_HUK": if (!Int(arg, 0, 9999, out n)) return Bad; coolTime = n; return "OK";
            case "POWERLIMIT_IOX": if (!Int(arg, 0, 100, out n)) return Bad; powerLimit = n; return "OK";
            case "TEMPLIMIT_KLW": if (!Int(arg, 0, 150, out n)) return Bad; tempLimit = n; return "OK";
            case "COOLTEMP_HUK": if (!Int(arg, 0, 150, out n)) return Bad; coolTemp = n; return "OK";
            case "SCALE_FWD_OPW": if (!Num(arg, out x)) return Bad; scaleFwd = x; return "OK";
            case "SCALE_REF_OPW": if (!Num(arg, out x)) return Bad; scaleRef = x; return "OK";
            case "SCALE_FWD2_OPW": if (!Num(arg, out x)) return Bad; scaleFwd2 = x; return "OK";
            case "SCALE_REF2_OPW": if (!Num(arg, out x)) return Bad; scaleRef2 = x; return "OK";
            case "SERIAL_QKS": if (!Int(arg, 0, int.MaxValue, out n)) return Bad; serial = n.ToString(inv); return "OK";
            case "SERIAL_TXT_QKS": if (Unquote(arg) == "") return Bad; serial = Unquote(arg); return "OK";
            case "MANUF_SET_TEO": if (Unquote(arg) == "") return Bad; maker = Unquote(arg); return "OK";
            case "MODEL_SET_RSM": if (Unquote(arg) == "") return Bad; model = Unquote(arg); return "OK";
            case "RESETTIME_SIJ": upSince = DateTime.UtcNow; return "OK";
            case "RESETTEMP_SIJ": maxTemp = 0; return "OK";
            case "RESETALL_OPWNUJB":
                upSince = DateTime.UtcNow; runtime = 0; maxTemp = 0; trips = 0; faultCount = 0;
                return "OK";
            case "DISP_KEY": if (!Int(arg, 1, 4, out n)) return Bad; page = n; return "OK";
            case "DISP_LEDS?":
                if (!gsi) return Leds().ToString(inv);
                return (Active() ? 0xFF : 0) + "," + ((Active() ? 0x80 : 0) | (Fault() ? 1 : 0)) + "," +
                    ((standby ? 1 : 0) | (locked ? 2 : 0) | (Active() ? 0x80 : 0));
            case "DISP_BUF": Draw(); return "OK";
            case "DISP_BUF?": if (!Int(arg, 0, 15, out n)) return Bad; return Convert.ToBase64String(display, n * 32, 32);
            case "HELP_ALL": return string.Join("\\r\\n", helpPublic.Select(h => h[0] + " - " + h[1]));
            case "LIST": return string.Join("\\r\\n", helpPublic.Concat(helpInternal).Select(h => h[0]));
            case "HELP_VULCAN": return string.Join("\\r\\n", helpInternal.Select(h => h[0] + " - " + h[1]));
            case "BOOTLOAD_LKWS": bootloader = true; return "OK";
        }
        if (gsi)
        {
            switch (word)
            {
                // Fault groups: modules 1-8 + driver, 9 more module lines, 4 PSU lines, 4 spare.
                case "F_STATE?": return FaultGroups(Fault() ? 1 << 18 : 0);
                case "F_TRIP?": return FaultGroups(trips << 18);
                case "F_LOC?": return faultCount.ToString(inv);
                case "STATUS?": return Fault() ? "FAULT" : standby ? "STANDBY" : muted ? "MUTE" : "OPERATE";
            }
        }
        return Unknown;
    }

    static bool Int(string s, int lo, int hi, out int v)
    {
        v = 0;
        decimal d;
        if (!decimal.TryParse(s, NumberStyles.Float, inv, out d) || d < lo || d > hi) return false;
        v = (int)Math.Round(d);
        return true;
    }

    static bool Num(string s, out double v)
    {
        return double.TryParse(s, NumberStyles.Float, inv, out v);
    }

    static string Unquote(string s)
    {
        return s.Length >= 2 && s[0] == '"' && s[s.Length - 1] == '"' ? s.Substring(1, s.Length - 2) : s;
    }

    static string F(double v) { return v.ToString("0.0", inv); }

    static string G(double v) { return v.ToString("G", inv); }

    static string FaultGroups(int bits)
    {
        var sb = new StringBuilder();
        int[] sizes = { 9, 9, 4, 4 };
        int k = 0;
        for (int g = 0; g < 4; g++)
        {
            if (g > 0) sb.Append(", ");
            for (int i = 0; i < sizes[g]; i++, k++) sb.Append((bits >> k & 1) != 0 ? '1' : '0');
        }
        return sb.ToString();
    }

    #endregion

    #region the amplifier model

    static bool Operating() { return !standby && !muted; }

    // Heat rises with the output; above the temperature limit the amplifier trips.
    static double Heat() { return Operating() ? 25 + 0.2 * RatedWatts * powerLimit / 100 : 25; }

    static bool Fault() { return Heat() > tempLimit; }

    static bool Active() { return Operating() && !Fault(); }

    static double Fwd() { return Active() ? RatedWatts * powerLimit / 100 * scaleFwd : 0; }

    static double Ref() { return Active() ? 0.02 * RatedWatts * powerLimit / 100 * scaleRef : 0; }

    static double SupplyA() { return 48.0 - Fwd() / 100; }

    static int Leds() { return (Fault() ? 1 : 0) | (locked ? 4 : 0) | (standby ? 8 : 0); }

    static void Tick()
    {
        DateTime now = DateTime.UtcNow;
        if (Active()) runtime += (now - lastTick).TotalSeconds;
        lastTick = now;
    }

    static void Update()
    {
        maxTemp = Math.Max(maxTemp, Heat());
        bool f = Fault();
        if (f && !faultWas)
        {
            faultCount++;
            trips |= 1;
        }
        faultWas = f;
    }

    #endregion

    #region display: 128 x 32 pixels, 4 bands of 128 bytes, a byte is 8 pixels down (bit 0 at top)

    static readonly byte[][] font =
    {
        new byte[] { 0x1F, 0x11, 0x1F }, new byte[] { 0x00, 0x1F, 0x00 }, new byte[] { 0x1D, 0x15, 0x17 },
        new byte[] { 0x15, 0x15, 0x1F }, new byte[] { 0x07, 0x04, 0x1F }, new byte[] { 0x17, 0x15, 0x1D },
        new byte[] { 0x1F, 0x15, 0x1D }, new byte[] { 0x01, 0x01, 0x1F }, new byte[] { 0x1F, 0x15, 0x1F },
        new byte[] { 0x17, 0x15, 0x1F },
    };

    // Each key selects a page of four values; a band shows a value in digits and as a bar.
    static void Draw()
    {
        double[][] pages =
        {
            new[] { Fwd(), Ref(), Heat(), Active() ? 1 : 0 },
            new[] { SupplyA(), 15.0, 5.0, Fault() ? 1 : 0 },
            new[] { (DateTime.UtcNow - upSince).TotalSeconds, runtime, maxTemp, demo },
            new double[] { gpibAddr, gpibMode, bootState, locked ? 1 : 0 },
        };
        Array.Clear(display, 0, display.Length);
        double[] v = pages[page - 1];
        for (int band = 0; band < 4; band++)
        {
            Text(band, 0, v[band].ToString("0.#", inv));
            int len = (int)Math.Min(88, Math.Max(0, v[band]));
            for (int i = 0; i < len; i++) display[band * 128 + 32 + i] = 0x1C;
        }
        Text(0, 125, page.ToString(inv));
    }

    static void Text(int band, int x, string s)
    {
        foreach (char ch in s)
        {
            byte[] cols = ch >= '0' && ch <= '9' ? font[ch - '0'] : ch == '.' ? new byte[] { 0x10 } : ch == '-' ? new byte[] { 4, 4, 4 } : new byte[0];
            foreach (byte c in cols)
                if (x < 128) display[band * 128 + x++] = (byte)(c << 1);
            x++;
        }
    }

    #endregion

    #region serial side: bootloader frames

    // f: the un-escaped payload with its checksum byte. A bad checksum gets no answer.
    static byte[] Boot(List<byte> f)
    {
        if (f.Count < 2 || (f.Sum(x => x) & 0xFF) != 0) return null;
        byte[] p = f.Take(f.Count - 1).ToArray();
        int cmd = p[0];
        int count = p.Length > 1 ? p[1] : 0;
        int addr = p.Length > 4 ? p[2] | p[3] << 8 | p[4] << 16 : 0;
        lock (gate)
        {
            switch (cmd)
            {
                case 0x0: // RD_VER: version 1.2 (minor, then major)
                    return Frame(new byte[] { 0x0, 2, 2, 1 });
                case 0x1: // RD_MEM, RD_EE, RD_CONFIG: command, count, address, the data
                case 0x4:
                case 0x6:
                    var r = new List<byte> { (byte)cmd, (byte)count, (byte)addr, (byte)(addr >> 8), (byte)(addr >> 16) };
                    for (int i = 0; i < count; i++) r.Add(Peek(addr + i));
                    return Frame(r.ToArray());
                case 0x3: // ER_MEM: count rows of 64 bytes
                    for (int i = 0; i < count * 64; i++) Poke(addr + i, 0xFF);
                    return Frame(new byte[] { (byte)cmd });
                case 0x2: // WR_MEM, WR_EE, WT_CONFIG, WR_MEM_EOF: count units of 8 bytes
                case 0x5:
                case 0x7:
                case 0x8:
                    int n = Math.Min(count * 8, Math.Max(0, p.Length - 5));
                    for (int i = 0; i < n; i++) Poke(addr + i, p[5 + i]);
                    return Frame(new byte[] { (byte)cmd });
                case 0x9: // RESET: no answer, back to the line commands
                    bootloader = false;
                    return null;
            }
        }
        return null;
    }

    static byte Peek(int a)
    {
        for (int i = 0; i < mem.Length; i++)
            if (a >= memStart[i] && a < memStart[i] + mem[i].Length) return mem[i][a - memStart[i]];
        return 0xFF;
    }

    static void Poke(int a, byte v)
    {
        for (int i = 0; i < mem.Length; i++)
            if (a >= memStart[i] && a < memStart[i] + mem[i].Length) mem[i][a - memStart[i]] = v;
    }

    // 0x0F 0x0F, payload, two's-complement checksum, 0x04; 0x04/0x05/0x0F escaped by 0x05.
    static byte[] Frame(byte[] payload)
    {
        var f = new List<byte> { 0x0F, 0x0F };
        foreach (byte b in payload.Concat(new[] { (byte)(-payload.Sum(x => x) & 0xFF) }))
        {
            if (b == 0x04 || b == 0x05 || b == 0x0F) f.Add(0x05);
            f.Add(b);
        }
        f.Add(0x04);
        return f.ToArray();
    }

    #endregion
}
