// The QSD instrument stand-in's device: its state (kept in a JSON file between runs), the
// channel values it computes from the time, and its answer to each frame SONIC sends.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.Json;

class State
{
    public uint Serial { get; set; } = 12345;
    public byte Type { get; set; } = 5;
    public byte Rev { get; set; } = 3;
    public byte Ver { get; set; } = 24;
    public byte Opt { get; set; } = 0x3F;
    public byte Pcb { get; set; } = 25;
    public ushort Build { get; set; } = 101;
    /// <summary>Device clock minus the PC's local clock, in seconds.</summary>
    public long ClockOffset { get; set; }
    public byte[] Cdt { get; set; }
    /// <summary>Scheme memory that LOADLG fills and GETMEM reads.</summary>
    public byte[] Memory { get; set; } = new byte[Device.MemorySize];
    public bool Scheme { get; set; }
    public ushort Scan { get; set; } = 0xFFFF;
    public ushort Lint { get; set; }
    public ushort Lsiz { get; set; }
    public byte[] Name { get; set; } = new byte[8];
    public ushort Scsz { get; set; }
    public ushort Ftsz { get; set; }
    public ushort Lgsz { get; set; }
    /// <summary>Device time of the first log record.</summary>
    public uint Tofl { get; set; }
    public short TiltX { get; set; } = 4;
    public short TiltY { get; set; } = -2;
}

class Device
{
    public const int MemorySize = 0x10000;
    public const int Scad = 0x100;          // scheme address: LOADLG offset 0 lands here
    public const int Bk0a = 0xF000;         // the current FTU values block that GETMEM reads
    public const int BufK = 64;             // log ring capacity in KB
    public const double MmHz = 0.4282;      // SONIC's Doppler Hz to mm/s factor
    public const double Width = 2.0;        // channel width in m, for the flow

    public State S;
    readonly string file;
    int measurements;
    // Firmware upload: LOADFM blocks in order, PROGFM table, .seb block counter.
    readonly List<byte[]> firmware = new List<byte[]>();
    bool firmwareGood;
    int sebNext;
    // DSO window settings of the last DSOSAMPL.
    byte[] dso = new byte[12];

    public Device(string stateFile)
    {
        file = stateFile;
        if (File.Exists(file)) S = JsonSerializer.Deserialize<State>(File.ReadAllText(file));
        if (S == null) S = new State();
        if (S.Cdt == null) S.Cdt = FactoryCdt();
        Save();
    }

    public void Save() => File.WriteAllText(file, JsonSerializer.Serialize(S));

    public byte Address => S.Cdt[1];

    // ---------- CRC as SONIC's calc_CRC computes it (CCITT, appended high byte first) ----------
    public static ushort Crc(byte[] b, ushort acc = 0xFFFF, int from = 0, int to = -1)
    {
        if (to < 0) to = b.Length;
        for (int i = from; i < to; i++)
        {
            acc = (ushort)(acc >> 8 | acc << 8);
            acc ^= b[i];
            acc ^= (ushort)((acc & 0xFF) >> 4);
            acc ^= (ushort)(acc << 12);
            acc ^= (ushort)((acc & 0xFF) << 5);
        }
        return acc;
    }

    public static byte[] WithCrc(byte[] frame)
    {
        var crc = Crc(frame);
        var r = new byte[frame.Length + 2];
        frame.CopyTo(r, 0);
        r[^2] = (byte)(crc >> 8);
        r[^1] = (byte)crc;
        return r;
    }

    static void Put16(byte[] b, int i, int v) { b[i] = (byte)v; b[i + 1] = (byte)(v >> 8); }
    static void Put32(byte[] b, int i, long v) { for (int k = 0; k < 4; k++) b[i + k] = (byte)(v >> (8 * k)); }
    static ushort Get16(byte[] b, int i) => (ushort)(b[i] | b[i + 1] << 8);
    static short Get16S(byte[] b, int i) => (short)(b[i] | b[i + 1] << 8);
    static uint Get32(byte[] b, int i) => (uint)(b[i] | b[i + 1] << 8 | b[i + 2] << 16 | b[i + 3] << 24);

