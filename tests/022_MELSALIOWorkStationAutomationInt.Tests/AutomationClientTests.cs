/*
 * Runs the automation client against the stubs/WorkStation/bin folder, against registry entries
 * the tests create, and against a local server that reports a version. Each result's status,
 * message and Logger events are checked. Every Open here fails: the server refuses the licence,
 * the version is rejected, or no install is found. These tests fix those paths and their exact
 * messages, and show that QueryInterface and Close need a successful Open first.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using BuildingServerVersion;
using MELSALIO.WorkStation.Automation.Interface;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;
using Microsoft.Win32;
using Xunit;

namespace AutomationClientTests
{
    public class AutomationClientTests
    {
        /// <summary>
        /// Only the server in the install folder gives this text, so seeing it shows that Open got
        /// as far as that server.
        /// </summary>
        private const string Refusal = "The automation licence was refused";

        /// <summary>The stand-in WorkStation install folder (stubs/WorkStation/bin).</summary>
        private static readonly string InstallFolder =
            Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "WorkStation", "bin"));

        /// <summary>
        /// Each NewClient client adds its events here. xUnit makes a new instance for every test,
        /// so the list starts empty in each one.
        /// </summary>
        private readonly List<LogEventArgs> log = new List<LogEventArgs>();

        private AutomationClient NewClient()
        {
            var client = new AutomationClient("any licence key");
            client.Logger += (sender, e) => log.Add(e);
            return client;
        }

        /// <summary>Creates an HKLM key below SOFTWARE and removes the topmost key it made on dispose.</summary>
        private sealed class MachineKey : IDisposable
        {
            /// <summary>
            /// The topmost key this instance created. It is null when the whole path already
            /// existed, and then Dispose removes nothing.
            /// </summary>
            private readonly string created;

            public MachineKey(string path, string name, string value)
            {
                var parts = path.Split('\\');
                // Walks the path's prefixes from SOFTWARE downward and stops at the first missing
                // one. For example, if SOFTWARE\Wow6432Node exists but its next part does not,
                // created becomes that next level.
                for (var i = 1; i <= parts.Length && created == null; i++)
                {
                    var partial = string.Join("\\", parts, 0, i);
                    using (var existing = Registry.LocalMachine.OpenSubKey(partial))
                        if (existing == null) created = partial;
                }
                // CreateSubKey makes every missing level and opens the existing ones, so the value
                // is set either way.
                using (var key = Registry.LocalMachine.CreateSubKey(path)) key.SetValue(name, value);
            }

            public void Dispose()
            {
                // Deleting only the first level this instance made leaves keys that were there
                // before untouched. The false argument avoids an exception if the key is already
                // gone.
                if (created != null) Registry.LocalMachine.DeleteSubKeyTree(created, false);
            }
        }

        private static int FreePort()
        {
            // Port 0 lets the system choose a free port. The port is released at once so the
            // version server can bind to it.
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        [Fact]
        public void OpenInstallPathReachesTheServerWhichRefusesTheLicence()
        {
            // Both in-process hosting types must fail the same way.
            foreach (var hosting in new[] { HostingType.InProcCurrentAppDomain, HostingType.InProcOwnAppDomain })
            {
                log.Clear();
                var client = NewClient();
                client.SetPath(InstallFolder);
                var result = client.Open(hosting);
                Assert.True(result.Failed);
                Assert.Equal(ResultStatus.OperationFailed, result.Status);
                Assert.Contains(Refusal, result.Message);
                Assert.Contains(log, e => e.Failed && e.Message.Contains(Refusal));
                // After a failed Open the client reports HostingType.None, so nothing stays open.
                Assert.Equal(HostingType.None, client.HostingType);
            }
        }

        [Fact]
        public void OpenFindsTheWorkStationInTheRegistry()
        {
            // Sdk key: value name = folder, value data = version.
            using (new MachineKey(@"SOFTWARE\Wow6432Node\Zallanex Electric\StruxureWare\WorkStation\Sdk\7.1.3", InstallFolder, "7.1.3.0"))
            {
                // Reaching the refusal shows that the version lookup found the folder through this
                // key.
                var result = NewClient().Open(HostingType.InProcCurrentAppDomain, versionOfStruxureWare: new Version(7, 1, 3));
                Assert.Contains(Refusal, result.Message);
            }
            // Uninstall key of the two-part version, native view.
            using (new MachineKey(@"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\StruxureWare 7.2 WorkStation", "InstallLocation", InstallFolder))
            {
                // Version 7.2.5 is looked up by its first two parts, which matches the 7.2
                // uninstall key name.
                var result = NewClient().Open(HostingType.InProcCurrentAppDomain, versionOfStruxureWare: new Version(7, 2, 5));
                Assert.Contains(Refusal, result.Message);
            }
            // With both keys removed, the same version is no longer found.
            var missing = NewClient().Open(HostingType.InProcCurrentAppDomain, versionOfStruxureWare: new Version(7, 1, 3));
            Assert.Equal(ResultStatus.OperationFailed, missing.Status);
            Assert.Contains("version '7.1.3' is not correctly installed", missing.Message);
        }
    
        [Fact]
        public void OpenChecksTheVersionRules()
        {
            var client = NewClient();
            client.SetPath(Path.GetTempPath());
            // A folder that exists but is not the install folder is reported as not found.
            Assert.Contains("could not be found on specified location", client.Open(HostingType.InProcCurrentAppDomain).Message);
            // a path with braces is logged as it is
            client.SetPath(Path.Combine(Path.GetTempPath(), "{0}"));
            Assert.Contains("could not be found on specified location", client.Open(HostingType.InProcCurrentAppDomain).Message);
            // The braces reach a failed log event unchanged.
            Assert.Contains(log, e => e.Failed && e.Message.Contains("{0}"));
            // 1.6.9 and 0.9 are refused by the version check with exact text. 1.7.0 passes the
            // check and fails only at the install lookup, so the lowest accepted version lies
            // between them.
            foreach (var old in new[] { new Version(1, 6, 9), new Version(0, 9) })
            {
                var result = NewClient().Open(HostingType.InProcCurrentAppDomain, versionOfStruxureWare: old);
                Assert.Equal(ResultStatus.OperationFailed, result.Status);
                Assert.Equal("The requested version '" + old + "' cannot be used with this interface assembly.", result.Message);
            }
            Assert.Contains("version '1.7.0' is not correctly installed", NewClient().Open(HostingType.InProcCurrentAppDomain, versionOfStruxureWare: new Version(1, 7, 0)).Message);
        }

        [Fact]
        public void OpenAsksTheBuildingServerForItsVersion()
        {
            var port = FreePort();
            var address = "127.0.0.1:" + port;
            using (new VersionServer(port, "2.0", "3.0.1.0"))
            {
                Assert.Contains("version '3.0.1' is not correctly installed", NewClient().Open(HostingType.InProcCurrentAppDomain, address).Message);
                // a POST without Content-Length (Mono itself answers 411) leaves the server answering
                using (var stream = new TcpClient("127.0.0.1", port).GetStream())
                {
                    var post = Encoding.ASCII.GetBytes("POST /prelogin-info/ HTTP/1.1\r\nHost: localhost\r\nConnection: close\r\n\r\n");
                    stream.Write(post, 0, post.Length);
                    // Reading to the end waits for the server's answer and the closed connection,
                    // so the next Open meets a server that has finished this request.
                    new StreamReader(stream).ReadToEnd();
                }
                // A host name works as well as an IP address.
                Assert.Contains("version '3.0.1' is not correctly installed", NewClient().Open(HostingType.InProcCurrentAppDomain, "localhost:" + port).Message);
            }
            // Each new server binds the same port after the previous one is disposed.
            using (new VersionServer(port, "1.7", "1.9.1.95"))
                Assert.Contains("version '1.9.1' is not correctly installed", NewClient().Open(HostingType.InProcCurrentAppDomain, address).Message);
            // A version that is too old is refused and quoted with all four parts, unlike the
            // three-part form used for the install lookup.
            using (new VersionServer(port, "1.7", "1.6.0.1"))
                Assert.Contains("The requested version '1.6.0.1' cannot be used", NewClient().Open(HostingType.InProcCurrentAppDomain, address).Message);
            using (new VersionServer(port, "2.0", null))
            {
                var result = NewClient().Open(HostingType.InProcCurrentAppDomain, address);
                // When the server gives no version, the status is CannotDetectVersion, not
                // OperationFailed.
                Assert.Equal(ResultStatus.CannotDetectVersion, result.Status);
                Assert.Equal("Failed to retrieve version from server on ip address '" + address + "'.", result.Message);
                // the caller's version stands in when the server gives none
                Assert.Contains("version '7.1.3' is not correctly installed", NewClient().Open(HostingType.InProcCurrentAppDomain, address, new Version(7, 1, 3)).Message);
            }
        }

        [Fact]
        public void QueryInterfaceAndCloseNeedASuccessfulOpen()
        {
            var client = NewClient();
            var query = client.QueryInterface<MELSALIO.WorkStation.Automation.Interface.V0.ISession>();
            Assert.True(query.Failed);
            Assert.Null(query.ReturnValue);
            Assert.Equal("The automation client has not previously been opened successfully using the Open() method.", query.Message);
            client.SetPath(InstallFolder);
            client.Open(HostingType.InProcOwnAppDomain);
            // A failed Open leaves the client unopened, so QueryInterface still fails.
            Assert.Equal(ResultStatus.OperationFailed, client.QueryInterface<MELSALIO.WorkStation.Automation.Interface.V0.ISession>().Status);
            var close = client.Close();
            Assert.Equal(ResultStatus.OperationFailed, close.Status);
            // Close after a failed Open finds hosting type None and fails with that text.
            Assert.StartsWith("Unknown hosting type specified; 'None'.", close.Message);
            // Every logged event is a failure exactly when its message is one of the three failure
            // texts. So no other failure was logged, and those texts never came through as plain
            // information.
            Assert.True(log.TrueForAll(e => e.Failed == (e.Message.Contains("not previously been opened") || e.Message.Contains(Refusal) || e.Message.Contains("Unknown hosting type"))));
        }
}
}
