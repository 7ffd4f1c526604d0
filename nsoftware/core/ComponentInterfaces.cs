/*
 * Declares internal contracts for components in this namespace: state and progress accessors, a
 * message queue with its pipe and listener, a text buffer, a content container and a set of
 * transfer callbacks. IMessageQueue ties several of them together, since SetPipe takes an IPipe
 * and SetListener takes an IListenerEvents. IComponentState, IWebProxySettings and
 * ITransferProgress build on ICallbackSource or IProgressSource from the companion declarations.
 * Only signatures appear here, so ordering and state rules rest with the implementing classes.
 */
namespace nsoftware.core
{
    #region interface IComponentState
    internal interface IComponentState : ICallbackSource , ibz10u
    {
        ibz10gs GetState();
    }

    #endregion

    #region interface IListenerEvents
    internal interface IListenerEvents
    {
        void OnMessage(string message);
        /// <summary>
        /// The accept parameter is an array, a reference type, so a handler can write into its
        /// elements and the caller sees the change, which a plain bool parameter would not allow.
        /// </summary>
        void OnServerCertificate(byte[] certificate, string fingerprint, string issuer, string status, bool[] accept);
    }
    #endregion

    #region interface IMessageQueue
    internal interface IMessageQueue
    {
        /// <summary>
        /// Push takes an ibz10a6 but Pop returns object, so callers of Pop must cast the result
        /// themselves.
        /// </summary>
        void Push(ibz10a6 block);

        object Pop();

        bool HasNext();

        void SetSource(string source);
        void SetTarget(string target);

        void SetAutoFlush(bool autoFlush);

        void SetEnabled(bool enabled);

        void SetPipe(IPipe pipe);

        int Read(byte[] buffer, int offset, int count);

        void Write(byte[] buffer, int offset, int count);

        /// <summary>
        /// WriteAt differs from Write only by the extra position argument.
        /// </summary>
        void WriteAt(byte[] buffer, int offset, int count, int position);

        void Close();

        void SetListener(IListenerEvents listener);
        void SetTag(object tag);
        void SetBlocking(bool blocking);
        void SetTimeout(int timeout);
        void SetContext(ibz10cu context);
    }
    #endregion

    #region interface IWebProxySettings
    internal interface IWebProxySettings : ICallbackSource , ibz10d 
    {
        ibz10gs BypassOnLocal();
    }
    #endregion

    #region interface ITransferProgress
    internal interface ITransferProgress : ibz10u, IProgressSource
    {
        ibz10gs TotalProgressPercent();
    }
    #endregion

    #region interface ISignal
    internal interface ISignal
    {
        void Signal(int value);
    }
    #endregion

    #region interface ITextBuffer
    internal interface ITextBuffer
    {
        void SetBlock(ibz10a6 block);
        
        ibz10a6 GetBlock();
        
        void SetText(string text);        
        
        void SetOffset(int offset);
        
        void SetCount(int count);
        
        void SetCapacity(int capacity);

        bool IsEmpty();
        
        bool IsFull();

        bool IsOpen();

        string GetText();

        int GetOffset();
        
        int GetCount();

        int GetCapacity();
    }
    #endregion

    #region delegate ObjectConverter
    /// <summary>
    /// Takes and returns object, so both the converter and its caller rely on casts that the
    /// compiler cannot check.
    /// </summary>
    internal delegate object ObjectConverter(object value);
    #endregion

    #region interface IContentContainer
    internal interface IContentContainer
    {
        void Append(byte[] data, bool final);
        void AppendText(string text, int index, string stopper);
        void Reset();
        void SetItem(int index, string value);

        void AddItem(int index, string value);
        void RemoveItem(int index, string value);
    }
    #endregion

    #region interface IPipe

    internal interface IPipe
    {
        /// <summary>
        /// Send returns an int while Receive returns nothing, so only the sending side reports a
        /// value back to its caller.
        /// </summary>
        int Send(byte[] buffer, int offset, int count);

        void Receive(byte[] buffer, int offset, int count, int granule, int flags);

        void Put(byte[] data);
        void Attach(ibz10eg target);
        void Flush();
        void SetEnabled(bool enabled);
        void Close();
    }

    #endregion

    #region interface ITransferEvents
    internal interface ITransferEvents
    {
        void OnError(int code, string description);
        /// <summary>
        /// bytesTransferred is a long, so running totals beyond the int range still fit, while
        /// percentDone stays an int.
        /// </summary>
        void OnTransfer(int direction, long bytesTransferred, int percentDone, byte[] text);
        void OnEnd(int code);
        void OnLog(string type, int level, string message);
        void OnEntry(string name, string path, string owner, string group, string permissions, int size, string time);
        void OnConnected(string message);
        void OnHeader(string field, string value);
        /// <summary>
        /// Has the same signature as IListenerEvents.OnServerCertificate and
        /// IEventSink.OnServerCertificate, so one public method in a class can satisfy all three
        /// interfaces.
        /// </summary>
        void OnServerCertificate(byte[] certificate, string fingerprint, string issuer, string status, bool[] accept);

        void OnWarning(int code, string description);
        void OnParameter(string name, string value);
        void OnNotice(int code, string description);
        void OnStart(int code);
        void OnProperty(string name, string value);
    }
    #endregion
}
