// Reads the HSIO channels and one SDI-12 sensor through a Bablestar bridge:
//   dotnet run --project 001_BablestarTester/example -- PORT [SDI_ADDRESS=0] [--float]
using System;
using System.Collections.Generic;
using BablestarTester;

var bridge = new Bablestar(args[0]);
bridge.NewComms += (sender, e) => Console.WriteLine(e.Tag + " " + Bablestar.FormatByteArray(e.Data));
bridge.SDIProgress += (sender, e) => Console.WriteLine("Waiting " + e.ReadTime + " s for " + e.Channels + " channels");
bridge.Start();

Print("HSIO", bridge.ReadHSIO());
var sdi = args.Length > 1 && args[1] != "--float" ? int.Parse(args[1]) : 0;
var useFloat = Array.IndexOf(args, "--float") >= 0;
Print("SDI-12 " + sdi, useFloat ? await bridge.ReadSDIasFloat(sdi) : await bridge.ReadSDIasInt(sdi));
bridge.Stop();

static void Print(string title, List<Register> registers)
{
    Console.WriteLine(title + ":");
    foreach (var r in registers)
        Console.WriteLine("  " + r.Address + "  " + r.Value + "  " + r.InterprettedValue);
}