    /// <summary>The settings table as it leaves the factory, with valid CRCs in segments D and A.</summary>
    byte[] FactoryCdt()
    {
        var c = new byte[512];
        c[0] = 128; c[1] = 0; Put16(c, 2, (int)(S.Serial & 0xFFFF)); c[4] = S.Type; c[5] = S.Opt; c[6] = S.Rev; c[7] = S.Ver;
        Put16(c, 8, 5);                 // auto refresh, s
        Put16(c, 10, 0x1007);           // logger at power on, data logger, resume; PW velocity
        Put16(c, 12, 0x0F1F);           // ultrasonic depth and CW velocity enables
        Put32(c, 14, S.Serial);
        Put16(c, 36, 0);                // U.Offset mm
        Put16(c, 38, 1000);             // U.Gain, 1000 = 1.0
        Put16(c, 40, 125);              // post filter bins
        Put16(c, 42, 1000);             // CW gain
        c[46] = 20;                     // SOS temperature coefficient
        Put16(c, 48, 0); c[49] = 0;     // 9600 8-N-1
        Put16(c, 50, 1000);             // conductivity gain
        Put16(c, 54, 250);              // reference temperature
        Put16(c, 66, 1100);             // low battery, cV
        Put16(c, 68, 50); Put16(c, 70, 20); Put16(c, 72, 800);
        c[90] = (byte)'0'; c[91] = 4; c[92] = 2; c[93] = 3; c[94] = 0; c[95] = 1;   // SDI-12: depth, velocity, temp, battery
        Put16(c, 110, 1000);            // P.Gain
        Put16(c, 112, 0);               // P.Offset mm
        Put16(c, 114, 1000);            // barometer gain
        c[116] = 5; c[117] = 3; c[118] = 10; c[119] = 30; c[121] = 50; Put16(c, 122, 100);
        c[0x80] = 0x80;
        Put16(c, 0x8A, 128);            // segment D size that the CRC covers
        Put16(c, 0x8C, Crc(c, 0xFFFF, 0, 128));
        Array.Copy(c, 0, c, 0x180, 126);
        var a = Crc(c, 0xFFFF, 0x180, 510);
        c[510] = (byte)(a >> 8); c[511] = (byte)a;
        return c;
    }

    // ---------------------------- time and channel values ----------------------------
    public static long LocalEpoch => (long)(DateTime.Now - new DateTime(1970, 1, 1)).TotalSeconds;
    public uint Now => (uint)(LocalEpoch + S.ClockOffset);

    public bool Logging => S.Scheme && (Get16(S.Cdt, 10) & 2) != 0;

    public uint Records
    {
        get
        {
            if (!Logging || Now < S.Tofl || S.Lint == 0) return 0;
            return (Now - S.Tofl) / S.Lint + 1;
        }
    }

    /// <summary>Physical readings at device time t: depth mm, velocity mm/s, temperature °C and so on.</summary>
    public Dictionary<string, double> Physical(uint t)
    {
        double depth = 1000 + 200 * Math.Sin(2 * Math.PI * t / 3600);
        double velocity = 500 + 150 * Math.Sin(2 * Math.PI * t / 5400 + 1);
        return new Dictionary<string, double>
        {
            ["depth"] = depth,
            ["velocity"] = velocity,
            ["flow"] = velocity / 1000 * depth / 1000 * Width * 1000,
            ["temp"] = 15 + 2 * Math.Sin(2 * Math.PI * t / 86400),
            ["batt"] = 12.5 - 0.1 * Math.Sin(2 * Math.PI * t / 7200),
            ["cond"] = 350 + 20 * Math.Sin(2 * Math.PI * t / 1800),
            ["rssi"] = 80,
            ["spread"] = 50,
            ["baro"] = 10330,
        };
    }

    double Gain(int offset) => Get16(S.Cdt, offset) / 1000.0;

