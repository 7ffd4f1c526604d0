/*
 * Declares callback contracts for connection, blob, queue, request and table events, plus a
 * contract for a native provider and one for descriptive metadata. The event interfaces pass only
 * strings, numbers, bools and arrays of these. All five event sets share OnError and OnStatus. The
 * blob, queue and table sets also share header, redirect, cookie and SSL callbacks. Some
 * signatures still differ between sets, such as OnStatus and OnCookie, so a handler written for
 * one interface does not fit another unchanged.
 */
using nsoftware.core;
using nsoftware.core.j2cs;
using System;

namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    /// <summary>
    /// Status and log callbacks here carry only a message, with no code or level as in the blob and
    /// queue sets.
    /// </summary>
    internal interface IConnectionEvents
    {
        void OnDataIn(byte[] data);
        void OnText(String text);
        void OnError(int code, String description);
        void OnStatus(String message);
        void OnLog(String message);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    /// <summary>
    /// Native handles travel as IntPtr, a platform-sized pointer, through GetHandle and SetHandle.
    /// </summary>
    internal interface INativeProvider
    {
        void Initialize(ProviderOptions options);
        ProviderResult Open(String name, byte[] data);
        ProviderEntry[] FindEntries(String filter);
        System.IntPtr GetHandle();
        int GetStatus();
        String GetValue(String name, String defaultValue);
        bool Contains(String name);
        String Lookup(String name);
        ProviderStore OpenStore(String name, String password);
        String Compute(String algorithm, byte[] data);
        ProviderKey CreateKey(String algorithm, byte[] data);
        void Report(int code, byte[] data, String message);
        void Close();
        void SetHandle(System.IntPtr handle);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    /// <summary>
    /// Lets wrappers forward descriptive metadata from their info objects. When an object does not
    /// implement it, the wrappers fall back to no props and no serialization.
    /// </summary>
    internal interface IDescriptiveObject
    {
        String[] GetDescriptiveProps();
        bool GetShouldSerialize();
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface IBlobEvents
    {
        void OnError(int code, String description);
        void OnStatus(int code, String message);
        void OnHeader(String field, String value);
        /// <summary>
        /// bytesTransferred is a long, so totals beyond the int range fit, while percentDone is a
        /// plain int.
        /// </summary>
        void OnTransfer(int direction, long bytesTransferred, int percentDone, byte[] text);
        void OnLog(int level, String message);
        void OnStartTransfer(int direction);
        void OnEndTransfer(int direction);
        void OnRedirect(String location, int code, String text);
        /// <summary>
        /// Block offset and length are ints, unlike the long counts in OnTransfer and OnBlob.
        /// </summary>
        void OnBlock(String id, int offset, int length);
        void OnContainer(String name, String url, String lastModified, String etag);
        void OnCookie(String name, String value, String expires);
        void OnMetadata(String name, String value);
        /// <summary>
        /// Timestamps and the content hash arrive as strings; only contentLength is numeric.
        /// </summary>
        void OnBlob(String name, String url, String lastModified, String etag, String contentType, String contentEncoding, long contentLength, String contentLanguage, String contentHash, String leaseStatus, String blobType, String snapshot);
        void OnSSLStatus(String message);
        /// <summary>
        /// Accept is an array so the handler can write its decision back to the caller.
        /// </summary>
        void OnServerAuthentication(byte[] certEncoded, String subject, String issuer, String status, bool[] accept);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface IQueueEvents
    {
        void OnError(int code, String description);
        void OnStatus(int code, String message);
        void OnHeader(String field, String value);
        void OnTransfer(int direction, long bytesTransferred, int percentDone, byte[] text);
        void OnLog(int level, String message);
        void OnStartTransfer(int direction);
        void OnEndTransfer(int direction);
        void OnRedirect(String location, int code, String text);
        /// <summary>
        /// Queue message times are passed as strings, not parsed values.
        /// </summary>
        void OnMessage(String id, String text, String insertionTime, String expirationTime);
        void OnCookie(String name, String value, String expires);
        void OnSSLStatus(String message);
        /// <summary>
        /// This uses the same writable accept array as the blob version.
        /// </summary>
        void OnServerAuthentication(byte[] certEncoded, String subject, String issuer, String status, bool[] accept);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface IRequestEvents
    {
        /// <summary>
        /// Adds code and flags ints to the certificate data that OnServerAuthentication receives.
        /// </summary>
        void OnCertificate(byte[] certEncoded, String subject, String issuer, String status, int code, int flags);
        void OnServerAuthentication(byte[] certEncoded, String subject, String issuer, String status, bool[] accept);
        void OnError(int code, String description);
        void OnStatus(String message);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface ITableEvents
    {
        void OnError(int code, String description);
        /// <summary>
        /// The type parameter is declared as int, not as TEntityTypes.
        /// </summary>
        void OnProperty(String name, int type, String value);
        void OnStatus(int code, String message);
        void OnHeader(String field, String value);
        /// <summary>
        /// Accept is an array so the handler's answer can be written back to the caller.
        /// </summary>
        void OnConfirm(String text, bool[] accept);
        /// <summary>
        /// OnEntity, OnTable and OnItem each pass a more flag along with the item.
        /// </summary>
        void OnEntity(String partitionKey, String rowKey, String timestamp, String etag, String url, bool more);
        void OnRedirect(String location, int code, String text);
        void OnData(byte[] data);
        void OnSSLStatus(String message);
        void OnTable(String name, String url, String lastModified, bool more);
        void OnBegin(String name);
        void OnLog(int level, String message);
        /// <summary>
        /// Delivers all values for one name in a single String array.
        /// </summary>
        void OnValues(String name, String[] values);
        void OnEnd(String name);
        /// <summary>
        /// Takes one text string, while the blob and queue cookie callbacks split it into name,
        /// value and expiry.
        /// </summary>
        void OnCookie(String text);
        void OnNotice(String text);
        void OnMetadata(String name, String value);
        void OnItem(String name, String url, String lastModified, bool more);
        void OnAttribute(String name, String value);
    }
}
