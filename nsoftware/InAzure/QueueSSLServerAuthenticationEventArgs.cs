using System;
using nsoftware.InAzure;
using nsoftware.core.j2cs;
namespace nsoftware.InAzure {
    /// <summary>
    ///   The event arguments for QueueSSLServerAuthentication.
    /// </summary>
    public class QueueSSLServerAuthenticationEventArgs : EventArgs {

        /// <summary>
        ///   The DER-encoded certificate that the server presents during SSL authentication.
        /// </summary>

        public byte[] CertEncodedB { get { return _CertEncodedB; } }

        /// <summary>
        ///   The DER-encoded certificate that the server presents during SSL authentication.
        /// </summary>
        public String CertEncoded { get { return ibz10a.a(CertEncodedB); } }

        /// <summary>
        ///   The subject of the received certificate.
        /// </summary>
        public String CertSubject { get { return _CertSubject; } }

        /// <summary>
        ///   The issuer of the received certificate.
        /// </summary>
        public String CertIssuer { get { return _CertIssuer; } }

        /// <summary>
        ///   The status of the certificate validation.
        /// </summary>
        /// <remarks>
        ///   If the certificate is trusted, Status will be "OK".
        /// </remarks>
        public String Status { get { return _Status; } }

        /// <summary>
        ///   Accepts the connection if true, rejects if false.
        /// </summary>
        public bool Accept { get { return _Accept; } set { _Accept = value; } }

        /// <summary>
        /// The public properties only read these fields, so the component must fill them before
        /// raising the event; CertEncoded converts this array on every read rather than caching a
        /// string.
        /// </summary>
        internal byte[] _CertEncodedB = null;
        internal String _CertSubject = null;
        internal String _CertIssuer = null;
        internal String _Status = null;
        /// <summary>
        /// Starts false, so a handler that never sets Accept leaves the connection rejected; the
        /// component reads the value back after the handler returns.
        /// </summary>
        internal bool _Accept = false;

        /// <summary>
        /// Fields are set after construction, so a fresh instance reports null certificate data and
        /// a rejected connection.
        /// </summary>
        public QueueSSLServerAuthenticationEventArgs() {
        }
    }
}