    /// <summary>The 32-byte current channel block (C_CHANS), the settings' gains and offsets applied.</summary>
    public byte[] Channels()
    {
        var p = Physical(Now);
        var c = new byte[32];
        Put16(c, 0, (int)Math.Round(p["temp"] * 10));
        Put16(c, 2, (int)Math.Round(p["batt"] * 100));
        Put16(c, 4, (int)Math.Round(p["depth"] * Gain(38)) + Get16S(S.Cdt, 36));
        Put16(c, 6, (int)Math.Round(p["velocity"] * Gain(42)));
        Put16(c, 8, (int)p["rssi"]);
        Put16(c, 10, (int)p["spread"]);
        Put32(c, 12, (long)Math.Round(p["cond"] * Gain(50)));
        Put32(c, 16, (long)Math.Round(p["cond"] * Gain(50) * 1.02));
        Put16(c, 20, S.TiltX);
        Put16(c, 22, S.TiltY);
        Put16(c, 24, (int)Math.Round(p["depth"] * Gain(110)) + Get16S(S.Cdt, 112));
        Put16(c, 26, (int)Math.Round(p["baro"] * Gain(114)));
        Put16(c, 28, (int)Math.Round(p["velocity"] * 0.98));
        Put16(c, 30, 75);
        return c;
    }

    /// <summary>The velocity of each of n range bins, surface first: a power-law profile of the mean.</summary>
    public short[] Profile(int n)
    {
        var v = Physical(Now)["velocity"];
        return Enumerable.Range(0, n).Select(b => (short)Math.Round(v * 7.0 / 6 * Math.Pow(1 - (b + 0.5) / n, 1.0 / 6))).ToArray();
    }

    // ------------------ channel descriptions stored with the scheme ------------------
    List<string[]> Description(int address, int size)
    {
        var text = Encoding.ASCII.GetString(S.Memory, address, size).Split('\0')[0];
        return text.Split('\r').Where(l => l.Split(',').Length >= 8).Select(l => l.Split(',')).ToList();
    }

    /// <summary>Fills each described channel (label, offset, size, type, gain, offset...) with its value.</summary>
    void Fill(byte[] block, int at, List<string[]> channels, uint t)
    {
        var p = Physical(t);
        for (int i = 0; i < channels.Count; i++)
        {
            var ch = channels[i];
            string label = ch[0].ToLowerInvariant();
            int off = int.Parse(ch[1]), size = int.Parse(ch[2]), type = int.Parse(ch[3]);
            double gain = double.Parse(ch[4], System.Globalization.CultureInfo.InvariantCulture);
            double offset = double.Parse(ch[5], System.Globalization.CultureInfo.InvariantCulture);
            double value;
            if (label == "atime") value = t;
            else
            {
                var key = new[] { "temp", "batt", "flow", "level", "stage", "vel", "depth", "cond", "rssi" }.FirstOrDefault(label.Contains);
                value = key switch
                {
                    null => 100 * i + 10 * Math.Sin(t / 60.0 + i),
                    "vel" => p["velocity"],
                    "level" or "stage" => p["depth"],
                    _ => p[key],
                };
                value = Math.Round((value - offset) / (gain == 0 ? 1 : gain));
            }
            long raw = (long)value;
            if (at + off + size > block.Length) continue;
            for (int k = 0; k < size; k++) block[at + off + k] = (byte)(raw >> (8 * k));
        }
    }

    List<string[]> FtuChannels => Description(Scad + S.Scsz, S.Ftsz);
    List<string[]> LogChannels => Description(Scad + S.Scsz + S.Ftsz, S.Lgsz);

    /// <summary>The values of log record k, as the scheme's LOG description lays them out.</summary>
    public byte[] Record(uint k)
    {
        var r = new byte[S.Lsiz];
        Fill(r, 0, LogChannels, S.Tofl + k * S.Lint);
        return r;
    }

