using System;
using nsoftware.InAzure;
using nsoftware.core.j2cs;
namespace nsoftware.InAzure {
    /// <summary>
    ///   The event arguments for QueueSSLStatus.
    /// </summary>
    public class QueueSSLStatusEventArgs : EventArgs {

        /// <summary>
        ///   This parameter contains the returned status message.
        /// </summary>
        public String Message { get { return _Message; } }

        /// <summary>
        /// Stays null until the component assigns it, since the property has no setter.
        /// </summary>
        internal String _Message = null;

        public QueueSSLStatusEventArgs() {
        }
    }
}
