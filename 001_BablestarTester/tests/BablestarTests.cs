using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BablestarTester;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BablestarTester.Tests
{
    /// <summary>A socat pty pair with the bridge stand-in (stubs/babelstar) on its far end.</summary>
    public abstract class Bridge : IDisposable
    {
        /// <summary>
        /// Both processes run for the fixture's whole life and are only killed in Dispose.
        /// </summary>
        readonly Process socat, standIn;
        /// <summary>
        /// Lines are added on the process's output-event thread, so every read and write takes this
        /// lock.
        /// </summary>
        readonly List<string> said = new List<string>();
        public readonly string Port;

        protected Bridge(string format)
        {
            var name = Path.Combine(Path.GetTempPath(), "babelstar-" + Guid.NewGuid().ToString("N").Substring(0, 8));
            Port = name + "-bridge";
            socat = Process.Start("socat", $"pty,raw,echo=0,link={Port} pty,raw,echo=0,link={name}-device");
            while (!File.Exists(name + "-device")) Thread.Sleep(50);
            var start = new ProcessStartInfo("dotnet", $"babelstar.dll {name}-device 1 {format}") { RedirectStandardOutput = true };
            standIn = Process.Start(start);
            // Data is null when the stream closes, and that is not logged.
            standIn.OutputDataReceived += (s, e) => { if (e.Data != null) lock (said) said.Add(e.Data); };
            standIn.BeginOutputReadLine();
            while (!Said().Any()) Thread.Sleep(50);
            // The stand-in's first answer can outlast Bablestar's half-second window on a busy
            // machine, so one exchange is made before a test is timed.
            for (int tries = 0; ; tries++)
            {
                // The exception filter stops catching once tries reaches 10, so the eleventh
                // NoResponseException escapes the constructor; finally stops every Bablestar
                // opened here.
                var b = Open();
                try { b.ReadHSIO(); break; }
                catch (NoResponseException) when (tries < 10) { }
                finally { b.Stop(); }
            }
        }

        public string[] Said()
        {
            // Returns a copy, so callers can enumerate without holding the lock while new lines
            // arrive.
            lock (said) return said.ToArray();
        }

        /// <summary>The values the stand-in logged for its latest measurement.</summary>
        public double[] LastMeasurement() => Said().Last(l => l.Contains("measurement")).Split(": ").Last()
            .Split(' ').Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();

        /// <summary>
        /// Every call gives a new, started Bablestar, and the caller must Stop it.
        /// </summary>
        public Bablestar Open(byte rtuAddress = 1)
        {
            var b = new Bablestar(Port) { RTUAddress = rtuAddress };
            b.Start();
            return b;
        }

        public void Dispose()
        {
            standIn.Kill();
            socat.Kill();
        }
    }

    /// <summary>
    /// xUnit makes one instance per test class through IClassFixture and disposes it after the
    /// class's last test.
    /// </summary>
    public class IntBridge : Bridge { public IntBridge() : base("int") { } }
    public class FloatBridge : Bridge { public FloatBridge() : base("float") { } }

    public class IntegerFormatTests : IClassFixture<IntBridge>
    {
        readonly IntBridge bridge;
        public IntegerFormatTests(IntBridge bridge) { this.bridge = bridge; }

        [Fact]
        public void ReadHSIO_FiveChannelsOfTwoRegisters_CountersFromTheDevice()
        {
            var b = bridge.Open();
            var first = b.ReadHSIO();
            var second = b.ReadHSIO();
            b.Stop();

            // Ten addresses, 30048 to 30057, are five channels of two registers; only the
            // odd-indexed register of each pair carries an interpreted count.
            Assert.Equal(Enumerable.Range(30048, 10), first.Select(r => r.Address));
            Assert.All(first.Where((r, i) => i % 2 == 0), r => Assert.Equal("", r.InterprettedValue));
            var counts = first.Where((r, i) => i % 2 == 1).Select(r => int.Parse(r.InterprettedValue)).ToArray();
            var later = second.Where((r, i) => i % 2 == 1).Select(r => int.Parse(r.InterprettedValue)).ToArray();
            // Between the two reads, channel c's counter must rise by 7 × (c + 1): channel 0 by 7
            // and channel 4 by 35.
            Assert.All(Enumerable.Range(0, 5), c => Assert.Equal(counts[c] + 7 * (c + 1), later[c]));
        }

        [Fact]
        public async Task ReadSDIasInt_ReportsTheWaitThenTheMeasuredValues()
        {
            var b = bridge.Open();
            var progress = new List<(int, int)>();
            b.SDIProgress += (s, e) => progress.Add((e.ReadTime, e.Channels));

            var registers = await b.ReadSDIasInt(0);
            b.Stop();

            // Exactly one progress event is expected, announcing a 1 s wait for 3 channels.
            Assert.Equal(new[] { (1, 3) }, progress);
            Assert.Equal(7, registers.Count);
            // Integer mode gives each value × 10, rounded: a logged -2.34 becomes "-23", read from
            // 30051 onward; the sign check makes sure a negative value is decoded.
            var expected = bridge.LastMeasurement().Select(v => ((int)Math.Round(v * 10)).ToString()).ToArray();
            Assert.Equal(expected.Select((v, k) => (30051 + k, v)), registers.Where(r => r.InterprettedValue != "").Select(r => (r.Address, r.InterprettedValue)));
            Assert.StartsWith("-", expected[1]);
        }

        [Fact]
        public void NewComms_SentAndReceivedFramesCarryAValidCrc()
        {
            var b = bridge.Open();
            var frames = new List<ModbusEventArgs>();
            b.NewComms += (s, e) => frames.Add(e);

            b.ReadHSIO();
            b.Stop();

            Assert.Equal(new[] { "SENT", "RECV" }, frames.Select(f => f.Tag));
            // Slave 01, function 04, start 0x0030 (shown as 30048), count 0x000a (10), then the
            // CRC; the answer is 1 + 1 + 1 + 20 + 2 = 25 bytes.
            Assert.Equal("01 04 00 30 00 0a 70 02 ", Bablestar.FormatByteArray(frames[0].Data));
            Assert.Equal(25, frames[1].Data.Length);
            // The CRC of all bytes but the last two must equal those two bytes read little-endian.
            Assert.All(frames, f => Assert.Equal(ModCRC16.CalcCRC16(f.Data, 0, f.Data.Length - 2), BitConverter.ToUInt16(f.Data, f.Data.Length - 2)));
        }

        [Fact]
        public async Task Errors_NoResponse_ModbusError_SetToFloat_ZeroChannels()
        {
            var silent = bridge.Open(rtuAddress: 2);
            Assert.Throws<NoResponseException>(() => silent.ReadHSIO());
            silent.Stop();

            var b = bridge.Open();
            // A register the bridge lacks, and a sensor that never delivers its data (second read).
            await Assert.ThrowsAsync<ModbusErrorException>(() => b.ReadSDIasInt(20));
            await Assert.ThrowsAsync<ModbusErrorException>(() => b.ReadSDIasInt(2));
            // A float read from the integer-format bridge fails with SetToIntegerException.
            await Assert.ThrowsAsync<SetToIntegerException>(() => b.ReadSDIasFloat(0));
            // Sensor 5 reports no channels.
            await Assert.ThrowsAsync<ZeroChannelsException>(() => b.ReadSDIasInt(5));
            b.Stop();
        }
    }

    public class FloatFormatTests : IClassFixture<FloatBridge>
    {
        readonly FloatBridge bridge;
        public FloatFormatTests(FloatBridge bridge) { this.bridge = bridge; }

        [Fact]
        public async Task ReadSDIasFloat_GivesTheMeasuredValues()
        {
            var b = bridge.Open();
            var registers = await b.ReadSDIasFloat(1);
            b.Stop();

            // Float mode should give the logged values exactly as float strings in the current
            // culture.
            var expected = bridge.LastMeasurement().Select(v => ((float)v).ToString()).ToArray();
            Assert.Equal(expected, registers.Where(r => r.InterprettedValue != "").Select(r => r.InterprettedValue));
        }

        [Fact]
        public async Task Errors_ModbusError_SetToInteger_ZeroChannels()
        {
            var b = bridge.Open();
            await Assert.ThrowsAsync<ModbusErrorException>(() => b.ReadSDIasFloat(2));
            // The mirror case: an integer read from a float bridge gives SetToFloatException.
            await Assert.ThrowsAsync<SetToFloatException>(() => b.ReadSDIasInt(0));
            await Assert.ThrowsAsync<ZeroChannelsException>(() => b.ReadSDIasFloat(5));
            b.Stop();
        }
    }
}