    // ------------------------------------ frames ------------------------------------
    /// <summary>The reply to a QSD frame (CRC checked and stripped by the caller), or null for none.</summary>
    public byte[] Answer(byte[] f)
    {
        int func = f[1];
        byte[] r;
        switch (func)
        {
            case 1: // COMTST: echo
                return f;
            case 9: // GETINF: the info block, or [chn, siz] channel reads
                return f.Length == 12 ? Info(f[0]) : Chans(f[0], f[2], f[3]);
            case 2: // GETMEM [size16, addr32]
                {
                    int size = Get16(f, 2), addr = (int)Get32(f, 4);
                    r = Reply(f, size);
                    if (addr >= Bk0a)
                    {
                        var block = new byte[256];
                        Fill(block, 0, FtuChannels, Now);
                        Array.Copy(block, Math.Min(addr - Bk0a, 256), r, 2, Math.Max(0, Math.Min(size, 256 - (addr - Bk0a))));
                    }
                    else Array.Copy(S.Memory, addr, r, 2, Math.Min(size, MemorySize - addr));
                    return r;
                }
            case 10: // ULOADLG [size16, offset32]: the log byte stream
                {
                    int size = Get16(f, 2);
                    uint offset = Get32(f, 4), total = Records * S.Lsiz;
                    r = Reply(f, size);
                    for (int i = 0; i < size; i++)
                    {
                        uint p = offset + (uint)i;
                        // Beyond the logged bytes, or already overwritten in the ring, reads as erased.
                        if (p >= total || total - p > BufK * 1024 || S.Lsiz == 0) { r[2 + i] = 0xFF; continue; }
                        r[2 + i] = Record(p / S.Lsiz)[p % S.Lsiz];
                    }
                    return r;
                }
            case 6: // LOADLG [addr16, data]
                Array.Copy(f, 4, S.Memory, Scad + Get16(f, 2), f.Length - 4);
                return Reply(f, 0);
            case 7: // PROGLG: the scheme state, the upload CRC checked
                return Program(f);
            case 21: // INITLG: restart the log at this clock
                SetClock(f);
                S.Tofl = Now;
                Save();
                Console.WriteLine("qsd: logger initialised at " + S.Tofl);
                return Reply(f, 0);
            case 26: // SETCLK: refused while the logger runs
                if (Logging) return null;
                SetClock(f);
                Save();
                return Reply(f, 0);
            case 16: // RDCDT
                r = Reply(f, 512);
                S.Cdt.CopyTo(r, 2);
                return r;
            case 17: // WRCDT: segment D must carry its CRC
                {
                    var c = f.Skip(2).Take(512).ToArray();
                    int size = Get16(c, 0x8A);
                    if (size > 128 || Crc(c, 0xFFFF, 0, size) != Get16(c, 0x8C)) return null;
                    S.Cdt = c;
                    S.Serial = S.Rev > 1 ? Get32(c, 14) : Get16(c, 2);
                    S.Opt = c[5];
                    Save();
                    Console.WriteLine("qsd: settings written");
                    return Reply(f, 0);
                }
            case 25: // LEVELADJ: x, y tilt
                r = Reply(f, 4);
                Put16(r, 2, S.TiltX);
                Put16(r, 4, S.TiltY);
                return r;
            case 12: // SLEEP
            case 13: // WAKEUP
                return Reply(f, 0);
            case 18: // CRCHECK: firmware CRC and build
                r = Reply(f, 4);
                Put16(r, 2, Crc(Encoding.ASCII.GetBytes("QSD" + S.Ver + "." + S.Build)));
                Put16(r, 4, S.Build);
                return r;
            case 4: // LOADFM [addr16, data]
                if (firmware.Count == 0) firmwareGood = false;
                firmware.Add(f.Skip(4).ToArray());
                return Reply(f, 0);
            case 5: // PROGFM: (start, count, CRC) triples; no reply
                CheckFirmware(f);
                return null;
            case 24: // PROGSEB [counter16, data]: blocks in sequence, the short one last
                {
                    int counter = Get16(f, 2);
                    if (counter == 0) sebNext = 0;
                    firmwareGood = counter == sebNext && f.Length - 4 < 512;
                    sebNext = counter == sebNext ? counter + 1 : -1;
                    if (firmwareGood) Finish("encrypted firmware, " + sebNext + " blocks");
                    r = Reply(f, 2);
                    Put16(r, 2, counter);
                    return r;
                }
            case 19: // CRCFIRM: answered only when the firmware received checks out
                if (!firmwareGood) return null;
                firmwareGood = false;
                return Reply(f, 0);
            case 14: // DSOSAMPL: the window settings
                dso = f.Skip(2).Concat(new byte[12]).Take(12).ToArray();
                measurements++;
                return Reply(f, 0);
            case 15: // DSOGET [offset16, count16]
                return Samples(f, Get16(f, 2), Get16(f, 4));
        }
        return null;
    }

