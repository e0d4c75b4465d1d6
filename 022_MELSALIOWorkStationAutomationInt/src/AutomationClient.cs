/*
 * Lets a program drive the workstation through a server object that lives in this process, in the
 * current or a separate application domain, or in a separate host executable reached over WCF by
 * named pipe, TCP or HTTP. Open picks a version and an install folder and then starts the chosen
 * hosting; QueryInterface hands out typed interfaces from that server; Close tears everything down
 * and resets the hosting type. The three public methods take the same lock. In both modes the
 * shared iAutomationServer field is the control channel: it receives the license ticket on open,
 * lists or builds interfaces, and is closed first on shutdown. Out-of-process hosting adds a child
 * process, two wait handles for startup, and a cache of per-interface channels keyed by interface
 * name.
 */
#region Using Directives

using MELSALIO.WorkStation.Automation.Interface.Internal;
using MELSALIO.WorkStation.Automation.Interface.V0.Entities;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Threading;

#endregion

namespace MELSALIO.WorkStation.Automation.Interface
{
    /// <summary>
    /// This is the client-side of the WorkStation automation framework that enables an external program to control
    /// and automate the whole WorkStation as part of the same process, a child process or even in a provided process.
    /// The client-side and the WorkStation is normally versioned independently but are compatibility checked when <see cref="Open"/> is invoked.
    /// </summary>
    public class AutomationClient : IDisposable
    {
        #region Fields

        /// <summary>
        /// Lock object shared by Open, QueryInterface and Close, so opening, querying and closing
        /// never interleave on one client.
        /// </summary>
        private readonly Object syncObj;
        /// <summary>
        /// Built once from the license key. Its transport form is passed to the server's Open in
        /// either hosting mode.
        /// </summary>
        private readonly Ticket ticket;

		// In-Process related fields
		private IAutomationServer iAutomationServer;
        /// <summary>
        /// When set, both hosting modes pass a fit-test flag to the server. Waits for the host also
        /// grow: the startup wait is four times longer, and the exit wait goes from 5 s to 180 s.
        /// </summary>
        private Boolean runningFitTest = false;

        /// <summary>
        /// Positions in waitForStart. WaitHandle.WaitAny returns the index of the handle that
        /// fired, so these values also serve as its return codes.
        /// </summary>
        private const Int32 HostInitializedIndex = 0;
        private const Int32 HostTerminatedIndex = 1;

		// Out-Process related fields
		private AppDomain appDomain;
        /// <summary>
        /// Friendly name of the separate application domain created for InProcOwnAppDomain.
        /// </summary>
        private const String AppDomainName = "MELSALIO.WorkStation.Automation.Server";
		/// <summary>
		/// Created at each out-of-process open to match the transport, and reused for every channel
		/// made afterwards.
		/// </summary>
		private Binding binding;
		/// <summary>
		/// Base URI ending in a slash; an interface endpoint is this plus the interface's full type
		/// name.
		/// </summary>
		private String remoteBaseAddress;
		/// <summary>
		/// Rebuilt at every host start; records each endpoint address created, keyed by its full
		/// URI.
		/// </summary>
		private Dictionary<String, EndpointAddress> wcfEndPoints;
		/// <summary>
		/// The host child process. CloseOutProcess dereferences it directly, so it must be set
		/// before an out-of-process close runs.
		/// </summary>
		private Process process;
		/// <summary>
		/// Index 0 is a named event the host signals once it is ready; index 1 is set locally when
		/// the process exits during startup.
		/// </summary>
		private WaitHandle[] waitForStart;
        /// <summary>
        /// Maps each interface full name the host reported at startup to its cached WCF channel, or
        /// to null until that interface is first queried.
        /// </summary>
        private Dictionary<String, Object> supportedInterfaces;             // No un-typed generics in .net 4.5
        /// <summary>
        /// Set by the Exited handler that is attached after startup. Once it is true, queries fail
        /// at once and Close skips the remote Close call.
        /// </summary>
        private Boolean unexpectedHostTermination;
        /// <summary>
        /// 20 × 1024 × 1024 = 20,971,520 bytes, the largest message any of the three bindings
        /// accepts.
        /// </summary>
        private const Int64 MaxReceivedMessageSizeBytes = 1024 * 1024 * 20;
        /// <summary>
        /// Server assembly loaded in-process; it is also one of the three files a valid install
        /// folder must hold.
        /// </summary>
        private const String MigrationDllFileName = "MELSALIO.WorkStation.Migration.dll";
        /// <summary>
        /// Out-of-process host started from the install folder; a folder only counts as valid when
        /// this file is present.
        /// </summary>
        private const String HostExeFileName = "MELSALIO.WorkStation.Automation.Host.exe";
        /// <summary>
        /// Appears in the text of the startup timeout message.
        /// </summary>
        private const Int32 WaitForHostInitializeSeconds = 180;             // On fast PC's this is less than 10 seconds. On slow PC's this could be in the order of one or more minutes.

        #endregion

        #region Public events

        /// <summary>
        /// Gets or sets an event hoock that can be used for logging. The event is disabled when the value is null (default).
        /// </summary>
        public event EventHandler<LogEventArgs> Logger;

        #endregion

        #region Construction and destruction

        /// <summary>
        /// Constructs an automation client and ties it to an automation license which limits what that automaton client can do.
        /// </summary>
        /// <param name="licenseKey">A valid automation license key.</param>
        public AutomationClient(String licenseKey)
        {
            // None marks the client as not open: QueryInterface refuses and Dispose skips Close
            // until an open succeeds.
            this.HostingType = HostingType.None;
            this.ticket = Ticket.CreateTicketFromLicenseKey(licenseKey);
            this.syncObj = new Object();
            // An empty path makes Open search the registry for an installation instead of checking
            // a given folder.
            this.WorkStationAssemblyPath = String.Empty;
        }

        #endregion

        #region Use at own risk - Internal methods

        /// <summary>
        /// Sets the path to locate WorkStation assemblies used by the automation client and server.
        /// </summary>
        /// <param name="path">The full path to WorkStation assemblies.</param>
        internal void SetPath(String path)
        {
            // A relative path resolves against the current directory at this call, not at open
            // time. Open uses a non-empty value as given and only validates it. Every close clears
            // it again, so it must be set anew before each reopen.
            this.WorkStationAssemblyPath = Path.GetFullPath(path);
        }

