/*
 * Detects a remote server's version by probing fixed HTTP and HTTPS endpoints in a set order.
 * GetVersion chains the probes and returns the first result that did not fail. Each probe builds
 * its URI with CreateUri, posts an empty body through CallAndGetResponseText, retries once, and
 * parses the reply with a parser suited to that response. FitLastExecutedMethod is overwritten
 * before each step, so afterwards it names the last step tried; because it is static, all callers
 * share it.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.RegularExpressions;

using MELSALIO.WorkStation.Automation.Interface.V0.Entities;

namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    internal static class ServerVersion
    {
        [SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal static string FitLastExecutedMethod { get; set; }
        
        /// <summary>
        /// The order is /prelogin-info/ over HTTP then HTTPS, then /vp/GetChallenge over HTTP then
        /// HTTPS, then TalmeTec190Compatible with no scheme preference, whose result is returned
        /// even if it failed. CreateUri runs outside the probes' exception handling, so an address
        /// that cannot be parsed throws ArgumentException from here.
        /// </summary>
        internal static Result<Version> GetVersion(string ipAddress)
        {
            FitLastExecutedMethod = string.Empty;
            FitLastExecutedMethod = "TalmeTec200Compatible(HTTP)";
            var result = TalmeTec200Compatible(true, ipAddress); //looks like HTTP is not working with TalmeTec200.
            if(!result.Failed) return result;

            FitLastExecutedMethod = "TalmeTec200Compatible(HTTPS)";
            result = TalmeTec200Compatible(false, ipAddress);
            if (!result.Failed) return result;

            FitLastExecutedMethod = "TalmeTec170Compatible(HTTP)";
            result = TalmeTec170Compatible(true, ipAddress); //looks like it already does TalmeTec180Compatible(true, ...); when server is TalmeTec170
            if (!result.Failed) return result;

            FitLastExecutedMethod = "TalmeTec170Compatible(HTTPS)";
            result = TalmeTec170Compatible(false, ipAddress);
            if (!result.Failed) return result;

            return TalmeTec190Compatible(null, ipAddress);
        }

        /// <summary>
        /// A transport failure, after one retry, maps to CannotDetectVersion; a reply that holds no
        /// parsable version maps to OperationFailed.
        /// </summary>
        internal static Result<Version> TalmeTec200Compatible(bool useHttp, string ipAddress)
        {
            var uri = CreateUri(useHttp, ipAddress, "/prelogin-info/");
            var response = CallAndGetResponseText(uri);
            if (response.Failed) response = CallAndGetResponseText(uri);
            if (response.Failed) return Result<Version>.CreateError(ResultStatus.CannotDetectVersion, response.Message);
            var version = TryParseResponse200(response.ReturnValue);
            if (version != null) return Result<Version>.CreateOk(version);
            return Result<Version>.CreateError(ResultStatus.OperationFailed, "Cannot determine server version. Response was insufficient when using url '{0}'.", uri.AbsoluteUri);
        }

        public static Version TryParseResponse200(string response)
        {
            var sections = response?.Split(new[] { '\'', ':', ',', '{', '}' }, StringSplitOptions.RemoveEmptyEntries);
            if (sections == null || sections.Length == 0) return null;
            for (var index = 0; index < sections.Length - 1; index++)
            {
                if (sections[index].Trim() != "InternalVersion") continue;
                if (index + 1 >= sections.Length) continue;
                if (TryParseSection(sections, index, out var version))
                    return version;
            }
            return null;
        }

        /// <summary>
        /// Saves five process-wide ServicePointManager settings and switches to TLS 1.2 with
        /// revocation checking, no 100-continue, no Nagle and a connection limit of 10. It restores
        /// the saved values in finally, even if a probe throws; other requests in the process see
        /// the changed values meanwhile. A null useHttp tries HTTPS, then HTTP only if HTTPS
        /// failed; true tries only HTTP, and false only HTTPS.
        /// </summary>
        private static Result<Version> TalmeTec190Compatible(bool? useHttp, string ipAddress)
        {
            var expect100 = ServicePointManager.Expect100Continue;
            var connectionLimit = ServicePointManager.DefaultConnectionLimit;
            var useNagle = ServicePointManager.UseNagleAlgorithm;
            var securityProtocol = ServicePointManager.SecurityProtocol;
            var revoke = ServicePointManager.CheckCertificateRevocationList;
            try
            {
                FitLastExecutedMethod = "TalmeTec190Compatible(setup)";
                ServicePointManager.Expect100Continue = false;
                ServicePointManager.DefaultConnectionLimit = 10;
                ServicePointManager.UseNagleAlgorithm = false;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                ServicePointManager.CheckCertificateRevocationList = true;
                var result = Result<Version>.CreateError(ResultStatus.CannotDetectVersion, string.Empty);
                if (useHttp == null || !useHttp.Value)
                {
                    FitLastExecutedMethod = "TalmeTec190Compatible(HTTPS)";
                    result = TalmeTec170Compatible(false, ipAddress);
                }
                if ((useHttp == null && result.Failed) || (useHttp != null && useHttp.Value))
                {
                    FitLastExecutedMethod = "TalmeTec190Compatible(HTTP)";
                    result = TalmeTec170Compatible(true, ipAddress);
                }
                return result;
            }
            finally
            {
                ServicePointManager.Expect100Continue = expect100;
                ServicePointManager.DefaultConnectionLimit = connectionLimit;
                ServicePointManager.UseNagleAlgorithm = useNagle;
                ServicePointManager.SecurityProtocol = securityProtocol;
                ServicePointManager.CheckCertificateRevocationList = revoke;
            }
        }

        /// <summary>
        /// Uses the same retry and error mapping as TalmeTec200Compatible, but against
        /// /vp/GetChallenge.
        /// </summary>
        internal static Result<Version> TalmeTec170Compatible(bool useHttp, string ipAddress)
        {
            var uri = CreateUri(useHttp, ipAddress, "/vp/GetChallenge");
            var response = CallAndGetResponseText(uri);
            if (response.Failed) response = CallAndGetResponseText(uri);
            if (response.Failed) return Result<Version>.CreateError(ResultStatus.CannotDetectVersion, response.Message);
            var version = TryParseResponse170(response.ReturnValue);
            if (version != null) return Result<Version>.CreateOk(version);
            return Result<Version>.CreateError(ResultStatus.OperationFailed, "Cannot determine server version. Response was insufficient when using url '{0}'.", uri.AbsoluteUri);
        }

        /// <summary>
        /// Tries upper-case V first and then lower-case v, because the comparison is
        /// case-sensitive.
        /// </summary>
        internal static Version TryParseResponse170(string response)
        {
            return TryParseResponse170(response, "V") ?? TryParseResponse170(response, "v");
        }

        internal static Version TryParseResponse170(string response, string parameterName)
        {
            for (int scan = 0; scan >= 0 && scan < response.Length; scan++)
            {
                var ix = response.IndexOf(parameterName, scan, StringComparison.InvariantCulture);
                if (ix == 0 || (ix > 0 && response[ix - 1] == ' '))
                {
                    var equals = response.IndexOf("=", ix + 1, StringComparison.InvariantCulture);
                    if (equals > ix && response.Substring(ix + 1, equals - ix - 1).Trim() == string.Empty)
                    {
                        var parts = response.Substring(equals + 1).Split(new[] {'.', ' '}, StringSplitOptions.RemoveEmptyEntries);
                        if (parts.Length >= 4)
                        {
                            if (int.TryParse(parts[0], NumberStyles.Integer, CultureInfo.InvariantCulture, out var major)
                                && int.TryParse(parts[1], NumberStyles.Integer, CultureInfo.InvariantCulture, out var minor)
                                && int.TryParse(parts[2], NumberStyles.Integer, CultureInfo.InvariantCulture, out var build)
                                && major > 0
                                )
                            {
                                if (!int.TryParse(parts[3], NumberStyles.Integer, CultureInfo.InvariantCulture, out var revision))
                                    revision = 0;
                                return new Version(major, minor, build, revision);
                            }
                        }
                        break;
                    }
                }
            }
            return null;
        }

        internal static Uri ParseIpAddress(string scheme, string ipAddress)
        {
            return ParseIpAddress(scheme, ipAddress, out var _);
        }

        internal static Uri ParseIpAddress(string scheme, string ipAddress, out bool portWasSpecified)
        {
            portWasSpecified = false;
            if (String.IsNullOrWhiteSpace(ipAddress))
                return null;

            var regex = new Regex(@"^([^:]*://)*(?<host>[^:/]*)(:(?<port>[^/]*))*.*$");
            var match = regex.Match(ipAddress);
            if (!match.Success)
                return null;
            var hostName = match.Result("${host}").Trim();
            var portText = match.Result("${port}").Trim();
            if(hostName.Length == 0)
                return null;

            if(portText.Length == 0)
                return new UriBuilder(scheme, hostName).Uri;

            if (int.TryParse(portText, NumberStyles.Integer, CultureInfo.InvariantCulture, out var port))
            {
                portWasSpecified = true;
                return new UriBuilder(scheme, hostName, port).Uri;
            }

            return null;
        }

        private static Uri CreateUri(bool useHttp, string ipAddress, string subAddress)
        {
            var baseAddress = ParseIpAddress(useHttp ? Uri.UriSchemeHttp : Uri.UriSchemeHttps, ipAddress, out var portWasSpecified);
            if (baseAddress == null)
                throw new ArgumentException("Failed to parse given ip-address.", nameof(ipAddress));
            if (!portWasSpecified)
                baseAddress = new Uri($"{(useHttp ? Uri.UriSchemeHttp : Uri.UriSchemeHttps)}://{baseAddress.Host}:{(useHttp ? "80" : "443")}");
            return new Uri(baseAddress, subAddress);
        }

        /// <summary>
        /// Sends a POST with an empty body, a fresh cookie container, no keep-alive and a
        /// 100-second timeout. It reads at most 8192 bytes of the reply as UTF-8, so a longer reply
        /// is cut off. Any exception, including HTTP error statuses raised by GetResponse, becomes
        /// UnexpectedFailure with the exception text. An empty or whitespace-only reply becomes
        /// OperationFailed.
        /// </summary>
        private static Result<string> CallAndGetResponseText(Uri uri)
        {
            try
            {
                var request = (HttpWebRequest)WebRequest.Create(uri);
                request.Method = "POST";
                request.ContentType = "application/octet-stream";
                request.ContentLength = 0;
                request.ConnectionGroupName = "csp";
                request.CookieContainer = new CookieContainer();
                request.Timeout = 100000;
                request.KeepAlive = false;
                request.AllowWriteStreamBuffering = false;
#pragma warning disable S4423
                var buffer = new byte[8192];
#pragma warning restore S4423
                var length = 0;
                using (var requestStream = request.GetRequestStream())
                {
                    requestStream.Write(buffer, 0, 0);
                }
                using (var response = request.GetResponse())
                {
                    using (var responseStream = response.GetResponseStream())
                    {
                        if (responseStream != null)
                        {
                            // The loop reads until the stream returns 0 or the buffer is full.
                            // Because read starts at -1, the body runs at least once, and length
                            // adds each chunk's size only after that chunk is read.
                            for (int read = -1; read != 0 && length < buffer.Length; length += read)
                            {
                                read = responseStream.Read(buffer, length, buffer.Length - length);
                            }
                        }
                    }
                }
                if (length > 0)
                {
                    var result = Encoding.UTF8.GetString(buffer, 0, length);
                    if (!String.IsNullOrWhiteSpace(result))
                        return Result<string>.CreateOk(result);
                }
#pragma warning disable S1135
                return Result<string>.CreateError(ResultStatus.OperationFailed, "Cannot determine server version. Response was insufficient when using url '{0}'.", uri.AbsoluteUri);
#pragma warning restore S1135
            }
            catch (Exception e)
            {
                return Result<string>.CreateError(ResultStatus.UnexpectedFailure, e.ToString());
            }
        }

        private static bool TryParseSection(string[] sections, int index, out Version version)
        {
            var p = (answer: (Version)null, parts: sections[index + 1].Trim().Split(new[] {'.'}, StringSplitOptions.RemoveEmptyEntries));
            if (ParsePart(0, out var major, ref p) && ParsePart(1, out var minor, ref p))
            {
                if (ParsePart(2, out var build, ref p))
                    p.answer = ParsePart(3, out var revision, ref p) ? new Version(major, minor, build, revision) : new Version(major, minor, build, 0);
                else
                    p.answer = new Version(major, minor, 0, 0);
            }
            version = p.answer;
            return version != null;
        }

        /// <summary>
        /// Sets value to 0 and returns false when the part is missing or is not an integer.
        /// </summary>
        private static bool ParsePart(int part, out int value, ref (Version answer, string[] parts) s)
        {
            if (s.parts.Length > part && int.TryParse(s.parts[part], NumberStyles.Integer, CultureInfo.InvariantCulture, out value))
                return true;
            value = 0;
            return false;
        }
    }
}