    /// <summary>A reply of 2 + size bytes (CRC added later): the request's address and function, then data.</summary>
    static byte[] Reply(byte[] f, int size)
    {
        var r = new byte[2 + size];
        r[0] = f[0];
        r[1] = f[1];
        return r;
    }

    void SetClock(byte[] f) => S.ClockOffset = Get32(f, 2) - LocalEpoch;

    byte[] Info(byte address)
    {
        var r = new byte[134];
        r[0] = address;
        r[1] = 9;
        Put32(r, 12, Now);
        Put16(r, 16, measurements);
        Put16(r, 20, 9800);
        Put16(r, 22, 200);
        Put16(r, 28, 512);              // external flash, KB
        r[32] = S.Pcb;
        r[33] = 0;                      // release firmware
        Array.Copy(S.Cdt, 0, r, 34, 18);
        // The flags report the logger as on (bit 1) only while a scheme is logging.
        r[44] = (byte)(Logging ? r[44] | 2 : r[44] & ~2);
        Put32(r, 52, S.Scheme ? S.Tofl : 0);
        Put32(r, 56, Records * S.Lsiz);
        Put16(r, 60, S.Scheme ? S.Scan : 0xFFFF);
        Put16(r, 62, S.Lint);
        Put16(r, 64, S.Lsiz);
        Put16(r, 66, BufK);
        Array.Copy(S.Name, 0, r, 68, 8);
        Put32(r, 76, Scad);
        Put16(r, 80, S.Scsz);
        Put16(r, 82, S.Ftsz);
        Put16(r, 84, S.Lgsz);
        Put16(r, 100, Bk0a);
        Channels().CopyTo(r, 102);
        return r;
    }

    /// <summary>GETINF [chn, siz]: 2 the current channels, 5 ("LGR") the logger values, 7 ("BK0") the profile.</summary>
    byte[] Chans(byte address, int chn, int siz)
    {
        var r = new byte[4 + siz];
        r[0] = address;
        r[1] = 9;
        r[2] = (byte)chn;
        r[3] = (byte)siz;
        byte[] data;
        if (chn == 7)
        {
            var profile = Profile(siz / 2);
            data = new byte[siz];
            for (int b = 0; b < profile.Length; b++) Put16(data, b * 2, profile[b]);
            Console.WriteLine("qsd: profile " + string.Join(" ", profile));
        }
        else if (chn == 5)
        {
            var p = Physical(Now);
            var c = Channels();
            data = new byte[10];
            Put16(data, 0, Get16S(c, 4));
            Put16(data, 2, (int)Math.Round(p["velocity"]));
            Put16(data, 4, (int)Math.Round(p["flow"]));
            Put16(data, 6, Get16S(c, 30));
            Put16(data, 8, Get16S(c, 0));
        }
        else data = Channels();
        Array.Copy(data, 0, r, 4, Math.Min(siz, data.Length));
        return r;
    }

    byte[] Program(byte[] f)
    {
        // The CRC of the LOADLG upload, as SONIC chains it block by block from 0xFFFF.
        int total = Get16(f, 22) + Get16(f, 24) + Get16(f, 26);
        ushort crc = 0;
        for (int at = 0; at < total; at += 512)
        {
            int n = Math.Min(512, total - at);
            var block = new byte[n];
            Array.Copy(S.Memory, Scad + at, block, 0, n);
            crc = Crc(block, crc == 0 ? (ushort)0xFFFF : crc);
        }
        if (crc != Get16(f, 32)) { Console.WriteLine("qsd: scheme CRC mismatch"); return null; }
        S.Lint = Get16(f, 2);
        S.Scan = Get16(f, 4);
        S.Lsiz = Get16(f, 6);
        S.Name = f.Skip(10).Take(8).ToArray();
        S.Scsz = Get16(f, 22);
        S.Ftsz = Get16(f, 24);
        S.Lgsz = Get16(f, 26);
        S.ClockOffset = Get32(f, 28) - LocalEpoch;
        S.Scheme = true;
        S.Tofl = Now;
        Save();
        Console.WriteLine("qsd: scheme " + Encoding.ASCII.GetString(S.Name).TrimEnd('\0') + " loaded, logging every " + S.Lint + " s");
        return Reply(f, 0);
    }