        /// <summary>
        /// Enables fit test specific features. Setting this to true means that automation client will take fit test functionality into account.
        /// </summary>
        /// <param name="value"></param>
        internal void RunningFitTest(Boolean value)
        {
            // Read when the server is initialized or the host is started, so it must be set before
            // Open to take effect.
            runningFitTest = value;
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Gets the WorkStation assembly path. Empty when unknown.        
        /// Normally this is the same as the automation client assembly location provided the client assembly is used standalone from the WorkStation.
        /// </summary>
        public String WorkStationAssemblyPath { get; private set; }

        /// <summary>
        /// Gets the active hosting type.
        /// </summary>
        public HostingType HostingType { get; private set; }

        /// <summary>
        /// Gets a value indicating the debug mode. Only applicable for out processes.
        /// </summary>
        public Boolean DebugMode { get; private set; }

        /// <summary>
        /// Gets a value indicating whether implicit subprocesses execute hidden or not. Only applicable for out processes.
        /// </summary>
        public Boolean ExecuteSubProcessesHidden { get; private set; }

        #endregion

        #region Public methods

        /// <summary>
        /// This method attempts to automatically determine the hosting type by examining several parameters but at least workStationAssemblyPath has to
        /// be provided. Additionally host process hiding and breaking can be specified.
        /// </summary>
        /// <param name="type">The wanted hosting type.</param>
        /// <param name="addressOfServer">An optional address of the automation server. Will be used to detect version but otherwise ignored.</param>
        /// <param name="versionOfStruxureWare">An optional version of the StruxureWare product to use.</param>
        /// <param name="port">An optional port on which the internal process will listen or expect an external process to listen. May not be used with <see cref="HostingType.OutProcPipe"/>.</param>
        /// <param name="executeSubProcessesHidden">Only applicable for out processes.</param>
        /// <param name="debugMode">Only applicable for out processes.</param>
        /// <returns>A void result with state and possibly a human readable log result. Returns Ok if the hosting was created and opened succesfully.</returns>
        public Result Open(HostingType type, 
            String addressOfServer = null,
            Version versionOfStruxureWare = null, 
            Int32? port = null,
            Boolean executeSubProcessesHidden = true,
            Boolean debugMode = false)
        {
            // Rejects any version below 1.7: 1.6 and 0.9 fail, while 1.7 and 2.0 pass. A null
            // version passes so that the folder lookup can supply one later.
            Result ProtectFromUsingOldVersions(Version ver) 
            {
                if (ver != null)
                {
                    if (ver.Major < 1 || (ver.Major == 1 && ver.Minor < 7))
                    {
                        // Protect against major bug in versions 1.6
                        return Log(Result.CreateError(ResultStatus.OperationFailed, "The requested version '{0}' cannot be used with this interface assembly.", ver));
                    }
                }
                return Result.CreateOk();
            }

            try
            {
                // Held for the whole open, so a parallel QueryInterface or Close waits until
                // hosting is set up or has failed.
                lock (this.syncObj)
                {
                    Version ver = null;
                    // With an address, the version reported by the server wins. If that query
                    // fails, an explicit version is used instead, and with neither available the
                    // open fails. Without an address, the explicit version, possibly null, is
                    // taken.
                    if (!String.IsNullOrWhiteSpace(addressOfServer))
                    {
                        Result<Version> addrRes = ServerVersion.GetVersion(addressOfServer);
                        if (addrRes.Failed && versionOfStruxureWare == null)
                        {
                            return Log(Result.CreateError(ResultStatus.CannotDetectVersion, "Failed to retrieve version from server on ip address '{0}'.", addressOfServer));
                        }
                        ver = addrRes.Failed
                            ? versionOfStruxureWare
                            : addrRes.ReturnValue;
                    }
                    else if (versionOfStruxureWare != null)
                    {
                        ver = versionOfStruxureWare;
                    }

                    // Applied to the caller's version before the folder lookup below can change
                    // it.
                    var protectVer = ProtectFromUsingOldVersions(ver);
                    if (protectVer.Failed) return protectVer;

                    // Can replace ver. A null or major-0 version becomes this assembly's version
                    // before the registry search, and a given folder sets ver to that folder's
                    // interface assembly version. The path comes from Throw() on the lookup
                    // result; any exception it raises reaches the catch blocks below.
                    this.WorkStationAssemblyPath = DetermineWorkStationAssemblyPath(new WorkStationAssemblyPathHelper(), this.WorkStationAssemblyPath, ref ver).Throw();

                    // Catches a version that is still missing or still reports major 0 after the
                    // lookup.
                    if (ver == null || ver.Major < 1)
                    {
                        return Log(Result.CreateError(ResultStatus.OperationFailed, "The version to be used cannot be determined."));
                    }

                    // Stored before dispatch because both hosting paths read these properties, not
                    // the arguments.
                    this.ExecuteSubProcessesHidden = executeSubProcessesHidden;
                    this.DebugMode = debugMode;

                    // Each open helper sets HostingType itself and only on success, so a failed
                    // open leaves it None.
                    switch (type)
                    {
                        case HostingType.InProcCurrentAppDomain:
                        case HostingType.InProcOwnAppDomain:
                            {
                                return this.OpenInProcess(type);
                            }
                        case HostingType.OutProcPipe:
                        case HostingType.OutProcTcp:
                        case HostingType.OutProcHttp:
                            {
                                return this.OpenOutProcess(type, port, ver);
                            }
                        default:
                            {
                                return Log(Result.CreateError(ResultStatus.OperationFailed, "Unknown hosting type specified; '{0}'.", type));
                            }
                    }
                }
            }
            catch (AutomationException aex)
            {
                // Automation exceptions already carry a status and a message, so they become a
                // Result directly; any other exception becomes UnexpectedFailure with the full
                // exception text.
                return Log(new Result(aex));
            }
            catch (Exception ex)
            {
                return Log(Result.CreateError(ResultStatus.UnexpectedFailure, ex.ToString()), "Failed to Open automation client.");
            }
        }

        /// <summary>
        /// Performs the discovery of interfaces made available by WorkStation.
        /// </summary>
        /// <typeparam name="T">The interface type to discover.</typeparam>
        /// <returns>A parametrized result with state and possibly a human readable log and a value. Returns Ok if the discovery succeeded.</returns>
        public Result<T> QueryInterface<T>() where T : class
        {
            try
            {
                // Same lock as Open and Close, so a query never sees a half-built or half-closed
                // hosting.
                lock (this.syncObj)
                {
                    switch (this.HostingType)
                    {
                        case HostingType.InProcCurrentAppDomain:
                        case HostingType.InProcOwnAppDomain:
                            {
                                return this.QueryInterfaceInProcess<T>();
                            }
                        case HostingType.OutProcPipe:
                        case HostingType.OutProcTcp:
                        case HostingType.OutProcHttp:
                            {
                                return this.QueryInterfaceOutProcess<T>();
                            }
                        case HostingType.None:
                            {
                                // None is the state after construction, after a failed open and
                                // after any Close.
                                return this.Log(Result<T>.CreateError(ResultStatus.OperationFailed, "The automation client has not previously been opened successfully using the Open() method."));
                            }
                        default:
                            {
                                return this.Log(Result<T>.CreateError(ResultStatus.OperationFailed, "Unknown hosting type specified; '{0}'.", this.HostingType));
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                return this.Log(Result<T>.CreateError(ResultStatus.UnexpectedFailure, ex.ToString()), "Failed to query interface on '{0}'.", typeof(T).FullName);
            }
        }

        /// <summary>
        /// Closes the client and disposes all related objects.
        /// </summary>
        /// <returns>A void result with state and possibly a human readable log result. Returns Ok if the client was closed succesfully.</returns>
        public Result Close()
        {
            try
            {
                lock (this.syncObj)
                {
                    switch (this.HostingType)
                    {
                        case HostingType.InProcCurrentAppDomain:
                        case HostingType.InProcOwnAppDomain:
                            {
                                return CloseInProcess(this.HostingType);
                            }
                        case HostingType.OutProcPipe:
                        case HostingType.OutProcTcp:
                        case HostingType.OutProcHttp:
                            {
                                // tryClose true asks the host to close remotely and gives it time
                                // to exit before a kill is tried.
                                return CloseOutProcess(tryClose: true);
                            }
                        // Also covers None, so closing an unopened or already closed client
                        // returns OperationFailed without touching any resources.
                        default: return Log(Result.CreateError(ResultStatus.OperationFailed, "Unknown hosting type specified; '{0}'. The automation client has probably not previously been opened succesfully.", this.HostingType));
                    }
                }
            }
            catch (Exception ex)
            {
                return Log(Result.CreateError(ResultStatus.UnexpectedFailure, ex.ToString()), "Failed to Close automation client.");
            }
            finally
            {
                // Regardless of the state of HostingType..
                this.HostingType = HostingType.None;
            }
        }

        #endregion

        #region Private methods (InProcess)

        /// <summary>
        /// Loads the server assembly from the install folder into the current or a new application
        /// domain, creates the server object there, passes it caller info, and opens it with the
        /// license ticket on the calling thread. Any failure, whether thrown or returned, runs
        /// CloseInProcess to release what was created. HostingType is set only when every step
        /// succeeded.
        /// </summary>
        private Result OpenInProcess(HostingType wantedHostingType)
        {
            Result Open()
            {
                var serverDllFilePath = Path.Combine(this.WorkStationAssemblyPath, AutomationClient.MigrationDllFileName);
                // Checked up front so a missing assembly gives a readable error rather than a load
                // exception.
                if (!File.Exists(serverDllFilePath))
                {
                    return Result.CreateError(ResultStatus.OperationFailed, "Cannot start automation. File '" + serverDllFilePath +" was not found.");
                }

                LogInfo("Hosting: Current process in " + (wantedHostingType == HostingType.InProcOwnAppDomain
                    ? "own application domain."
                    : "default application domain."));

                LogInfo(wantedHostingType == HostingType.InProcOwnAppDomain 
                    ? "Creating automation server in new app domain '"+AutomationClient.AppDomainName+"' with assemblies from '" + this.WorkStationAssemblyPath + "'."
                    : "Creating automation server in default app domain '"+AppDomain.CurrentDomain.FriendlyName+"' with assemblies from '" + this.WorkStationAssemblyPath + "'.");

                // InProcCurrentAppDomain reuses the caller's domain, which CloseInProcess never
                // unloads.
                this.appDomain = wantedHostingType == HostingType.InProcOwnAppDomain
                    ? AppDomain.CreateDomain(AutomationClient.AppDomainName)
                    : AppDomain.CurrentDomain;

                LogInfo("Initializing automation server.");
                // Creates the named type from the assembly file inside the chosen domain. The as
                // cast yields null when the object does not implement IAutomationServer, and the
                // next check reports that.
                this.iAutomationServer = this.appDomain.CreateInstanceFromAndUnwrap(serverDllFilePath, "MELSALIO.WorkStation.Migration.HostedObjects.AutomationServer") as IAutomationServer;

                if (this.iAutomationServer == null)
                {
                    return Result.CreateError(ResultStatus.OperationFailed, "Failed to retrieve the internal automation server interface.");
                }

                // Keys are plain strings. The hosting type is sent as its integer value and the
                // caller version as this assembly's version string.
                this.iAutomationServer.SetInfo("FitTest", this.runningFitTest ? "1" : "0");
                this.iAutomationServer.SetInfo("HostingType", ((Int32)wantedHostingType).ToString());
                this.iAutomationServer.SetInfo("CallerVersion", Assembly.GetExecutingAssembly().GetName().Version.ToString());
                this.iAutomationServer.Initialize(this.ExecuteSubProcessesHidden, this.DebugMode);

                // No timeout in-process: the server's Open runs directly on the calling thread,
                // and a non-empty reply string counts as failure.
                return this.ExecOpen(withTimeout: false);
            }

            Result result;

            try
            {
                result = Open();
            }
            catch (Exception ex)
            {
                result = Result.CreateError(ResultStatus.UnexpectedFailure, ex.ToString());
            }

            if (result.Failed)
            {
                // Also clears WorkStationAssemblyPath and logs its own outcome before the open
                // error is logged.
                this.CloseInProcess(wantedHostingType);
                Log(result);
            }
            else
            {
                this.HostingType = wantedHostingType;
                LogInfo("Opened automation client succesfully.");
            }

            return result;
        }

        /// <summary>
        /// Closes the server object, then unloads the separate domain when one was created. Each
        /// step's error text is collected, and both fields end up null even when a step throws. Any
        /// collected text makes the result UnexpectedFailure.
        /// </summary>
        private Result CloseInProcess(HostingType hostingType)
        {
            this.LogInfo("Closing automation client.");

            // Cleared so the next Open searches for or validates a folder again.
            this.WorkStationAssemblyPath = String.Empty;

            var sb = String.Empty;

            // The lambda reads the field, which is still set when it runs because the helper nulls
            // it only afterwards.
            sb += CloseObjectAndIgnoreException2("host context object", ref this.iAutomationServer, () => iAutomationServer.Close());

            if (hostingType == HostingType.InProcOwnAppDomain)
            {
                void Unload()
                {
                    // Up to five attempts, sleeping 3 s after each CannotUnloadAppDomainException,
                    // so at most about 15 s of waiting. Other exceptions leave the loop and are
                    // recorded by the close helper.
                    for (int i = 0; i < 5; i++)
                    {
                        try
                        {
                            AppDomain.Unload(this.appDomain);
                        }
                        catch (CannotUnloadAppDomainException)
                        {
                            // At this point, we can check whether it is a thread abort exception, but we shall retry for sure.
                            Thread.Sleep(3000);
                            continue;
                        }
                        // If we arrive here, then CannotUnloadAppDomainException was not thrown, and we are good.
                        break;
                    }
                }

                sb += CloseObjectAndIgnoreException2("app domain", ref this.appDomain, Unload);
            }

            // Empty text means every step succeeded.
            var result = String.IsNullOrWhiteSpace(sb)
                      ? Result.CreateOk()
                      : Result.CreateError(ResultStatus.UnexpectedFailure, sb);

            if (result.Failed)
            {
                Log(result, "Closed automation client with error.");
            }
            else
            {
                this.LogInfo("Closed automation client succesfully.");
            }

            return result;
        }

        /// <summary>
        /// Asks the server by interface full name. A null reply and an object of another type both
        /// count as not supported. Calls here run without the timeout wrapper.
        /// </summary>
        private Result<T> QueryInterfaceInProcess<T>() where T : class
        {
            try
            {
                if (!(this.iAutomationServer.QueryInterface(typeof(T).FullName) is T returnValue))
                {
                    return Log(Result<T>.CreateError(ResultStatus.OperationFailed, "Interface '{0}' is not supported.", typeof(T).FullName));
                }

                return Result<T>.CreateOk(returnValue);
            }
            catch (Exception ex)
            {
                return Log(Result<T>.CreateError(ResultStatus.UnexpectedFailure, ex.ToString()));
            }
        }

        #endregion

        #region Private methods (OutOfProcess)

        /// <summary>
        /// Builds the binding and base address for the chosen transport, tags the binding name with
        /// the version, then starts the host and connects to it. StartHostExecutable cleans up the
        /// process itself on failure. HostingType changes only on success.
        /// </summary>
        private Result OpenOutProcess(HostingType wantedHostingType, Int32? port, Version ver)
        {
            this.LogInfo("Hosting: External host process via {0}.", wantedHostingType);
            this.LogInfo("Creating automation server in host application on '" + this.WorkStationAssemblyPath + "'.");

            Result o;
            try
            {
                switch (wantedHostingType)
                {
                    case HostingType.OutProcPipe:
                        // A fresh 32-hex-digit GUID per open gives each client its own pipe path;
                        // the port argument is ignored here.
                        this.remoteBaseAddress = Format("net.pipe://localhost/{0}/", Guid.NewGuid().ToString("N"));
                        this.binding = new NetNamedPipeBinding(NetNamedPipeSecurityMode.None) { MaxReceivedMessageSize = AutomationClient.MaxReceivedMessageSizeBytes };
                        break;
                    case HostingType.OutProcTcp:
                        // TCP and HTTP need a port because the host listens on it at localhost.
                        if (!port.HasValue) return Log(Result.CreateError(ResultStatus.OperationFailed, "Argument 'port' is null."));
                        this.remoteBaseAddress = Format("net.tcp://localhost:{0}/", port.Value.ToString(CultureInfo.InvariantCulture));
                        this.binding = new NetTcpBinding(SecurityMode.None, false) { MaxReceivedMessageSize = AutomationClient.MaxReceivedMessageSizeBytes };
                        break;
                    case HostingType.OutProcHttp:
                        if (!port.HasValue) return Log(Result.CreateError(ResultStatus.OperationFailed, "Argument 'port' is null."));
                        this.remoteBaseAddress = Format("http://localhost:{0}/", port.Value.ToString(CultureInfo.InvariantCulture));
                        this.binding = new BasicHttpBinding(BasicHttpSecurityMode.None) { MaxReceivedMessageSize = AutomationClient.MaxReceivedMessageSizeBytes };
                        break;
                }
                // For version 2.1.300 this appends _V2.1.300 to the binding's name. ver is
                // non-null here because Open rejected a null version.
                this.binding.Name += string.Format(CultureInfo.InvariantCulture, "_V{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build);
                this.LogInfo("Using remote address '{0}'.", this.remoteBaseAddress);
                // Passes the stored properties rather than Open's arguments; they hold the same
                // values because Open set them just before.
                o = StartHostExecutable(this.WorkStationAssemblyPath, this.ExecuteSubProcessesHidden, this.DebugMode, wantedHostingType);
            }
            catch (Exception ex)
            {
                o = Result.CreateError(ResultStatus.UnexpectedFailure, "Operation Open OutProcess failed. {0} {1} {2}", ex.GetType().Name, ex.Message, ex.StackTrace);
            }

            if (o.Failed)
            {
                Log(o);
            }
            else
            {
                this.HostingType = wantedHostingType;
                this.LogInfo("Opened automation client succesfully.");
            }

            return o;
        }

        /// <summary>
        /// With no folder given, searches the registry for the version, falling back through four
        /// key layouts. With a folder given, only checks that it holds the three required files; in
        /// that case version is overwritten with the folder's interface assembly version, or an
        /// empty version when the folder is invalid. Static, with registry and file access going
        /// through the passed-in helper.
        /// </summary>
        internal static Result<String> DetermineWorkStationAssemblyPath(IWorkStationAssemblyPathHelper waph, String workStationAssemblyPath, ref Version version)
        {
            if (String.IsNullOrWhiteSpace(workStationAssemblyPath))
            {
                // Major 0 also covers the empty Version that ValidateLocation produces.
                if (version == null || version.Major == 0)
                {
                    version = waph.GetCurrentAssemblyVersion();
                }

                // Order is the newer Sdk key with major.minor.build, then with major.minor, then
                // the older uninstall key in both forms; the first usable folder wins. For 2.1.300
                // the key names end in 2.1.300 first, then 2.1.
                var path = DetermineWorkStationAssemblyPathInRegistryNew(waph, version, 3);

                if (String.IsNullOrWhiteSpace(path))
                {
                    path = DetermineWorkStationAssemblyPathInRegistryNew(waph, version, 2);
                }

                if (String.IsNullOrWhiteSpace(path))
                {
                    path = DetermineWorkStationAssemblyPathInRegistryOld(waph, version, 3);
                }

                if (String.IsNullOrWhiteSpace(path))
                {
                    path = DetermineWorkStationAssemblyPathInRegistryOld(waph, version, 2);
                }

                if (String.IsNullOrWhiteSpace(path))
                {
                    return Result<String>.CreateError(ResultStatus.OperationFailed, "EcoStruxure EVBETIX WorkStation version '{0}.{1}.{2}' is not correctly installed on this computer. Registration was not found or installation is damaged.", version.Major, version.Minor, version.Build);
                }

                return Result<String>.CreateOk(path);
            }

            if (!ValidateLocation(waph, workStationAssemblyPath, out version))
            {
                return Result<String>.CreateError(ResultStatus.OperationFailed, "EcoStruxure EVBETIX WorkStation could not be found on specified location '{0}'.", workStationAssemblyPath);
            }

            return Result<String>.CreateOk(workStationAssemblyPath);
        }

        /// <summary>
        /// digits 2 drops the build number; any other value uses all three parts. The helper is
        /// called with wow6432Node set first, then cleared.
        /// </summary>
        private static String DetermineWorkStationAssemblyPathInRegistryNew(IWorkStationAssemblyPathHelper waph, Version version, Int32 digits)
        {
            const String R3Path = @"Zallanex Electric\StruxureWare\WorkStation\Sdk\{0}.{1}.{2}";
            const String R2Path = @"Zallanex Electric\StruxureWare\WorkStation\Sdk\{0}.{1}";
            var keyPath = Format(digits == 2 ? R2Path : R3Path, version.Major, version.Minor, version.Build);
            return GetLocationFromRegistryNew(waph, keyPath, true) ?? GetLocationFromRegistryNew(waph, keyPath, false);
        }

        /// <summary>
        /// In this layout each value name is an install folder and its data is that install's
        /// version. Candidates are ordered by parsed version and tried from highest to lowest. The
        /// first whose folder exists and passes ValidateLocation is returned; otherwise the result
        /// is null.
        /// </summary>
        private static String GetLocationFromRegistryNew(IWorkStationAssemblyPathHelper waph, String keyPath, Boolean wow6432Node)
        {
            var key = waph.LocalMachineOpenSubKey(keyPath, wow6432Node);

            SortedDictionary<Version, String> GetInstallationsCompatibleWithRequestedVersion(IEnumerable<String> valueNames)
            {
                var compatible = new SortedDictionary<Version, String>();

                foreach (var valueName in valueNames)
                {
                    if (!String.IsNullOrWhiteSpace(valueName))
                    {
                        // Data that is not a string, is blank, or does not parse as a version
                        // after trimming quotes is skipped.
                        var location = waph.GetValue(key, valueName, null) as String;

                        if (!String.IsNullOrWhiteSpace(location) && Version.TryParse(location.Trim().Trim('\"', '\''), out var locationVersion))
                        {
                            // Keyed by version, so two value names with equal version data make
                            // Add throw an ArgumentException.
                            compatible.Add(locationVersion, valueName);
                        }
                    }
                }
                return compatible;
            }

            // A missing key yields null, which lets the caller try the next key.
            if (key != null)
            {
                // Try find the stuff looking for compatible location that has the highest version
                foreach (var location in GetInstallationsCompatibleWithRequestedVersion(waph.GetValueNames(key)).Reverse())
                {
                    // Expand possibly relative wanted location
                    var path = location.Value.Trim().Trim('\"', '\'');
                    // A relative folder name resolves against the current directory.
                    if (!Path.IsPathRooted(path))
                    {
                        path = Path.GetFullPath(path);
                    }

                    // If exists and valid
                    if (waph.DirectoryExists(path) && ValidateLocation(waph, path, out _))
                    {
                        return path;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Older layout: an uninstall key per version whose InstallLocation value holds the folder.
        /// It follows the same digits rule and the same wow6432Node order as the newer lookup.
        /// </summary>
        private static String DetermineWorkStationAssemblyPathInRegistryOld(IWorkStationAssemblyPathHelper waph, Version version, Int32 digits)
        {
            const String R3Path = @"Microsoft\Windows\CurrentVersion\Uninstall\StruxureWare {0}.{1}.{2} WorkStation";
            const String R2Path = @"Microsoft\Windows\CurrentVersion\Uninstall\StruxureWare {0}.{1} WorkStation";
            var keyPath = Format(digits == 2 ? R2Path : R3Path, version.Major, version.Minor, version.Build);
            return GetLocationFromRegistryOld(waph, keyPath, true) ?? GetLocationFromRegistryOld(waph, keyPath, false);
        }

        private static String GetLocationFromRegistryOld(IWorkStationAssemblyPathHelper waph, String keyPath, Boolean wow6432Node)
        {
            var key = waph.LocalMachineOpenSubKey(keyPath, wow6432Node);
            // A missing key, or a missing or non-string value, gives null.
            var loc = key != null ? waph.GetValue(key, "InstallLocation", null) as String : null;

            if (String.IsNullOrWhiteSpace(loc))
            {
                return null;
            }

            // Surrounding quotes are stripped, and a relative path resolves against the current
            // directory.
            loc = loc.Trim().Trim('\"', '\'');
            if (!Path.IsPathRooted(loc))
            {
                loc = Path.GetFullPath(loc);
            }

            if (!waph.DirectoryExists(loc))
            {
                return null;
            }

            if (!ValidateLocation(waph, loc, out _))
            {
                return null;
            }

            return loc;
        }

        /// <summary>
        /// A folder counts as an install only when the interface assembly, the server assembly and
        /// the host executable all exist in it. The version reported is the interface assembly's,
        /// or 0.0 when the folder is invalid.
        /// </summary>
        private static Boolean ValidateLocation(IWorkStationAssemblyPathHelper waph, String location, out Version version)
        {
            var f0 = Path.Combine(location, "MELSALIO.WorkStation.Automation.Interface.dll");
            var f1 = Path.Combine(location, MigrationDllFileName);
            var f2 = Path.Combine(location, HostExeFileName);

            var isValid = waph.FileExists(f0) && waph.FileExists(f1) && waph.FileExists(f2);
            version = isValid ? waph.GetAssemblyVersion(f0) : new Version();
            return isValid;
        }

        /// <summary>
        /// Launches the host with the address, the sync event name and the options on its command
        /// line, then waits for it to signal ready or to exit. It then connects the control
        /// channel, opens it with the ticket and records the interfaces it offers. A returned
        /// failure or a thrown exception runs CloseOutProcess(false), which kills a still-running
        /// host and releases the handles.
        /// </summary>
        private Result StartHostExecutable(String workStationAssemblyPath, Boolean executeSubProcessesHidden, Boolean debugMode, HostingType wantedHostingType)
        {
            this.process = null;
            this.wcfEndPoints = new Dictionary<String, EndpointAddress>();

            // Let caller wait for process being started and connected. Let the host signal the event when it is started.
            var syncEvent = Guid.NewGuid().ToString("n");
            // Both handles sit in one array so a single WaitAny call covers both ready and exited.
            this.waitForStart = new WaitHandle[2];
            // Named with a fresh GUID so the host can open the same event by the name it gets as
            // Sync on its command line.
            this.waitForStart[HostInitializedIndex] = new EventWaitHandle(false, EventResetMode.ManualReset, syncEvent);
            this.waitForStart[HostTerminatedIndex] = new ManualResetEvent(false);

            var curr32Version = Assembly.GetExecutingAssembly().GetName().Version;
            // EnableRaisingEvents is needed for Exited to fire. Arguments are formatted
            // invariantly; booleans appear as True or False and the hosting type as its integer
            // value.
            this.process = new Process
                           {
                               EnableRaisingEvents = true,
                               StartInfo =
                               {
                                   CreateNoWindow = executeSubProcessesHidden,
                                   WindowStyle = executeSubProcessesHidden ? ProcessWindowStyle.Hidden : ProcessWindowStyle.Normal,
                                   UseShellExecute = true,
                                   FileName = Path.Combine(workStationAssemblyPath, AutomationClient.HostExeFileName),
                                   Arguments = Format(" Caller={0} Address={1} Sync={2} Hidden={3} Debug={4} Version={5} HostingType={6} FitTest={7}", 
                                                        Process.GetCurrentProcess().Id, 
                                                        this.remoteBaseAddress,
                                                        syncEvent,
                                                        executeSubProcessesHidden,
                                                        debugMode,
                                                        curr32Version.ToString(),
                                                        ((Int32)wantedHostingType).ToString(),
                                                        this.runningFitTest)
                               }
                           };
            // Reset for this start. The flag is set only by the handler that is attached after a
            // successful start.
            this.unexpectedHostTermination = false;
            // During startup, an exit wakes the wait below instead of marking a later failure.
            this.process.Exited += this.ProcessExitedAtStartup;

            this.LogInfo("Starting automation host '{0}'.", this.process.StartInfo.FileName);
            Result StartHost()
            {
                if (!this.process.Start())
                {
                    return Result.CreateError(ResultStatus.OperationFailed, "Failed to start host.");
                }

                LogInfo("Waiting for host to be initialized.");

                // Waits 180,000 ms, or 720,000 ms in debug or fit-test mode. The result is 0 when
                // ready, 1 when exited, or WaitTimeout.
                var i = WaitHandle.WaitAny(this.waitForStart, 180000 * (DebugMode || runningFitTest ? 4 : 1));

                // From MSDN:
                // WaitHandle.WaitTimeout: 258
                // The timeout interval elapsed and the wait has ended. No waitHandle was set.
                if (i == WaitHandle.WaitTimeout)
                {
                    return Result.CreateError(ResultStatus.OperationFailed, string.Format("Host process has not initialized itself in {0} seconds. Trying to kill host process {1}.\r\n", WaitForHostInitializeSeconds, this.process.Id));
                }

                // If we have exited prematurely, make an early termination
                if (i == HostTerminatedIndex)
                {
                    return Result.CreateError(ResultStatus.OperationFailed, "Host process terminated unexpectedly.");
                }

                // false means a fresh channel with no restore request. The control channel uses
                // the same address scheme as the other interfaces.
                var soapResult = this.QueryInterfaceOutProcessInner<IAutomationServer>(false);
                if (soapResult.Failed || soapResult.ReturnValue == null)
                {
                    var msg = string.Format("Failed to acquire the internal hosting interface from host. Cannot continue, trying to kill host process {0}.", this.process.Id);
                    this.Log(failed: true, format: msg);
                    return Result.CreateError(ResultStatus.OperationFailed, msg);
                }
                this.iAutomationServer = soapResult.ReturnValue;
                // 30 s limit on the remote Open; a non-empty reply is treated as an error message.
                var openResult = ExecOpen(true);

                if (!openResult.Failed)
                {
                    // Keep track of supported interfaces
                    this.supportedInterfaces = new Dictionary<String, Object>();

                    // Only names are stored here; channels for them are made on first query, so
                    // the values start as null. A duplicate name from the host would make Add
                    // throw.
                    var fGetInterfacesRes = ExecGetInterfaces(true);
                    if (fGetInterfacesRes.Failed)
                    {
                        return new Result(fGetInterfacesRes);
                    }

                    foreach (var interf in fGetInterfacesRes.ReturnValue)
                    {
                        this.supportedInterfaces.Add(interf, null);
                    }

                    // Now listen to process termination
                    this.process.Exited += this.ProcessExitedDuringExecution;
                    // The during-execution handler is added before the startup one is removed, so
                    // an exit at this moment still reaches one of them.
                    this.process.Exited -= this.ProcessExitedAtStartup;
                }
                else
                {
                    this.Log(openResult);
                }
                return openResult;
            }

            Result result;
            try
            {
                result = StartHost();
            }
            catch
            {
                // tryClose false skips the remote close and the graceful wait and goes straight to
                // killing a live host; the exception is then rethrown for OpenOutProcess to catch.
                this.CloseOutProcess(false);
                throw;
            }

            if (result.Failed)
            {
                var msg = new StringBuilder(result.Message);

                // Close errors are appended after the start failure text so both appear in one
                // message.
                var closeRes = this.CloseOutProcess(false);
                if (closeRes.Failed)
                {
                    msg.Append(closeRes.Message);
                }

                return Log(Result.CreateError(result.Status, msg.ToString()));
            }
            return Result.CreateOk();
        }

        /// <summary>
        /// Serves only the interfaces the host reported at startup. A cached channel is reused,
        /// while a null entry or a faulted channel gets a new one, which is then cached under the
        /// same name.
        /// </summary>
        private Result<T> QueryInterfaceOutProcess<T>() where T : class
        {
            // Set by the Exited handler once the host dies after startup; no channel call is
            // attempted then.
            if (this.unexpectedHostTermination)
            {
                return this.Log(Result<T>.CreateError(ResultStatus.UnexpectedFailure, "The {0} has terminated unexpectedely.", AutomationClient.HostExeFileName));
            }

            var fullName = typeof(T).FullName;
            if (!this.supportedInterfaces.TryGetValue(fullName, out var result))
            {
                return this.Log(Result<T>.CreateError(ResultStatus.OperationFailed, "Interface '{0}' is not supported.", typeof(T).FullName));
            }

            // If the instance previously existed but remote backend enters faulted state then
            var faultedState = result != null && ((IContextChannel)result).State == CommunicationState.Faulted;

            // Null means the interface has not been queried since startup. Faulted means the
            // previous channel is unusable, so the host is asked to restore its side first.
            if (result == null | faultedState) // result will be null if T was not known at connection time
            {
                // Query possible new interface
                var innerResult = this.QueryInterfaceOutProcessInner<T>(faultedState);
                if(innerResult.Failed)
                {
                    return this.Log(Result<T>.CreateError(ResultStatus.UnexpectedFailure, "Interface '{0}' is not supported (unexpected). " + innerResult.Message, typeof(T).FullName));
                }
                this.supportedInterfaces[fullName] = result = innerResult.ReturnValue;
            }

            if(result == null)
            {
                return this.Log(Result<T>.CreateError(ResultStatus.UnexpectedFailure, "Interface '{0}' is not supported (unexpected).", typeof(T).FullName));
            }

            return Result<T>.CreateOk(result as T);
        }

        private Result<T> QueryInterfaceOutProcessInner<T>(Boolean faultedState) where T : class
        {
            try
            {
                if (faultedState)
                {
                    // Asks the host, over the control channel, to rebuild its endpoint for this
                    // interface before a new client channel is made.
                    this.iAutomationServer.RestoreFaultedInterface(typeof(T).FullName);
                    LogInfo("Recreated channel on faulted interface {0}.", typeof(T).FullName);
                }

                var address = this.remoteBaseAddress + typeof(T).FullName;
                var epAddress = new EndpointAddress(address);
                this.wcfEndPoints[address] = epAddress;

                var channel = ChannelFactory<T>.CreateChannel(this.binding, epAddress);

                // The double cast is needed because T is only constrained to a class; the channel
                // object itself implements IContextChannel.
                var contextChannel = (IContextChannel)(Object)channel;
                // Two hours per call, so long server operations do not hit the binding's shorter
                // default timeout.
                contextChannel.OperationTimeout = new TimeSpan(hours: 2, minutes: 0, seconds: 0);

                return Result<T>.CreateOk(channel);
            }
            catch (Exception ex)
            {
                return this.Log(Result<T>.CreateError(ResultStatus.UnexpectedFailure, ex.ToString()));
            }
        }

        /// <summary>
        /// Stops listening for exits, optionally asks the host to close and waits for it, and kills
        /// it if it is still running. It then releases the process and both wait handles and nulls
        /// their fields. Status is UnexpectedFailure only when the host is still alive after the
        /// kill; other problems only add text to the message.
        /// </summary>
        private Result CloseOutProcess(Boolean tryClose)
        {
            LogInfo("Closing automation client.");
            this.WorkStationAssemblyPath = String.Empty;

            var failed = false;
            var sb = new StringBuilder();

            // Removed first so the host's exit during close is not taken as an unexpected
            // termination. Removing a handler that was never added has no effect.
            this.process.Exited -= this.ProcessExitedDuringExecution;

            // Request termination of host without waiting for the result if exited normally 
            LogInfo("Closing host process.");

            if (!this.unexpectedHostTermination && tryClose)
            {
                // Remote Close with a 5 s limit. A failure raised through Throw() is caught by the
                // helper as text, and iAutomationServer is nulled either way.
                sb.Append(CloseObjectAndIgnoreException2("host context object", ref this.iAutomationServer, () => ExecClose(withTimeout: true).Throw()));
            }

            // Refresh discards cached process information before HasExited is read again.
            if (!this.process.HasExited)
            {
                this.process.Refresh();
            }

            if (!this.process.HasExited && tryClose)
            {
                // Waits for exit only when the remote close produced no error text: 5 s normally,
                // 180 s in debug or fit-test mode.
                if (String.IsNullOrWhiteSpace(sb.ToString()))
                {
                    // 1. Unexpected termination of host OR failure to Close().
                    // --> In case 1 just kill it as quickly as possible.
                    // AND
                    // 2. Temporarily disabling of cross process communication in favor of give up and kill can save considerable amounts of time
                    //    especially if it did not even manage to initialize.
                    //
                    this.process.WaitForExit(this.DebugMode || this.runningFitTest ? 180000 : 5000);
                }

                this.process.Refresh();
            }

            // If the process did not exit normally
            if (!this.process.HasExited)
            {
                sb.Append("Host process did not terminate normally. ");
                sb.Append(this.KillHost());
                this.process.Refresh();
                // failed is set only when the process is still alive after the kill attempt.
                if (!this.process.HasExited)
                {
                    failed = true;
                }
                else
                {
                    this.LogInfo("Killed host process.");
                }
            }

            // Nulls process and both waitForStart entries. The array itself stays and is replaced
            // at the next start.
            sb.Append(CloseObjectAndIgnoreException2("process object", ref this.process, () => this.process.Close()));
            sb.Append(CloseObjectAndIgnoreException2("host start event", ref this.waitForStart[HostInitializedIndex], () => this.waitForStart[HostInitializedIndex].Close()));
            sb.Append(CloseObjectAndIgnoreException2("host terminated event", ref this.waitForStart[HostTerminatedIndex], () => this.waitForStart[HostTerminatedIndex].Close()));

            // Status is Ok unless the host survived the kill; the collected text is the message in
            // both cases.
            var result = Result.CreateError(failed ? ResultStatus.UnexpectedFailure : ResultStatus.Ok, sb.ToString());

            if (result.Failed)
            {
                this.Log(result, "Closed automation client with error. ");
            }
            else
            {
                this.LogInfo("Closed automation client succesfully. ");
            }

            return result;
        }

        /// <summary>
        /// Returns a line of text describing a kill or its failure, or an empty string when there
        /// is no process or it has already exited. Exceptions from Refresh or Kill become text
        /// instead of propagating.
        /// </summary>
        private String KillHost()
        {
            try
            {
                if (this.process != null)
                {
                    this.process.Refresh();
                    if (!this.process.HasExited)
                    {
                        this.process.Kill();
                        return "Killed host process succesfully." + Environment.NewLine;
                    }
                }
            }
            catch (Exception ex)
            {
                return Format("Failed to kill host process. {0}{1}", ex.Message, Environment.NewLine);
            }
            return string.Empty;
        }

        #endregion

        #region Private methods shared by InProcess and OutOfProcess

        /// <summary>
        /// Parameterless callback used by the close helpers.
        /// </summary>
        private delegate void ExecuteInlinedDelegate();

        /// <summary>
        /// Wraps CloseObjectAndIgnoreException: returns empty text on success and the result's text
        /// on failure, ready for appending to a message.
        /// </summary>
        private static String CloseObjectAndIgnoreException2<T>(String objectName, ref T @object, ExecuteInlinedDelegate deleg) where T : class
        {
            var r = CloseObjectAndIgnoreException(objectName, ref @object, deleg);
            if(!r.Failed) return String.Empty;

            return r.ToString();
        }

        /// <summary>
        /// Runs the delegate only when the object is not null and turns any exception into an
        /// UnexpectedFailure result naming the object. In all cases it sets the referenced variable
        /// to null; passing a field by ref is what clears it on the client.
        /// </summary>
        private static Result CloseObjectAndIgnoreException<T>(String objectName, ref T @object, ExecuteInlinedDelegate deleg) where T:class
        {
            try
            {
                if (@object != null)
                {
                    deleg();
                }

                return Result.CreateOk();
            }
            catch (Exception ex)
            {
                return Result.CreateError(ResultStatus.UnexpectedFailure, "Closing '{0}' gave exception {1} {2}.\r\n", objectName, ex.GetType().Name, ex.Message);
            }
            finally
            {
                @object = null;
            }
        }

        /// <summary>
        /// Attached only during startup; it signals the wait so StartHost returns at once instead
        /// of waiting out the timeout.
        /// </summary>
        private void ProcessExitedAtStartup(Object sender, EventArgs e)
        {
            ((ManualResetEvent)this.waitForStart[HostTerminatedIndex]).Set();
        }

        /// <summary>
        /// Attached after a successful start; it only sets the flag, which queries and close then
        /// check.
        /// </summary>
        private void ProcessExitedDuringExecution(Object sender, EventArgs e)
        {
            this.unexpectedHostTermination = true;
        }

        /// <summary>
        /// Sends the ticket to the server's Open, which replies with an error string (empty on
        /// success) and names the configuration file it used. withTimeout true runs the call on a
        /// worker thread with a 30 s limit; false calls it directly.
        /// </summary>
        private Result<String> ExecOpen(Boolean withTimeout)
        {
            try
            {
                var ticketTransport = this.ticket.GetTransportFormat();
                var usedConfigurationFile = String.Empty;
                var result = this.ExecuteWithTimeout(withTimeout ? 30 : 0, () => this.iAutomationServer.Open(ticketTransport, out usedConfigurationFile));

                // A non-empty reply is an error message even when the call itself returned
                // normally.
                if (result.Failed || !String.IsNullOrWhiteSpace(result.ReturnValue))
                {
                    result = Result<String>.CreateError(ResultStatus.OperationFailed, result.ReturnValue);
                }
                else
                {
                    this.LogInfo("Using configuration file: "+usedConfigurationFile);
                }

                return result;
            }
            catch (Exception ex)
            {
                return this.Log(Result<String>.CreateError(ResultStatus.UnexpectedFailure, "Failed execute Open. " + ex));
            }
        }

        /// <summary>
        /// Lists the interface names the server offers, with a 30 s limit when withTimeout is true
        /// and a direct call otherwise.
        /// </summary>
        private Result<List<String>> ExecGetInterfaces(Boolean withTimeout)
        {
            try
            {
                return this.ExecuteWithTimeout(withTimeout ? 30 : 0, () => this.iAutomationServer.GetInterfaces());
            }
            catch (Exception ex)
            {
                return this.Log(Result<List<String>>.CreateError(ResultStatus.UnexpectedFailure, "Failed execute GetInterfaces. " + ex));
            }
        }

        /// <summary>
        /// Remote close with a 5 s limit when withTimeout is true, otherwise a direct call.
        /// </summary>
        private Result ExecClose(Boolean withTimeout)
        {
            try
            {
                return this.ExecuteWithTimeout(withTimeout ? 5 : 0, () => this.iAutomationServer.Close());
            }
            catch (Exception ex)
            {
                return this.Log(Result<String>.CreateError(ResultStatus.UnexpectedFailure,  "Failed execute Close. " + ex));
            }
        }

        /// <summary>
        /// A timeout of 0 seconds calls the delegate on the current thread and lets exceptions
        /// reach the caller. Otherwise the call runs on a new thread. If it does not finish within
        /// timeoutSeconds × 1000 ms, the thread is aborted and OperationFailed is returned. An
        /// exception caught on that thread becomes UnexpectedFailure; otherwise its value is
        /// returned as Ok.
        /// </summary>
        private Result<T> ExecuteWithTimeout<T>(Int32 timeoutSeconds, ExecuteInlinedDelegate<T> deleg)
        {
            if (timeoutSeconds == 0)
            {
                return Result<T>.CreateOk(deleg());
            }

            Exception exc = null;
            T returnValue = default;
            var t = new Thread(() => { try { returnValue = deleg(); } catch (Exception e) { exc = e; } });
            t.Start();

            // For example, 30 s becomes a 30,000 ms join.
            if (!t.Join(timeoutSeconds * 1000))
            {
                t.Abort();
                return Result<T>.CreateError(ResultStatus.OperationFailed, "Timeout, waited {0} seconds.", timeoutSeconds);
            }

            if (exc != null)
            {
                return Result<T>.CreateError(ResultStatus.UnexpectedFailure, exc.ToString());
            }

            return Result<T>.CreateOk(returnValue);
        }

        #endregion

        #region Helper methods

        /// <summary>
        /// Value-returning callback run by ExecuteWithTimeout.
        /// </summary>
        private delegate T ExecuteInlinedDelegate<out T>();

        private static String Format(String format, params Object[] args)
        {
            // A null or whitespace format yields an empty string, so a log with no prefix shows
            // just the result message. Text without arguments is taken as it is, so braces in it
            // stay.
            return !String.IsNullOrWhiteSpace(format)
                ? (args.Length == 0 ? format : String.Format(CultureInfo.InvariantCulture, format, args))
                : String.Empty;
        }

        private void Log(Boolean failed, String format, params Object[] args)
        {
            // The null-conditional call makes this a no-op when no handler is attached.
            this.Logger?.Invoke(this, new LogEventArgs(failed, AutomationClient.Format(format, args)));
        }

        /// <summary>
        /// The text is formatted here and passed on with no arguments, so Format returns it
        /// unchanged and braces that came from arguments are not parsed a second time.
        /// </summary>
        private void LogInfo(String format = null, params Object[] args)
        {
            if (this.Logger != null)
            {
                this.Log(failed: false, format: AutomationClient.Format(format, args));
            }
        }

        /// <summary>
        /// Puts the optional formatted text before the result's message, logs it as failed or not
        /// according to the result, and returns the same result so callers can log and return in
        /// one step.
        /// </summary>
        private Result Log(Result result, String format = null, params Object[] args)
        {
            if (this.Logger != null)
            {
                this.Log(failed: result.Failed, format: AutomationClient.Format(format, args) + result.Message);
            }

            return result;
        }

        /// <summary>
        /// Counterpart of the Result overload for typed results.
        /// </summary>
        private Result<T> Log<T>(Result<T> result, String format = null, params Object[] args)
        {
            if (this.Logger != null)
            {
                this.Log(failed: result.Failed, format: AutomationClient.Format(format, args) + result.Message);
            }

            return result;
        }

        #endregion

        #region Dispose pattern
        // Reference: https://msdn.microsoft.com/en-us/library/b1yfkh5e(v=vs.110).aspx

        /// <summary>
        /// Implements the Dispose pattern as documented by a reference at top-level of <see cref="AutomationClient" />.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(isDisposing: true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Implements the Dispose pattern and destructor as documented by a reference at top-level of <see cref="AutomationClient" />.
        /// </summary>
        ~AutomationClient()
        {
            // Runs only when Dispose was not called, and still closes an open hosting.
            this.Dispose(isDisposing: false);
        }

        /// <summary>
        /// Implements the Dispose pattern as documented by a reference at top-level of <see cref="AutomationClient" />.
        /// </summary>
        /// <param name="isDisposing">True when Dispose is invoked, false when destructor is invoked.</param>
        protected virtual void Dispose(Boolean isDisposing)
        {
            // Only an open client is closed, so disposing twice or disposing an unopened client
            // does nothing; Close resets HostingType to None.
            if (this.HostingType != HostingType.None)
            {
                this.Close();
            }
        }

        #endregion
    }
}
