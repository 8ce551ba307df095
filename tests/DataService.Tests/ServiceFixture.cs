/*
 * Runs ZipDataService.exe under mono as a child process for the lifetime of a test class. It
 * chooses the port, waits for the service to report that it is ready, and publishes the address
 * before any test runs. Dispose stops the process.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace ZenvaNix.DataService.Tests
{
    /// <summary>
    /// Starts the ZipData service stand-in on a free port of 127.0.0.1 and points the client at it
    /// through the ZIPDATA_SERVICE_URL setting.
    /// </summary>
    public sealed class ServiceFixture : IDisposable
    {
        private readonly Process service;

        public ServiceFixture()
        {
            // Port 0 lets the OS pick a free loopback port. The listener is stopped right away so
            // the service can bind that port itself.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            var exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZipDataService.exe");
            service = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1}", exe, port)) { UseShellExecute = false, RedirectStandardOutput = true });
            // Blocks until the service writes its first output line, which is taken as the ready
            // signal. Without this wait, tests could connect before the service listens.
            service.StandardOutput.ReadLine();
            Environment.SetEnvironmentVariable("ZIPDATA_SERVICE_URL", string.Format("http://127.0.0.1:{0}/JALRAREN.Services.ZipData", port));
        }

        public void Dispose()
        {
            // The service keeps running until it is killed, so Kill is required to end the child
            // process.
            service.Kill();
            service.Dispose();
        }
    }
}