    /// <summary>PROGFM: each (start, count, CRC) triple must match the LOADFM blocks received in order.</summary>
    void CheckFirmware(byte[] f)
    {
        int block = 0;
        firmwareGood = true;
        for (int t = 2; t + 6 <= f.Length; t += 6)
        {
            int count = Get16(f, t + 2);
            ushort expect = Get16(f, t + 4), crc = 0;
            if (count == 0 && expect == 0) continue;
            int got = 0;
            do
            {
                if (block >= firmware.Count) { firmwareGood = false; break; }
                var data = firmware[block++];
                crc = Crc(data, crc == 0 ? (ushort)0xFFFF : crc);
                got += data.Length;
            } while (got < count);
            if (got != count || crc != expect) firmwareGood = false;
        }
        if (firmwareGood) Finish("firmware, " + firmware.Sum(b => b.Length) + " bytes");
        else Console.WriteLine("qsd: firmware CRC mismatch");
        firmware.Clear();
    }

    void Finish(string what)
    {
        S.Build++;
        Save();
        Console.WriteLine("qsd: " + what + " received, build " + S.Build);
    }

    /// <summary>
    /// DSOGET: I/Q samples of the window DSOSAMPL set. The Doppler and PWD channels carry the
    /// tone of the velocity (the PWD channel that of its gate bin), plus noise. For flow forward
    /// the PWD channel turns clockwise, as SONIC's PWD_process counts it, and the Doppler channels
    /// counter-clockwise, at the positive frequency of SONIC's FFT I &amp; Q; a sample is one or
    /// two 16-bit words each for I and Q.
    /// </summary>
    byte[] Samples(byte[] f, int offset, int count)
    {
        double[] period = { 6.25, 15.625, 31.25, 62.5, 156.25, 312.5, 625, 1562.5 };
        int ch = dso[0], rate = Math.Min((int)dso[2], 7), again = dso[4], dgain = dso[5], hpf = dso[6], ssiz = dso[7] == 2 ? 2 : 1;
        double velocity = ch == 3 ? Profile(Math.Max(2, (int)dso[8]))[Math.Min(Math.Max(1, (int)dso[9]), Math.Max(2, (int)dso[8])) - 1]
                         : Physical(Now)["velocity"] * Gain(42);
        double fd = velocity / MmHz, amplitude = 2000.0 * (1 + again) / 6 * Math.Pow(2, dgain / 4.0), full = 8350;
        double scale = ssiz == 2 ? 4096 : 1;
        var r = Reply(f, count * 4 * ssiz);
        var noise = new Random(measurements * 7919 + offset);
        for (int i = 0; i < count; i++)
        {
            double t = (offset + i) * period[rate] * 1e-6;
            double w = 2 * Math.PI * fd * t;
            double iv, qv;
            if (ch >= 3) { iv = amplitude * Math.Cos(w); qv = (ch == 3 ? -1 : 1) * amplitude * Math.Sin(w); }
            else { iv = amplitude * Math.Sin(2 * Math.PI * 50 * t) * (ch + 1) / 3; qv = 0; }
            if (hpf == 0) iv += 150;    // DC offset that the HP filter removes
            iv = Math.Max(-full, Math.Min(full, iv + noise.Next(-60, 61))) * scale;
            qv = Math.Max(-full, Math.Min(full, qv + noise.Next(-60, 61))) * scale;
            if (ssiz == 1) { Put16(r, 2 + i * 4, (int)iv); Put16(r, 4 + i * 4, (int)qv); }
            else { Put32(r, 2 + i * 8, (long)iv); Put32(r, 6 + i * 8, (long)qv); }
        }
        if (offset == 0) Console.WriteLine("qsd: DSO channel " + ch + " tone " + Math.Round(fd) + " Hz (" + Math.Round(velocity) + " mm/s)");
        return r;
    }
}
