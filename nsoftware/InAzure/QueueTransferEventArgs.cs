using System;
using nsoftware.InAzure;
using nsoftware.core.j2cs;
namespace nsoftware.InAzure {
    /// <summary>
    ///   The event arguments for QueueTransfer.
    /// </summary>
    public class QueueTransferEventArgs : EventArgs {

        /// <summary>
        ///   The transfer direction.  This will be 0 for download or 1 for upload.
        /// </summary>
        public int Direction { get { return _Direction; } }

        /// <summary>
        ///   The total number of bytes transferred thus far in the operation.
        /// </summary>
        public long BytesTransferred { get { return _BytesTransferred; } }

        /// <summary>
        ///   Unless the content length is unknown, this is the percent of the transfer operation completed.
        /// </summary>
        public int PercentDone { get { return _PercentDone; } }

        /// <summary>
        ///   This parameter contains a segment of data being transferred.
        /// </summary>
        public byte[] TextB { get { return _TextB; } }

        /// <summary>
        ///   This parameter contains a segment of data being transferred.
        /// </summary>
        public String Text { get { return ibz10a.a(TextB); } }

        /// <summary>
        /// Uses the same 0 download, 1 upload encoding as the start-transfer event.
        /// </summary>
        internal int _Direction = 0;
        /// <summary>
        /// A long counter, so transfers past 2 GB do not overflow; it is cumulative, not the size
        /// of this segment.
        /// </summary>
        internal long _BytesTransferred = 0;
        /// <summary>
        /// Not meaningful when the content length is unknown, so it should not be treated as a
        /// reliable completion signal.
        /// </summary>
        internal int _PercentDone = 0;
        /// <summary>
        /// Text converts this array again on each read.
        /// </summary>
        internal byte[] _TextB = null;

        public QueueTransferEventArgs() {
        }
    }
}
