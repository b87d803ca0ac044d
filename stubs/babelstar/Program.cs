// Stand-in for the SDI-12/HSIO bridge that Bablestar talks to: a Modbus RTU slave on the far end
// of a serial line (a socat pty pair here). It is not the device's firmware, only the register
// map that Bablestar's readers parse, answered from the stand-in's own state.
//
//   dotnet babelstar.dll PORT [SLAVE_ADDRESS=1] [int|float]
//
// Function 04 at 48..57: five HSIO pulse counters, two registers each (high word, low word),
// counting on from every read. Function 03 at 48 + a starts an SDI-12 measurement at address a
// and answers (48 + a, wait seconds, channels), each a 16-bit register, or each a big-endian float
// in float format. The next 04 read at 48 + a answers the results: in integer format the register
// 48 + a, the channel count, then one signed register a channel (tenths); in float format
// 48 + a as a float, then one float a channel. Sensors: address 0 has 3 channels, address 1 has
// 2, address 2 has 1 that never delivers its data (exception 04); any other address has none.
// A register outside these answers exception 02. Frames with a bad CRC or for another slave
// address get no answer.
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Threading;

class Babelstar
{
    static readonly int[] SensorChannels = { 3, 2, 1 };
    static readonly int[] SensorWait = { 1, 1, 0 };
    static readonly uint[] counters = new uint[5];
    static readonly Dictionary<int, double[]> results = new Dictionary<int, double[]>();
    static int measurements;
    static byte slave = 1;
    static bool asFloat;

    static void Main(string[] args)
    {
        if (args.Length > 1) slave = byte.Parse(args[1]);
        asFloat = args.Length > 2 && args[2] == "float";
        var port = new SerialPort(args[0], 9600, Parity.None, 8, StopBits.One) { ReadTimeout = 30 };
        port.Open();
        Console.WriteLine("babelstar: slave " + slave + " on " + args[0] + (asFloat ? " (float)" : " (integer)"));
        var frame = new List<byte>();
        var buffer = new byte[256];
        while (true)
        {
            int n;
            try { n = port.Read(buffer, 0, buffer.Length); }
            catch (TimeoutException) { n = 0; }
            for (int i = 0; i < n; i++) frame.Add(buffer[i]);
            // A silent gap ends the frame.
            if (n > 0 || frame.Count == 0) continue;
            var reply = Answer(frame.ToArray());
            frame.Clear();
            if (reply != null) port.Write(reply, 0, reply.Length);
        }
    }

    static ushort Crc(byte[] data, int length)
    {
        ushort crc = 0xFFFF;
        for (int i = 0; i < length; i++)
        {
            crc ^= data[i];
            for (int bit = 0; bit < 8; bit++) crc = (crc & 1) != 0 ? (ushort)((crc >> 1) ^ 0xA001) : (ushort)(crc >> 1);
        }
        return crc;
    }

    static byte[] Answer(byte[] f)
    {
        if (f.Length != 8 || Crc(f, 6) != (f[6] | f[7] << 8) || f[0] != slave) return null;
        int func = f[1], start = f[2] << 8 | f[3], count = f[4] << 8 | f[5];
        var data = new List<byte>();
        if (func == 3 && start >= 48 && start <= 57 && count == 3)
        {
            int sdi = start - 48;
            int channels = sdi < SensorChannels.Length ? SensorChannels[sdi] : 0;
            int wait = channels > 0 ? SensorWait[sdi] : 0;
            if (channels > 0) results[sdi] = Measure(sdi, channels);
            else results.Remove(sdi);
            foreach (var v in new[] { start, wait, channels })
                if (asFloat) AddFloat(data, v); else AddWord(data, v);
        }
        else if (func == 4 && results.TryGetValue(start - 48, out var values))
        {
            results.Remove(start - 48);
            if (start - 48 == 2) return Exception(func, 4);
            if (asFloat)
            {
                AddFloat(data, start);
                foreach (var v in values) AddFloat(data, (float)v);
            }
            else
            {
                AddWord(data, start);
                AddWord(data, values.Length);
                foreach (var v in values) AddWord(data, (int)Math.Round(v * 10));
            }
            while (data.Count < count * 2) data.Add(0);
            if (data.Count > count * 2) data.RemoveRange(count * 2, data.Count - count * 2);
        }
        else if (func == 4 && start >= 48 && start + count <= 58 && count % 2 == 0 && start % 2 == 0)
        {
            for (int c = (start - 48) / 2; c < (start - 48 + count) / 2; c++)
            {
                counters[c] += (uint)(c + 1) * 7;
                AddWord(data, (int)(counters[c] >> 16));
                AddWord(data, (int)(counters[c] & 0xFFFF));
            }
        }
        else
        {
            return func == 3 || func == 4 ? Exception(func, 2) : null;
        }
        var reply = new List<byte> { slave, (byte)func, (byte)data.Count };
        reply.AddRange(data);
        return WithCrc(reply);
    }

    /// <summary>Channel readings that move with every measurement: a level, a temperature, a flow.</summary>
    static double[] Measure(int sdi, int channels)
    {
        measurements++;
        var values = new double[channels];
        for (int c = 0; c < channels; c++)
            values[c] = Math.Round((c == 1 ? -20 : 100 * (c + 1)) + 10 * Math.Sin(measurements + sdi + c), 1);
        Console.WriteLine("babelstar: measurement " + measurements + " at SDI-12 address " + sdi + ": " + string.Join(" ", values));
        return values;
    }

    static byte[] Exception(int func, byte code) => WithCrc(new List<byte> { slave, (byte)(func | 0x80), code });

    static byte[] WithCrc(List<byte> reply)
    {
        var crc = Crc(reply.ToArray(), reply.Count);
        reply.Add((byte)(crc & 0xFF));
        reply.Add((byte)(crc >> 8));
        return reply.ToArray();
    }

    static void AddWord(List<byte> data, int v)
    {
        data.Add((byte)(v >> 8));
        data.Add((byte)v);
    }

    static void AddFloat(List<byte> data, float v)
    {
        var bytes = BitConverter.GetBytes(v);
        Array.Reverse(bytes);
        data.AddRange(bytes);
    }
}
