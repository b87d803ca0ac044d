/*
 * Supporting types for the Bablestar Modbus client. Register pairs a register address with its raw
 * 16-bit value and an optional decoded text, and ModbusEventArgs carries one raw frame for the
 * NewComms event. ModCRC16 computes the checksum appended to each request, and the exception
 * classes name each way a reply can be rejected.
 */
using System;

namespace BablestarTester
{
    /// <summary>
    /// InterprettedValue stays empty until a read method fills it.
    /// </summary>
    public class Register
    {
        public int Address { get; set; }
        public int Value { get; set; }
        public string InterprettedValue { get; set; } = String.Empty;

        public Register(int addr, int val)
        {
            Address = addr;
            Value = val;
        }
    }

    public class ModbusEventArgs : EventArgs
    {
        /// <summary>
        /// Holds the frame array passed to the event; sent frames include their two CRC bytes, and
        /// Tag is "SENT" or "RECV" when raised by Bablestar.
        /// </summary>
        public byte[] Data { get; private set; }
        public String Tag { get; set; }
        public DateTime Timestamp { get; set; }

        public ModbusEventArgs(byte[] newData, String tag, DateTime timestamp)
        {
            Data = newData;
            Tag = tag;
            Timestamp = timestamp;
        }
    }

    /// <summary>
    /// The type of Bablestar.NewComms: raised with every frame sent or received.
    /// </summary>
    public delegate void ModbusEventHandler(object sender, ModbusEventArgs args);

    /// <summary>
    /// The Modbus RTU CRC-16 (polynomial 0xA001 reflected, seed 0xFFFF), sent low byte first.
    /// </summary>
    public static class ModCRC16
    {
        /// <summary>
        /// For each byte, XORs it into the low byte of crc, then eight times shifts right, XORing
        /// in 0xA001 whenever the bit shifted out was 1. The range from offset to offset + length
        /// must lie within data, or indexing throws.
        /// </summary>
        public static ushort CalcCRC16(byte[] data, int offset, int length)
        {
            ushort crc = 0xFFFF;
            for (int i = offset; i < offset + length; i++)
            {
                crc ^= data[i];
                for (int bit = 0; bit < 8; bit++)
                {
                    crc = (crc & 1) != 0 ? (ushort)((crc >> 1) ^ 0xA001) : (ushort)(crc >> 1);
                }
            }
            return crc;
        }
    }

    /// <summary>
    /// Each exception carries no message or data, so callers tell failures apart by type alone.
    /// </summary>
    public class NoResponseException : System.Exception
    {
        public NoResponseException() : base()
        {

        }
    }

    public class ErrorResponseException : System.Exception
    {
        public ErrorResponseException() : base()
        {

        }
    }

    public class RTUAddressMismatchException : System.Exception
    {
        public RTUAddressMismatchException() : base()
        {

        }
    }

    public class FunctionMismatchException : System.Exception
    {
        public FunctionMismatchException() : base()
        {

        }
    }

    public class ModbusErrorException : System.Exception
    {
        public ModbusErrorException() : base()
        {

        }
    }

    public class InvalidResponseException : System.Exception
    {
        public InvalidResponseException() : base()
        {

        }
    }

    public class ZeroChannelsException : System.Exception
    {
        public ZeroChannelsException() : base()
        {

        }
    }

    public class SetToFloatException : System.Exception
    {
        public SetToFloatException() : base()
        {

        }
    }

    public class SetToIntegerException : System.Exception
    {
        public SetToIntegerException() : base()
        {

        }
    }
}
