using System;

namespace BablestarTester
{
    /// <summary>
    /// Address is the 30000-based register number. Value is the raw 16-bit word, and
    /// InterprettedValue holds the decoded reading or empty text.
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

    /// <summary>
    /// Tag carries the direction, either "SENT" or "RECV". Data is the whole frame, including the
    /// CRC on sent frames.
    /// </summary>
    public class ModbusEventArgs : EventArgs
    {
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
    /// Thrown when nothing arrives within the 0.5 s receive window.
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

    /// <summary>
    /// Thrown when the slave replies with a Modbus exception function code.
    /// </summary>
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

    /// <summary>
    /// Thrown by the integer reader when the device answers in float format, and
    /// SetToIntegerException is thrown in the reverse case.
    /// </summary>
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
