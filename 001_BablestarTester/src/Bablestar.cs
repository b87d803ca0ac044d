/*
 * Drives a Modbus RTU device over a serial port. Each read method builds a six-byte request frame
 * and hands it to sendPayload, which appends the CRC, writes the frame, collects whatever arrives
 * within half a second and raises NewComms for both directions. The read method then checks the
 * reply and decodes it into Register objects. ReadHSIO does a single input-register read, while
 * the two SDI reads first read three holding registers to learn a measurement time and channel
 * count, wait that long, then read the results. The port must be opened with Start before any
 * read, and Stop closes it and clears the field.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Text;
using System.Threading.Tasks;

namespace BablestarTester
{
    public class Bablestar
    {
        public String COMPort { get; private set; }

        public int BaudRate
        {
            get { return _port.BaudRate; }
            set { _port.BaudRate = value; }
        }

        public event ModbusEventHandler NewComms;

        /// <summary>
        /// Slave address written into the first byte of every request and required in the first
        /// byte of every reply; defaults to 1.
        /// </summary>
        public byte RTUAddress { get; set; } = 0x01;
        
        private SerialPort _port = new SerialPort();

        /// <summary>
        /// Sets the port to 8 data bits, no parity and one stop bit but does not open it; Start
        /// does that.
        /// </summary>
        public Bablestar(string comPort, int baudRate = 9600)
        {
            COMPort = comPort;
            _port.PortName = COMPort;
            _port.BaudRate = baudRate;
            _port.DataBits = 8;
            _port.Parity = System.IO.Ports.Parity.None;
            _port.StopBits = System.IO.Ports.StopBits.One;
        }

        /// <summary>
        /// Finalizer closes the port if it is still open when the object is collected.
        /// </summary>
        ~Bablestar()
        {
            if (_port != null && _port.IsOpen)
            {
                _port.Close();
                _port = null;
            }
        }

        public void Start()
        {
            _port.Open();
        }

        public void Stop()
        {
            if (_port != null && _port.IsOpen)
            {
                _port.Close();
                _port = null;
            }
        }

        public int SDIAddress { get; set; }

        /// <summary>
        /// Reads ten input registers (function 0x04) from offset 48, two for each of five channels.
        /// The registers are numbered from 30048 upward, and the second register of each pair also
        /// gets its decimal value as InterprettedValue.
        /// </summary>
        public List<Register> ReadHSIO()
        {
            var startOffset = 48;
            var hsioChannels = 5;

            var payloadOffset = BitConverter.GetBytes(startOffset);
            var numRegisters = (byte)(hsioChannels * 2);
            // On a little-endian host BitConverter puts the low byte at index 0, so taking index 1
            // then index 0 writes the start address high byte first, as Modbus expects; for 48
            // that is 0x00, 0x30. The last two bytes are the register count, 10.
            byte[] payload = new byte[6] { RTUAddress, 0x04, payloadOffset[1], payloadOffset[0], 0x00, numRegisters };

            var response = sendPayload(payload);

            //Basic validation for empty response, too short response, or incorrect slave address
            if(response == null || response.Length == 0) throw new NoResponseException();
            if(response.Length < 5) throw new InvalidResponseException();
            if(response[0] != RTUAddress) throw new RTUAddressMismatchException();
            // 0x84 is function 0x04 with the high bit set, which is the form of a Modbus exception
            // reply.
            if(response[1] == 0x84) throw new ModbusErrorException();
            if(response[1] != 0x04) throw new FunctionMismatchException();

            try
            {
                var length = response[2];

                if (length == 0) throw new ZeroChannelsException();
                if (length > 40) throw new InvalidResponseException();
                // Rounds the byte count up to whole four-byte groups because the loop reads four
                // bytes per pass; a count of 20 needs 23 bytes, while a count of 10 is rounded to
                // 12 and needs 15.
                if (response.Length < 3 + (length + 3) / 4 * 4) throw new InvalidResponseException();

                var registers = new List<Register>();

                // Each pass turns four bytes into two big-endian registers; at i = 4 they are
                // numbered 30050 and 30051, since i / 2 moves the address on by two per pass.
                for (int i = 0; i < length; i += 4)
                {
                    int val = response[3 + i] * 256 + response[3 + i + 1];
                    registers.Add(new Register(30000 + startOffset + (i / 2), val));

                    val = response[3 + i + 2] * 256 + response[3 + i + 3];
                    registers.Add(new Register(30001 + startOffset + (i / 2), val));
                }

                // Bytes 5 + i and 6 + i are the second register of each pass, so this labels
                // registers 30049, 30051 and so on with their decimal value.
                for (int i = 0; i < length; i += 4)
                {
                    int val = response[5 + i] * 256 + response[6 + i];
                    setValue(registers, 30001 + startOffset + i / 2, val.ToString());
                }

                return registers;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Reads SDI-12 data in integer mode. The first request reads three holding registers at 48
        /// + sdiAddr, and the reply echoes the address and gives the measurement time in seconds
        /// and the channel count. After raising SDIProgress and waiting, a second request reads 2 *
        /// channels + 1 input registers from the same address, and the channel values are decoded
        /// as signed 16-bit numbers.
        /// </summary>
        public async Task<List<Register>> ReadSDIasInt(int sdiAddr)
        {
            int addr = 48 + sdiAddr;
            byte[] addrBytes = BitConverter.GetBytes(addr);

            byte[] payload = new byte[6] { RTUAddress, 0x03, addrBytes[1], addrBytes[0], 0x00, 0x03 };
            byte[] response = sendPayload(payload);

            //Basic validation for empty response, too short response, or incorrect slave address
            if (response == null || response.Length == 0) throw new NoResponseException();
            if (response.Length < 4) throw new InvalidResponseException();
            if (response[0] != RTUAddress) throw new RTUAddressMismatchException();
            if (response[1] == 0x83) throw new ModbusErrorException();
            if (response[1] != 0x03) throw new FunctionMismatchException();
            // A byte count of 12 instead of 6 means the device answers in float mode, so the
            // caller should use ReadSDIasFloat.
            if (response[2] == 0x0c) throw new SetToFloatException();
            if (response[2] != 0x06) throw new InvalidResponseException();
            if (response.Length < 3 + response[2]) throw new InvalidResponseException();
            // Only the low byte of the first register is compared with the requested address.
            if (response[4] != addr) throw new InvalidResponseException();

            int seconds = response[5] * 256 + response[6];
            int channels = response[7] * 256 + response[8];

            if (channels == 0)
            {
                // No valid SDI12 sensors.
                throw new ZeroChannelsException();
            }
            // Tell UI that we are busy while taking measurement
            SDIProgress?.Invoke(this, new BabelstarSDIEventArgs(seconds, channels));

            // We need to wait for the reading to complete
            await Task.Delay(seconds * 1000 + 500);

            // Now request the readings
            payload = new byte[6] { RTUAddress, 0x04, addrBytes[1], addrBytes[0], 0x00, (byte)(channels * 2 + 1) };
            response = sendPayload(payload);

            if (response == null || response.Length == 0) throw new NoResponseException();
            if (response.Length < 3) throw new InvalidResponseException();

            if (response[0] != RTUAddress) throw new RTUAddressMismatchException();
            if (response[1] == 0x84) throw new ModbusErrorException();
            if (response[1] != 0x04) throw new FunctionMismatchException();
            // Expects two bytes per requested register: for 3 channels that is 7 registers and a
            // count of 14.
            if (response[2] != 4 * channels + 2) throw new InvalidResponseException();
            if (response.Length < 3 + response[2]) throw new InvalidResponseException();
            if (response[4] != addr) throw new InvalidResponseException();

            var registers = new List<Register>();

            // Every returned register is kept raw, numbered from 30001 + addr.
            for (int i = 0; i < response[2]; i += 2)
            {
                int val = response[3 + i] * 256 + response[3 + i + 1];
                registers.Add(new Register(30001 + addr + (i / 2), val));
            }

            // Channel values start at byte 7, after the address register and one more register, so
            // they are labelled from 30003 + addr.
            for (int i = 0; i < channels * 2; i += 2)
            {
                int val = response[7 + i] * 256 + response[7 + i + 1];

                // Two's-complement conversion: 65534 becomes 65534 - 65536 = -2.
                if (val > 32767)
                {
                    val = val - 65535 - 1;
                }
                setValue(registers, 30003 + addr + i / 2, val.ToString());
            }
            return registers;
        }

        /// <summary>
        /// Float-mode counterpart of ReadSDIasInt. The header fields and each channel value are
        /// big-endian 32-bit floats spanning two registers, so the first reply must carry 12 bytes
        /// and the second request asks for 4 * channels + 1 registers.
        /// </summary>
        public async Task<List<Register>> ReadSDIasFloat(int sdiAddr)
        {
            int addr = 48 + sdiAddr;
            byte[] addrBytes = BitConverter.GetBytes(addr);

            byte[] payload = new byte[6] { RTUAddress, 0x03, addrBytes[1], addrBytes[0], 0x00, 0x03 };
            byte[] response = sendPayload(payload);

            //Basic validation for empty response, too short response, or incorrect slave address
            if (response == null || response.Length == 0) throw new NoResponseException();
            if (response.Length < 4) throw new InvalidResponseException();
            if (response[0] != RTUAddress) throw new RTUAddressMismatchException();
            if (response[1] == 0x83) throw new ModbusErrorException();
            if (response[1] != 0x03) throw new FunctionMismatchException();
            // A 6-byte reply means the device is in integer mode.
            if (response[2] == 0x06) throw new SetToIntegerException();
            if (response[2] != 0x0c) throw new InvalidResponseException();
            if (response.Length < 3 + response[2]) throw new InvalidResponseException();

            var f = getFloat(response, 3);
            // The echoed address is truncated to int before it is compared.
            if ((int)f != addr) throw new InvalidResponseException();

            var seconds = getFloat(response, 7);
            var channels = getFloat(response, 11);

            if (channels == 0)
            {
                throw new ZeroChannelsException();
            }

            // Waits the reported time plus half a second; unlike ReadSDIasInt, no SDIProgress
            // event is raised.
            await Task.Delay((int)(seconds * 1000 + 500));

            // Now request number of readings
            payload = new byte[6] { RTUAddress, 0x04, addrBytes[1], addrBytes[0], 0x00, (byte)(channels * 4 + 1) };
            response = sendPayload(payload);

            if (response == null || response.Length == 0) throw new NoResponseException();
            if (response.Length < 3) throw new InvalidResponseException();

            if (response[0] != RTUAddress) throw new RTUAddressMismatchException();
            if (response[1] == 0x84) throw new ModbusErrorException();
            if (response[1] != 0x04) throw new FunctionMismatchException();
            // Rejects replies shorter than their own byte count, or whose byte count cannot hold
            // the 4-byte address float plus four bytes per channel starting at byte 7.
            if (response.Length < 3 + response[2] || 3 + response[2] < 7 + channels * 4) throw new InvalidResponseException();
            f = getFloat(response, 3);

            if ((int)f != addr) throw new InvalidResponseException();

            var registers = new List<Register>();

            for (int i = 0; i < response[2]; i += 2)
            {
                int val = response[3 + i] * 256 + response[3 + i + 1];
                registers.Add(new Register(30001 + addr + (i / 2), val));
            }

            // Each float covers two registers, so i / 2 moves the label by two addresses per
            // channel: 30003 + addr, 30005 + addr and so on.
            for (int i = 0; i < channels * 4; i += 4)
            {
                f = getFloat(response, 7 + i);
                setValue(registers, 30003 + addr + (i / 2), f.ToString());
            }
            return registers;
        }

        /// <summary>
        /// Sets InterprettedValue on the first register whose address matches, and does nothing if
        /// none matches.
        /// </summary>
        private void setValue(List<Register> registers, int register, string value)
        {
            foreach (var r in registers)
            {
                if (r.Address == register)
                {
                    r.InterprettedValue = value;
                    return;
                }
            }
        }

        /// <summary>
        /// Copies four bytes and reverses them, turning big-endian wire order into the order
        /// BitConverter.ToSingle reads on a little-endian host.
        /// </summary>
        private float getFloat(byte[] payload, int offset)
        {
            byte[] floatBytes = new byte[4];
            Array.Copy(payload, offset, floatBytes, 0, 4);
            Array.Reverse(floatBytes);
            return BitConverter.ToSingle(floatBytes, 0);
        }

        /// <summary>
        /// Frames and exchanges one request, and returns the received bytes, or null when nothing
        /// arrives.
        /// </summary>
        private byte[] sendPayload(byte[] payload)
        {
            // Add the CRC check to the end of the payload array.
            ushort crc = ModCRC16.CalcCRC16(payload, 0, payload.Length);
            // On a little-endian host GetBytes gives the CRC low byte first, which is the order
            // Modbus RTU sends it.
            var crcBytes = BitConverter.GetBytes(crc);
            var newPayload = new byte[payload.Length + 2];
            payload.CopyTo(newPayload, 0);
            crcBytes.CopyTo(newPayload, payload.Length);

            // Send the payload
            _port.Write(newPayload, 0, newPayload.Length);

            // Record/Display the sent data.
            commsData(newPayload, "SENT");

            // Collect the response for half a second.
            long deadline = DateTime.Now.Ticks + 5000000L;
            byte[] resp = new byte[256];
            int bytesReceived = 0;

            // 5,000,000 ticks of 100 ns is the half second. The loop polls every 10 ms and always
            // runs for the full period, since it does not detect the end of a frame.
            while (DateTime.Now.Ticks < deadline)
            {
                int available = _port.BytesToRead;
                if (available > 0)
                {
                    int toRead = Math.Min(available, resp.Length - bytesReceived);
                    if (toRead > 0)
                    {
                        bytesReceived += _port.Read(resp, bytesReceived, toRead);
                    }
                    else
                    {
                        // Once the 256-byte buffer is full, further input is thrown away.
                        _port.DiscardInBuffer();
                    }
                }
                System.Threading.Thread.Sleep(10);
            }

            if (bytesReceived == 0)
            {
                resp = null;
            }
            else
            {
                Array.Resize(ref resp, bytesReceived);
                // Record/Display the received data.
                commsData(resp, "RECV");
            }
            return resp;
        }

        /// <summary>
        /// Raises NewComms with a timestamp and a direction tag, and skips null or empty data.
        /// </summary>
        private void commsData(byte[] data, string dirn)
        {
            if (data == null || data.Length == 0)
            {
                return;
            }

            NewComms?.Invoke(this, new ModbusEventArgs(data, dirn, DateTime.Now));
        }

        /// <summary>
        /// Renders each byte as two lowercase hex digits followed by a space, so {0x01, 0xAB} gives
        /// "01 ab " with a trailing space.
        /// </summary>
        public static string FormatByteArray(byte[] ba)
        {
            StringBuilder hex = new StringBuilder(ba.Length * 2);
            foreach (byte b in ba)
            {
                hex.AppendFormat("{0:x2}", b);
                hex.Append(" ");
            }
            return hex.ToString();
        }

        /// <summary>
        /// Raised by ReadSDIasInt before it waits, carrying the wait in seconds and the channel
        /// count.
        /// </summary>
        public delegate void BabelstarSDIEventHandler(System.Object sender, BabelstarSDIEventArgs args);
        public event BabelstarSDIEventHandler SDIProgress;

        public class BabelstarSDIEventArgs : EventArgs
        {
            public BabelstarSDIEventArgs(int readTime, int channels)
            {
                ReadTime = readTime;
                Channels = channels;
            }

            public int ReadTime { get; set; }
            public int Channels { get; set; }
        }
    }
}
