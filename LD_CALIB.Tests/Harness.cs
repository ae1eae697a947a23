/*
 * Test fixtures for the LD_CALIB steps and its projector protocol. Harness makes a fresh temporary
 * folder and copies the built tool into Bin, with an ini that points it at a local projector
 * script over TCP and a serial name. It starts that script when asked, runs the tool one step at a
 * time, and reads back End.csv, EEPROM.bin and the script's state file. FakePeer is a one-shot TCP
 * listener for the tests that call the comm module directly. The tests share fixed ports and
 * module globals, so parallel runs are turned off for the assembly.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace LD_CALIB.Tests
{
    /// <summary>LD_CALIB.exe in a folder of its own (Bin, with Result beside it) and the projector stand-in.</summary>
    public sealed class Harness : IDisposable
    {
        public const int TcpPort = 43802;
        public const string Serial = "/dev/ttyUSB1";
        /// <summary>
        /// A new GUID for each harness keeps each test's folder apart, and Dispose deletes that
        /// folder with everything in it.
        /// </summary>
        public readonly string Root = Path.Combine(Path.GetTempPath(), "ldcalib-" + Guid.NewGuid().ToString("N"));
        public string Bin => Path.Combine(Root, "Bin");
        public string EndCsv => Path.Combine(Root, "Result", "End.csv");
        public string EepromFile => Path.Combine(Bin, "EEPROM.bin");
        private Process projector;
        private string StateFile => Path.Combine(Root, "projector.state");

        public Harness()
        {
            string from = Path.Combine(Path.GetDirectoryName(typeof(Harness).Assembly.Location), "LD_CALIB");
            Directory.CreateDirectory(Bin);
            foreach (string f in Directory.GetFiles(from))
            {
                File.Copy(f, Path.Combine(Bin, Path.GetFileName(f)));
            }
            // END_CSV is written relative to Bin: ..\Result from Bin leads to the Result folder
            // under Root, which is where EndCsv and Run look for it.
            File.WriteAllText(Path.Combine(Bin, "LD_CALIB.ini"),
                "[COMM]\r\nPJ=" + Serial + "\r\nBAUDRATE=38400\r\nLAN=127.0.0.1\r\n[LAN]\r\nPORT=" + TcpPort + "\r\n[FILE]\r\nEND_CSV=..\\Result\\End.csv\r\n");
        }

        public void StartProjector(string model = "PH1202HL")
        {
            string repo = Path.GetDirectoryName(typeof(Harness).Assembly.Location);
            // Climbs from the test output folder towards the drive root until it finds a folder
            // holding stubs, and takes the projector script from there.
            while (!Directory.Exists(Path.Combine(repo, "stubs")))
            {
                repo = Path.GetDirectoryName(repo);
            }
            var psi = new ProcessStartInfo("python3", string.Format("\"{0}\" --model {1} --tcp-port {2} --serial {3} --state \"{4}\"",
                Path.Combine(repo, "stubs", "projector", "projector.py"), model, TcpPort, Serial, StateFile))
            { UseShellExecute = false, RedirectStandardOutput = true };
            projector = Process.Start(psi);
            // Waits for the script's first line of output, so the tool is not run before the
            // script has written that line.
            projector.StandardOutput.ReadLine();
        }

        public string State(string key) =>
            File.ReadAllLines(StateFile).First(l => l.StartsWith(key + "=")).Substring(key.Length + 1);

        public byte[] Eeprom()
        {
            string h = State("eeprom");
            // The eeprom state is hex, two digits to a byte, so "0A1B" gives {0x0A, 0x1B}.
            return Enumerable.Range(0, h.Length / 2).Select(i => Convert.ToByte(h.Substring(i * 2, 2), 16)).ToArray();
        }

        /// <summary>Runs LD_CALIB.exe as the tool does and returns End.csv's lines.</summary>
        public string[] Run(string options)
        {
            // An End.csv left by an earlier step is removed, so a run that writes none fails on
            // the read instead of passing on old lines.
            if (File.Exists(EndCsv)) File.Delete(EndCsv);
            using (var p = Process.Start(new ProcessStartInfo(Path.Combine(Bin, "LD_CALIB.exe"), options) { UseShellExecute = false, WorkingDirectory = Root }))
            {
                Assert.True(p.WaitForExit(60000), "LD_CALIB did not end");
            }
            return File.ReadAllText(EndCsv).Trim('\uFEFF').Split(new[] { "\r\n" }, StringSplitOptions.None);
        }

        public string Ini(string key) =>
            File.ReadAllLines(Path.Combine(Bin, "LD_CALIB.ini")).First(l => l.StartsWith(key + "=")).Substring(key.Length + 1);

        /// <summary>
        /// Reads the first 128 bytes as 64 little-endian words, so bytes 0x66, 0x03 give 870.
        /// </summary>
        public static int[] Words(byte[] image) => Enumerable.Range(0, 64).Select(i => image[2 * i] | image[2 * i + 1] << 8).ToArray();

        /// <summary>LDY or LDB as the steps must make them from their top value.</summary>
        public static int[] Table(int top) => Enumerable.Range(0, 32).Select(i => (int)Math.Round(top * (32 - i) / 32.0, MidpointRounding.AwayFromZero)).ToArray();

        public void Dispose()
        {
            // Only a script started by StartProjector is stopped, and the wait lets it end before
            // its folder, which holds the state file, is deleted.
            if (projector != null && !projector.HasExited)
            {
                projector.Kill();
                projector.WaitForExit();
            }
            Directory.Delete(Root, true);
        }
    }

    /// <summary>A peer on TCP that takes one frame of a known size and answers with fixed bytes, or not at all.</summary>
    public sealed class FakePeer : IDisposable
    {
        /// <summary>
        /// Port 0 lets the system pick a free loopback port, which Port reads back after Start.
        /// </summary>
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly Thread thread;
        public byte[] Received;
        public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

        public FakePeer(int frameSize, byte[] reply)
        {
            listener.Start();
            thread = new Thread(() =>
            {
                using (var c = listener.AcceptTcpClient())
                {
                    var buf = new byte[frameSize];
                    int n = 0;
                    while (n < frameSize) n += c.GetStream().Read(buf, n, frameSize - n);
                    Received = buf;
                    if (reply != null) c.GetStream().Write(reply, 0, reply.Length);
                    // Holds the connection open after the reply, or in place of one when reply is
                    // null, so the sender meets silence rather than a closed socket.
                    Thread.Sleep(12000);
                }
            }) { IsBackground = true };
            thread.Start();
        }

        /// <summary>
        /// Stops the listener only; the thread is a background thread and does not keep the test
        /// process alive.
        /// </summary>
        public void Dispose() => listener.Stop();
    }
}
