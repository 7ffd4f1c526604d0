/*
 * Declares event sinks and accessor contracts: IEventSink, IAuthEventSink and IAgentEvents list
 * callbacks with plain parameters, while ICallbackSource, IProgressSource, IStatusSource and
 * IOAuthHooks expose accessors returning ibz10gs. IStatusSource joins ibz10d with IProgressSource,
 * and IOAuthHooks extends IStatusSource, so an IOAuthHooks implementer must also supply GetStatus
 * and GetProgress along with whatever ibz10d requires. StateValues is the only class and sets
 * three inherited values in its static constructor.
 */
namespace nsoftware.core
{
    #region interface IEventSink
    internal interface IEventSink
    {
        void OnError(int code, string description);
        void OnLog(string type, int level, string message);
        void OnWarning(int code, string description);
        void OnHeader(string field, string value);
        void OnRedirect(string location, bool[] accept);
        void OnStatus(string version, int code, string description);
        void OnData(byte[] data);
        void OnConnected(string message);
        void OnCookie(string name, string value, string domain, bool secure);
        void OnDisconnected(string message);
        void OnNotice(int code, string description);
        void OnList(string name, string[] values);
        void OnStart(string message);
        void OnEnd(string message);
        void OnRequest(string message);
        void OnParameter(string name, string value);
        void OnCredential(string user, string password, string domain, bool save);
        void OnProperty(string name, string value);
        void OnResponse(string message);
        void OnServerCertificate(byte[] certificate, string fingerprint, string issuer, string status, bool[] accept);
    }
    #endregion

    #region interface IMessage
    internal interface IMessage
    {
        byte[] GetBytes();
    }
    #endregion

    #region interface IAuthEventSink
    /// <summary>
    /// OnStart and OnEnd take an int here but a string in IEventSink, so a class implementing both
    /// interfaces needs two overloads of each.
    /// </summary>
    internal interface IAuthEventSink
    {
        void OnLog(string type, int level, string message);
        void OnError(int code, string description);

        void OnWarning(int code, string description);
        void OnStart(int code);

        void OnNotice(int code, string description);

        void OnTransfer(int direction, long bytesTransferred, int percentDone, byte[] text);
        
        void OnHeader(string field, string value);
        void OnEnd(int code);
        /// <summary>
        /// The accept parameter is an array, so a handler's writes to it reach the caller.
        /// </summary>
        void OnRedirect(string location, bool[] accept);
        /// <summary>
        /// handled is a plain bool passed by value, so setting it inside the handler does not reach
        /// the caller, unlike the accept array in OnRedirect.
        /// </summary>
        void OnAuthorization(string url, string code, string state, string error, string description, bool handled);
        void OnStatus(string version, int code, string description);
    }
    #endregion

    #region interface IProgressSource
    internal interface IProgressSource
    {
        ibz10gs GetProgress();
    }
    #endregion

    #region interface ICallbackSource
    internal interface ICallbackSource
    {
        ICallbackSet Callbacks();
    }
    #endregion

    #region interface ICallbackSet
    /// <summary>
    /// Reached through ICallbackSource.Callbacks, which IComponentState and IWebProxySettings
    /// inherit.
    /// </summary>
    internal interface ICallbackSet
    {
        ibz10gs SendCheck();

        ibz10gs ValidateServer();

        ibz10gs InstallHandler();
    }
    #endregion

    #region interface IOAuthHooks
    internal interface IOAuthHooks : IStatusSource
    {
        ibz10gs SkipBody();

        ibz10gs GetAccessTokenBefore();

        ibz10gs GetAccessTokenAfter();

        ibz10gs GetAuthorizationBefore();

        ibz10gs GetAuthorizationAfter();

        ibz10gs RefreshAccessTokenAfter();
    }
    #endregion

    #region interface IStatusSource
    internal interface IStatusSource : ibz10d, IProgressSource
    {
        ibz10gs GetStatus();
    }
    #endregion

    #region interface ITimeoutSource
    internal interface ITimeoutSource
    {
        /// <summary>
        /// Returns a long rather than the int taken by IMessageQueue.SetTimeout.
        /// </summary>
        long GetTimeout();
    }
    #endregion

    #region class StateValues
    /// <summary>
    /// a, b and c are not declared in this class, so they come from ibz10c7.
    /// </summary>
    internal class StateValues : ibz10c7
    {
        /// <summary>
        /// Runs once per application domain, before StateValues is first used, and assigns 0, 1 and
        /// 2 in that order.
        /// </summary>
        static StateValues()
        {
            a = 0;
            b = 1;
            c = 2;
        }
    }
    #endregion

    #region interface IAgentEvents
    /// <summary>
    /// All twelve members repeat IEventSink signatures exactly without inheriting from it, so a
    /// class implementing both interfaces satisfies each shared member with a single method.
    /// </summary>
    internal interface IAgentEvents
    {
        void OnData(byte[] data);
        void OnConnected(string message);
        void OnCookie(string name, string value, string domain, bool secure);
        void OnDisconnected(string message);
        void OnNotice(int code, string description);
        void OnList(string name, string[] values);
        void OnStart(string message);
        void OnEnd(string message);
        void OnRequest(string message);
        void OnParameter(string name, string value);
        void OnCredential(string user, string password, string domain, bool save);
        void OnProperty(string name, string value);
    }
    #endregion
}
