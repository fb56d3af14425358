/*
 * Runs the built program on a pseudo-terminal against a socat pty pair and checks its printed
 * output. Each test gets its own temporary folder where socat links the two ends as COM7 and
 * device; Dispose kills any started processes and deletes that folder. RunProgram captures output
 * until the key prompt, confirms the program is waiting, presses a key and returns everything
 * printed. One test answers as unit 31 and expects zero codes and matching read-back values; the
 * other answers nothing.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Xunit;

// Runs the built ReadWriteData.exe in a folder where COM7 is one end of a socat pty pair, with the
// library replacement beside it and, where a test asks, the device stand-in on the other end.
public class ReadWriteDataTests : IDisposable
{
    static readonly string Bin = AppDomain.CurrentDomain.BaseDirectory;
    readonly string folder = Path.Combine(Path.GetTempPath(), "rwd-" + Guid.NewGuid().ToString("N"));
    readonly Process cable;
    Process device;

    public ReadWriteDataTests()
    {
        Directory.CreateDirectory(folder);
        // raw with echo off passes bytes through unchanged and sends nothing back to the writer.
        cable = Start("socat", "pty,raw,echo=0,link=COM7 pty,raw,echo=0,link=device");
        Wait(() => File.Exists(Path.Combine(folder, "device")) && File.Exists(Path.Combine(folder, "COM7")));
    }

    public void Dispose()
    {
        // device stays null in tests that never start one.
        foreach (var p in new[] { device, cable })
            if (p != null && !p.HasExited) { p.Kill(); p.WaitForExit(); }
        Directory.Delete(folder, true);
    }

    Process Start(string file, string args)
    {
        var info = new ProcessStartInfo(file, args) { WorkingDirectory = folder, UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true };
        return Process.Start(info);
    }

    static void Wait(Func<bool> condition)
    {
        // Polls up to 100 times, 50 ms apart (about 5 seconds); the final assert fails the test on
        // timeout.
        for (int i = 0; i < 100 && !condition(); i++) Thread.Sleep(50);
        Assert.True(condition());
    }

    // Runs the program on a terminal (script gives it one) until it asks for a key, checks that it
    // waits for one, then presses it.
    string RunProgram()
    {
        var program = Start("script", "-qfec \"TERM=xterm mono '" + Path.Combine(Bin, "ReadWriteData.exe") + "'\" /dev/null");
        var output = new StringBuilder();
        // Reads single characters because the prompt ends without a newline; the lock guards the
        // buffer shared with the test thread.
        var reader = new Thread(() => { int c; while ((c = program.StandardOutput.Read()) != -1) lock (output) output.Append((char)c); });
        reader.IsBackground = true;
        reader.Start();
        Func<string> text = () => { lock (output) return output.ToString(); };
        Wait(() => text().Contains("Press any key to end program: "));
        // The pause followed by the HasExited check shows the program is blocking on the key
        // rather than ending.
        Thread.Sleep(200);
        Assert.False(program.HasExited);
        program.StandardInput.Write("k");
        program.StandardInput.Flush();
        Assert.True(program.WaitForExit(5000));
        // Joining after exit ensures the last output is in the buffer before returning.
        reader.Join();
        return text();
    }

    [Fact]
    public void ReadsBackWhatItWritesToTheDevice()
    {
        device = Start(Path.Combine(Bin, "slxdevice"), "device 31");
        // Waiting for this line keeps the program from opening COM7 before the device side is
        // listening.
        Assert.StartsWith("unit 31", device.StandardOutput.ReadLine());

        string output = RunProgram();

        foreach (var call in new[] { "slxOpenRtuPort", "slxOpenDev", "slxCloseDev", "slxClosePort" })
            Assert.Contains(call + "() returned a 0", output);
        foreach (var kind in new[] { "AnalogCounts", "DigitalData" })
        {
            var wrote = Regex.Match(output, "slx200Write" + kind + @"\(\) returned a 0, wrote (.+)");
            var read = Regex.Match(output, "slx200Read" + kind + @"\(\) returned a 0, read (.+)");
            Assert.True(wrote.Success && read.Success, output);
            // A comma proves both channel values were printed.
            Assert.Contains(",", wrote.Groups[1].Value);
            Assert.Equal(wrote.Groups[1].Value, read.Groups[1].Value);
        }
    }

    [Fact]
    public void PrintsTheCodeAndEndsWhenNoDeviceAnswers()
    {
        string output = RunProgram();

        Assert.Contains("slxOpenRtuPort() returned a 0", output);
        Assert.Matches(@"slxOpenDev\(\) returned a [1-9]", output);
        // Without an open device, none of the data calls may run.
        Assert.DoesNotContain("slx200", output);
    }
}
