using System;
using nsoftware.InAzure;
using nsoftware.core.j2cs;
namespace nsoftware.InAzure {
    /// <summary>
    ///   The event arguments for QueueStartTransfer.
    /// </summary>
    public class QueueStartTransferEventArgs : EventArgs {

        /// <summary>
        ///   The transfer direction.  Can be 0 for Download or 1 for Upload.
        /// </summary>
        public int Direction { get { return _Direction; } }

        /// <summary>
        /// Defaults to 0, which the documented encoding reads as Download, so an unset value cannot
        /// be told from a real download.
        /// </summary>
        internal int _Direction = 0;

        public QueueStartTransferEventArgs() {
        }
    }
}
