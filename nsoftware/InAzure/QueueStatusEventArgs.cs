using System;
using nsoftware.InAzure;
using nsoftware.core.j2cs;
namespace nsoftware.InAzure {
    /// <summary>
    ///   The event arguments for QueueStatus.
    /// </summary>
    public class QueueStatusEventArgs : EventArgs {

        /// <summary>
        ///   HTTP version sent by the server.
        /// </summary>
        /// <remarks>
        ///   HTTP version sent by the server.
        /// </remarks>
        public String HTTPVersion { get { return _HTTPVersion; } }

        /// <summary>
        ///   Status code returned by server.
        /// </summary>
        public int StatusCode { get { return _StatusCode; } }

        /// <summary>
        ///   Description of the status code.
        /// </summary>
        /// <remarks>
        ///   Description of the status code.
        /// </remarks>
        public String Description { get { return _Description; } }

        /// <summary>
        /// Handlers get these values read-only; they remain null or 0 until the component copies in
        /// the server's status line.
        /// </summary>
        internal String _HTTPVersion = null;
        /// <summary>
        /// Zero is not a valid HTTP status, so a value of 0 means the field was never set.
        /// </summary>
        internal int _StatusCode = 0;
        internal String _Description = null;

        public QueueStatusEventArgs() {
        }
    }
}
