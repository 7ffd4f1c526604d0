/*
 * Wraps an Azure Table storage client in an ASP.NET server control. The constructor builds an
 * AzureTableClient, seeds its settings and runs a license check. After that, most public
 * properties and methods forward to the client held in obj. Client failures arrive as ibz10eg, and
 * setters and methods rethrow them as InAzureTableException, while getters pass values straight
 * through. The client reports back through the explicit ibz10bj members, which raise the matching
 * public events. Each public method runs a one-time check, guarded by rtk_pass, before its first
 * forwarded call.
 */
namespace nsoftware.InAzure {
  #region Imports

  using System;
  using System.Threading;
  using System.ComponentModel;
  using System.ComponentModel.Design;

  using nsoftware;
  using nsoftware.core;
  using nsoftware.InAzure;
  #endregion
  
  
  /// <summary>
  /// DefaultEvent picks the event a designer opens by default. LicenseProviderAttribute makes
  /// LicenseManager.Validate for this type use the TableExtraValues provider.
  /// </summary>
  [DefaultEvent("OnTransfer")]
  [LicenseProviderAttribute(typeof(TableExtraValues))]
  public class Table : System.Web.UI.Control, ibz10bj {
    /// <summary>
    /// This object is passed to both LicenseManager.LockContext and UnlockContext in the
    /// constructor. The same object must be used for both calls, or the unlock throws.
    /// </summary>
    private static readonly object licenseManagerLock = new object();

    // member variables
    internal AzureTableClient obj;  // The base object.
    /// <summary>
    /// Holds the runtime key given to the constructor or to RuntimeLicense, or fetched lazily by
    /// the RuntimeLicense getter. While rtk_pass is false, each public method passes it to
    /// ibz10f3.a.
    /// </summary>
    private string rtk;
    /// <summary>
    /// Set only by the last constructor branch; MyDispose disposes it and clears it.
    /// </summary>
    private License license;
    /// <summary>
    /// Used only by Render. {0} receives the control's ToString(), {1} its ID and {2} a fixed line
    /// of text.
    /// </summary>
    private static string aspxRenderTemplate = "<div style='display:inline-block;padding:4px;font:messagebox;color:buttontext;background-color:buttonface;border:solid 1px;border-color:buttonhighlight buttonshadow buttonshadow buttonhighlight;white-space:nowrap;'><b>{0}</b> - {1}<br>{2}</div>";

    /// <summary>
    /// Kept apart from GetHttpContext so that the System.Web.HttpContext access sits in its own
    /// call, and the caller's try catches whatever that call raises.
    /// </summary>
    private static object GetHttpContextBase() { 
      return System.Web.HttpContext.Current; 
    }

    /// <summary>
    /// Returns the current request context, or null when there is none or when reading it throws
    /// for any reason. This lets the constructor test for a web request without failing.
    /// </summary>
    private static object GetHttpContext() { 
      try { 
        return GetHttpContextBase(); 
      } catch { 
        return null; 
      }
    }

    #region Initialization

    /// <summary>
    /// The three shorter constructors chain to the two-argument constructor, passing null for each
    /// missing argument.
    /// </summary>
    public Table()
      : this(null, null) {
    }

    public Table(string rtk)
      : this(null, rtk) {
    }
    
    public Table(IContainer container)
      : this(container, null) {
    }

    /// <summary>
    /// While this is false, each public method calls ibz10f3.a(13, typeof(Table), rtk) before
    /// forwarding and then sets it, so later calls skip that step. The constructor sets it only on
    /// its first two license paths.
    /// </summary>
    private bool rtk_pass = false;
    public Table(IContainer container, string rtk) {
      // Registering with a container lets that container dispose this control along with its other
      // components.
      if (container != null) {
        container.Add(this);
      }
      // The string and timeout values match the DefaultValue attributes of the properties whose
      // setters use the same client members: q for AccessKey, s for Account, f for IfMatch,
      // c(string) for TableName and b0 for Timeout. g is also FollowRedirects' setter. An ibz10eg
      // from any call is swallowed, and the calls after it in this block are skipped.
      try {
        obj = new AzureTableClient(this, this);
        obj.q("");
        obj.s("");
        obj.g(0);
        obj.f("");
        obj.c("");
        obj.b0(60);
      } catch (ibz10eg) {
      }
      // There are four exclusive paths. When ibz10a3.a() returns true, nothing more runs. A
      // non-null rtk is stored and handed to ibz10f3.a. Inside a web request at run time,
      // validation runs under a temporary context. Otherwise LicenseManager.Validate runs
      // directly.
      if (ibz10a3.a()) {
         rtk_pass = true;
      }else if ((rtk != null)) {
        this.rtk = rtk;
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      } else if ((GetHttpContext() != null) && (LicenseManager.CurrentContext.UsageMode == LicenseUsageMode.Runtime)) {
        // Locking on the LicenseManager type serializes this context swap across threads in the
        // process. LockContext then stops other code from replacing CurrentContext until
        // UnlockContext is called.
        lock (typeof(LicenseManager)) {
          LicenseContext licenseContext = LicenseManager.CurrentContext;
          try {
            // Validation here runs under an ibz10ag context. The returned License is not stored,
            // so license stays null and MyDispose has nothing to release on this path.
            LicenseManager.CurrentContext = new ibz10ag();
            LicenseManager.LockContext(licenseManagerLock);
            LicenseManager.Validate(typeof(Table), this);
          } catch (Exception) {
          } finally {
            // The unlock must come before the saved context is restored, because CurrentContext
            // cannot be assigned while the context is locked.
            LicenseManager.UnlockContext(licenseManagerLock); 
            LicenseManager.CurrentContext = licenseContext;
          }
        }
      } else {
        // Reached outside a web request or at design time. A validation failure propagates out of
        // the constructor, and the returned License is kept until MyDispose.
        license = LicenseManager.Validate(typeof(Table), this);
      }
    }

    /// <summary>
    /// MyDispose runs inside the try, so base.Dispose in the finally still runs if releasing the
    /// license or the client throws.
    /// </summary>
    public override void Dispose() {
      try {
        MyDispose();
      } finally {
        base.Dispose();
      }
    }


    [Browsable(false)]
    [Category("Table")]
    [DefaultValue("")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    [Description("Runtime license key (derived automatically from the development license).")]
    public string RuntimeLicense {
      get {
        // An empty or null key triggers one lookup through ibz10f3.a, and the result is cached in
        // rtk; the ref code it returns is ignored. Any exception leaves rtk as it was, and the
        // getter then returns "" instead of null.
        if ((rtk == null) || (rtk.Length <= 0)) {
          try {
            int code = 0;
            rtk = ibz10f3.a(13, typeof(Table), ref code);
          } catch (Exception) { }
        }
        return (rtk == null)? "" : rtk;
      }
      // Null and "" leave the stored key unchanged. "-" clears it: the length test first stores
      // "-", then the equality test replaces it with null. The next read therefore repeats the
      // lookup and yields its result, or "".
      set {
        if ((value != null) && (value.Length > 0))
          rtk = value;
        if (value == "-")
          rtk = null;
      }
    }

    #endregion

    #region Methods

    /// <summary>
    /// Writes the placeholder box only when there is no HttpContext, as in a designer. During a
    /// request the control renders nothing, and base.Render is never called.
    /// </summary>
    protected override void Render(System.Web.UI.HtmlTextWriter output) {
      if(System.Web.HttpContext.Current == null) {
        output.Write(String.Format(aspxRenderTemplate, this, ID, "Azure Integrator from /n software - <a href='http://www.nsoftware.com/'>www.nsoftware.com</a>."));
      }
    }

    #endregion Methods

    #region About


    [DefaultValue("Azure Integrator - www.nsoftware.com")]
    [Description("Information about the component. Click to visit the product web page.")]
    [Editor(typeof(nsoftware.InAzure.AboutTableTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [ParenthesizePropertyName(true)]
    public string About {
      // The setter discards its value, so the getter always returns this same fixed text.
      get { return "Azure Integrator [Build 4500]"; }
      set { }
    }
    #endregion
    #region Events


    #region OnConnected
    public delegate void OnConnectedHandler(object sender, TableConnectedEventArgs e);
    [Description("Fired immediately after a connection completes (or fails).")]
    public event OnConnectedHandler OnConnected;
    /// <summary>
    /// Each ibz10bj member is called by the client and does nothing when no handler is attached.
    /// Otherwise it copies its arguments into a new event-args object and raises the event. If a
    /// handler throws, the exception is wrapped as an ibz10eg with code -1 and "External
    /// application error: " plus its message. That wrapper is raised through OnError when OnError
    /// has handlers, and then passed to the client's d method.
    /// </summary>
    void ibz10bj.a(int statusCode, string description) {
      if (OnConnected != null) {
        TableConnectedEventArgs e = new TableConnectedEventArgs();
        e._StatusCode = statusCode;
        e._Description = description;
        try {
          OnConnected(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnDisconnected
    public delegate void OnDisconnectedHandler(object sender, TableDisconnectedEventArgs e);
    [Description("Fired when a connection is closed.")]
    public event OnDisconnectedHandler OnDisconnected;
    /// <summary>
    /// The interface tells the (int, string) members apart only by name: a raises OnConnected, b
    /// raises OnDisconnected and c raises OnError.
    /// </summary>
    void ibz10bj.b(int statusCode, string description) {
      if (OnDisconnected != null) {
        TableDisconnectedEventArgs e = new TableDisconnectedEventArgs();
        e._StatusCode = statusCode;
        e._Description = description;
        try {
          OnDisconnected(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnEndTransfer
    public delegate void OnEndTransferHandler(object sender, TableEndTransferEventArgs e);
    [Description("Fired when a document finishes transferring.")]
    public event OnEndTransferHandler OnEndTransfer;
    /// <summary>
    /// b(int) raises OnEndTransfer and a(int) raises OnStartTransfer, so swapping the names would
    /// swap the two events.
    /// </summary>
    void ibz10bj.b(int direction) {
      if (OnEndTransfer != null) {
        TableEndTransferEventArgs e = new TableEndTransferEventArgs();
        e._Direction = direction;
        try {
          OnEndTransfer(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnEntityList
    public delegate void OnEntityListHandler(object sender, TableEntityListEventArgs e);
    [Description("Fired for every entity when ListEntities is called.")]
    public event OnEntityListHandler OnEntityList;
    /// <summary>
    /// The four-string overload raises OnEntityList, and the three-string overload further down
    /// raises OnTableList. The argument count is what selects the event.
    /// </summary>
    void ibz10bj.a(String partitionKey, String rowKey, String URL, String lastModified) {
      if (OnEntityList != null) {
        TableEntityListEventArgs e = new TableEntityListEventArgs();
        e._PartitionKey = partitionKey;
        e._RowKey = rowKey;
        e._URL = URL;
        e._LastModified = lastModified;
        try {
          OnEntityList(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnError
    public delegate void OnErrorHandler(object sender, TableErrorEventArgs e);
    [Description("Information about errors during data delivery.")]
    public event OnErrorHandler OnError;
    /// <summary>
    /// Unlike the other dispatchers, a throwing OnError handler is not reported to OnError again,
    /// which keeps a failing error handler from re-entering itself. The wrapped exception still
    /// goes to the client's d method.
    /// </summary>
    void ibz10bj.c(int errorCode, string description) {
      if (OnError != null) {
        TableErrorEventArgs e = new TableErrorEventArgs();
        e._ErrorCode = errorCode;
        e._Description = description;
        try {
          OnError(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnHeader
    public delegate void OnHeaderHandler(object sender, TableHeaderEventArgs e);
    [Description("Fired every time a header line comes in.")]
    public event OnHeaderHandler OnHeader;
    void ibz10bj.a(String field, String value) {
      if (OnHeader != null) {
        TableHeaderEventArgs e = new TableHeaderEventArgs();
        e._Field = field;
        e._Value = value;
        try {
          OnHeader(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnSSLServerAuthentication
    public delegate void OnSSLServerAuthenticationHandler(object sender, TableSSLServerAuthenticationEventArgs e);
    [Description("Fired after the server presents its certificate to the client.")]
    public event OnSSLServerAuthenticationHandler OnSSLServerAuthentication;
    void ibz10bj.a(byte[] certEncoded, string certSubject, string certIssuer, string status, bool[] accept) {
      if (OnSSLServerAuthentication != null) {
        TableSSLServerAuthenticationEventArgs e = new TableSSLServerAuthenticationEventArgs();
        e._CertEncodedB = certEncoded;
        e._CertSubject = certSubject;
        e._CertIssuer = certIssuer;
        e._Status = status;
        // accept is a one-element array used as an in-out flag. Handlers start from the client's
        // value and may change it on the args object.
        e._Accept = accept[0];
        try {
          OnSSLServerAuthentication(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
        // This write-back follows the catch, so it runs even when a handler threw, and a change
        // made before the throw still counts. With no handlers attached, accept[0] keeps the
        // client's value.
        accept[0] = e._Accept;
      }
    }

    #endregion

    #region OnSSLStatus
    public delegate void OnSSLStatusHandler(object sender, TableSSLStatusEventArgs e);
    [Description("Shows the progress of the secure connection.")]
    public event OnSSLStatusHandler OnSSLStatus;
    void ibz10bj.a(String message) {
      if (OnSSLStatus != null) {
        TableSSLStatusEventArgs e = new TableSSLStatusEventArgs();
        e._Message = message;
        try {
          OnSSLStatus(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnStartTransfer
    public delegate void OnStartTransferHandler(object sender, TableStartTransferEventArgs e);
    [Description("Fired when a document starts transferring (after the headers).")]
    public event OnStartTransferHandler OnStartTransfer;
    void ibz10bj.a(int direction) {
      if (OnStartTransfer != null) {
        TableStartTransferEventArgs e = new TableStartTransferEventArgs();
        e._Direction = direction;
        try {
          OnStartTransfer(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnStatus
    public delegate void OnStatusHandler(object sender, TableStatusEventArgs e);
    [Description("Fired when the HTTP status line is received from the server.")]
    public event OnStatusHandler OnStatus;
    void ibz10bj.a(String HTTPVersion, int statusCode, string description) {
      if (OnStatus != null) {
        TableStatusEventArgs e = new TableStatusEventArgs();
        e._HTTPVersion = HTTPVersion;
        e._StatusCode = statusCode;
        e._Description = description;
        try {
          OnStatus(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnTableList
    public delegate void OnTableListHandler(object sender, TableTableListEventArgs e);
    [Description("Fired for every table when ListTables is called.")]
    public event OnTableListHandler OnTableList;
    void ibz10bj.a(String name, String URL, String lastModified) {
      if (OnTableList != null) {
        TableTableListEventArgs e = new TableTableListEventArgs();
        e._Name = name;
        e._URL = URL;
        e._LastModified = lastModified;
        try {
          OnTableList(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion

    #region OnTransfer
    public delegate void OnTransferHandler(object sender, TableTransferEventArgs e);
    [Description("Fired while a document transfers (delivers document).")]
    public event OnTransferHandler OnTransfer;
    void ibz10bj.a(int direction, long bytesTransferred, int percentDone, byte[] text) {
      if (OnTransfer != null) {
        TableTransferEventArgs e = new TableTransferEventArgs();
        e._Direction = direction;
        // bytesTransferred is a long, so counts beyond the int range pass through unchanged;
        // percentDone stays an int.
        e._BytesTransferred = bytesTransferred;
        e._PercentDone = percentDone;
        e._TextB = text;
        try {
          OnTransfer(this, e);
        } catch (Exception ex) {
          ibz10eg ecep = new ibz10eg(ex, -1, "External application error: " + ex.Message);
          if (OnError != null) {
            TableErrorEventArgs expe = new TableErrorEventArgs();
            expe._ErrorCode = ecep.a();
            expe._Description = ecep.b();
            OnError(this, expe);
          }
          ((ibz10a3)obj).d(ecep);
        }
      }
    }

    #endregion
    #region SyncRoot
    /// <summary>
    ///   Gets or sets an object that can be used to synchronize access to this component.
    /// </summary>
    [Browsable(false)]
    [Description("Gets or sets an object that can be used to synchronize access to this component.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public object SyncRoot {
      // Both accessors go straight to the client, so this control itself holds no synchronization
      // object.
      get { return obj.dw(); }
      set { ((ibz10a3)obj).f(value); }
    }

    #endregion

    #endregion

    #region Runtime Props
    #region AccessKey

    [Category("Table")]
    [DefaultValue("")]
    [Description("The Windows Azure access key.")]
    [Browsable(true)]
    public string AccessKey {
      get {
        return obj.an();
      }
      // As in every settable property below, only the setter converts ibz10eg into
      // InAzureTableException. Getters let any client exception pass unchanged.
      set {
           
        try { obj.q(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //AccessKey

    #endregion

    #region Account

    [Category("Table")]
    [DefaultValue("")]
    [Description("The Windows Azure storage account name.")]
    [Browsable(true)]
    public string Account {
      get {
        return obj.ah();
      }
      set {
           
        // s(string) here is a different member from the parameterless s() read by EntityETag.
        // Client overloads are distinguished only by their argument types.
        try { obj.s(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //Account

    #endregion


    #region Connected
    [Category("Table")]
    [DefaultValue(false)]
    [Description("Shows whether the component is connected.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public bool Connected {
      get {
        return obj.c4();
      }
      // Connection state can be written as well as read. Writes go to n(bool), which is separate
      // from the parameterless n() called by ListEntities.
      set {
        try { obj.n(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //Connected
    #endregion

    #region EntityCount
    [Category("Table")]
    [DefaultValue(0)]
    [Description("Returns the number of entities in the response from the server.")]
    [ReadOnly(true)]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public int EntityCount {
      // Read-only and unwrapped, so a client exception surfaces here as-is.
      get { return obj.h(); }
    } //EntityCount
    #endregion

    #region EntityETag
    /// <summary>
    /// None of the Entity* getters takes an index argument. Each returns whatever the client
    /// currently holds; EntityIndex is the only member here that writes an index to the client.
    /// </summary>
    [Category("Table")]
    [DefaultValue("")]
    [Description("Gets the etag of the current entity.")]
    [ReadOnly(true)]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string EntityETag {
      get {
        return obj.s();
      }
    } //EntityETag
    #endregion

    #region EntityIndex
    [Category("Table")]
    [DefaultValue(0)]
    [Description("Indicates the index of the current entity.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public int EntityIndex {
      get {
        return obj.u();
      }
      set {
        // a(int) is a different overload from the a(...) calls used by the Proxy setter and
        // AddEntityProperty.
        try { obj.a(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //EntityIndex
    #endregion

    #region EntityLastModified
    [Category("Table")]
    [DefaultValue("")]
    [Description("Gets the last modification date of the current entity.")]
    [ReadOnly(true)]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string EntityLastModified {
      get {
        return obj.o();
      }
    } //EntityLastModified
    #endregion

    #region EntityPartitionKey
    [Category("Table")]
    [DefaultValue("")]
    [Description("Gets the partition key of the current entity.")]
    [ReadOnly(true)]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string EntityPartitionKey {
      get {
        return obj.d();
      }
    } //EntityPartitionKey
    #endregion

    #region EntityRowKey
    [Category("Table")]
    [DefaultValue("")]
    [Description("Gets the row key of the current entity.")]
    [ReadOnly(true)]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string EntityRowKey {
      get {
        return obj.w();
      }
    } //EntityRowKey
    #endregion

    #region EntityURL
    [Category("Table")]
    [DefaultValue("")]
    [Description("Gets the URL of the current entity.")]
    [ReadOnly(true)]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string EntityURL {
      get {
        return obj.l();
      }
    } //EntityURL
    #endregion

    #region FollowRedirects

    [Category("Table")]
    [DefaultValue(TableFollowRedirects.frNever)]
    [Description("Determines what happens when the server issues a redirect.")]
    [Browsable(true)]
    public TableFollowRedirects FollowRedirects {
      get {
        // The client stores an int. The cast back to the enum does not check the value, so a
        // number with no named member comes back as that raw number.
        return (TableFollowRedirects) obj.bf();
      }
      set {
           
        // Any enum value, even an undefined one, reaches the client as an int; only an ibz10eg
        // from the client rejects it.
        try { obj.g((int) value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //FollowRedirects
    #endregion

    #region Idle
    [Category("Table")]
    [DefaultValue(true)]
    [Description("The current status of the component.")]
    [ReadOnly(true)]
    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public bool Idle {
      get {
        return obj.bi();
      }
    } //Idle
    #endregion

    #region IfMatch

    [Category("Table")]
    [DefaultValue("")]
    [Description("Specifies the condition for which the update/merge/delete should be performed.")]
    [Browsable(true)]
    public string IfMatch {
      get {
        return obj.i();
      }
      set {
           
        // f(string) here is separate from the parameterless f() that UpdateEntity calls.
        try { obj.f(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //IfMatch

    #endregion

    #region LocalHost

    [Category("Table")]
    [DefaultValue("")]
    [Description("The name of the local host or user-assigned IP interface through which connections are initiated or accepted.")]
    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string LocalHost {
      get {
        return obj.cj();
      }
      set {
           
        try { obj.av(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //LocalHost
    #endregion

    #region NextPartitionKey
    /// <summary>
    /// Unlike the read-only Entity* properties, all three Next* properties can also be written.
    /// Each one's setter calls a different client member than its getter.
    /// </summary>
    [Category("Table")]
    [DefaultValue("")]
    [Description("Indicates the next partition key to be returned in a subsequent query against the table.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string NextPartitionKey {
      get {
        return obj.m();
      }
      set {
        try { obj.b(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //NextPartitionKey
    #endregion

    #region NextRowKey
    [Category("Table")]
    [DefaultValue("")]
    [Description("Indicates the next row key to be returned in a subsequent query against the table.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string NextRowKey {
      get {
        return obj.p();
      }
      set {
        try { obj.d(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //NextRowKey
    #endregion

    #region NextTableName
    [Category("Table")]
    [DefaultValue("")]
    [Description("Indicates the name of the next table in the list, if the list of tables returned is not complete.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string NextTableName {
      get {
        return obj.v();
      }
      set {
        try { obj.e(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //NextTableName
    #endregion

    #region OtherHeaders

    [Category("Table")]
    [DefaultValue("")]
    [Description("Other headers as determined by the user (optional).")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string OtherHeaders {
      get {
        return obj.aj();
      }
      set {
           
        // t(string) here is separate from the parameterless t() that ListTables calls.
        try { obj.t(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //OtherHeaders

    #endregion

    #region StatusLine
    [Category("Table")]
    [DefaultValue("")]
    [Description("The first line of the last server response.")]
    [ReadOnly(true)]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string StatusLine {
      get {
        return obj.bh();
      }
    } //StatusLine
    #endregion

    #region TableName

    [Category("Table")]
    [DefaultValue("")]
    [Description("The name of current table.")]
    [Browsable(true)]
    public string TableName {
      get {
        return obj.j();
      }
      set {
           
        // Four c overloads are reached from this class: c() in CreateTable, c(string) here,
        // c(bool) in UseSSL and c(string, string) in InsertEntity. Changing an argument's type
        // would call a different member.
        try { obj.c(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //TableName

    #endregion

    #region Timeout

    [Category("Table")]
    [DefaultValue(60)]
    [Description("A timeout for the component.")]
    [Browsable(true)]
    public int Timeout {
      get {
        return obj.dr();
      }
      set {
           
        // The constructor seeds 60 through this same b0 call, matching the DefaultValue attribute.
        try { obj.b0(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //Timeout

    #endregion

    #region UseSSL

    [Category("Table")]
    [DefaultValue(false)]
    [Description("Use SSL to access Azure Blob.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public bool UseSSL {
      get {
        return obj.aw();
      }
      set {
           
        try { obj.c(value);
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    } //UseSSL

    #endregion

    #endregion Runtime Props
    #region Data Management Collections
    #region EntityProperties
    [Category("Table")]
    [Description("The list of entity properties of current entity.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public nsoftware.InAzure.AzureEntityPropertyList EntityProperties {
      get {
        // A new wrapper is built on every read, so two reads return different objects. The false
        // flag differs from the true passed for ParsedHeaders and Tables.
        return new nsoftware.InAzure.AzureEntityPropertyList(obj.y(), false);
      }
    }
    #endregion

    #region Firewall

    [Category("Table")]
    [Description("A set of properties related to firewall access.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    [Browsable(true)]
    public nsoftware.InAzure.Firewall Firewall {
      get { 
        // Returns null when the client holds no firewall object; otherwise it builds a new wrapper
        // on each read. The setter passes null through, or else the unwrapped core, via the
        // ibz10e9 view of obj.
        ibz10b6 core = obj.c8(); 
        return core != null ? new nsoftware.InAzure.Firewall(core) : null;
      }
      set {
        try {
          ((ibz10e9)obj).a(((value == null) ? null : value.Unwrap()));
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    }
    /// <summary>
    /// The designer serializer finds this method by name and writes Firewall only when it returns
    /// true. Because it reads the property, it returns false exactly when the client holds no
    /// firewall object.
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]
    private bool ShouldSerializeFirewall() {
      return (this.Firewall != null);
    }

    #endregion

    #region ParsedHeaders
    [Category("Table")]
    [Description("Collection of headers returned from the last request.")]
    [Browsable(false)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    public HeaderList ParsedHeaders {
      get {
          return new HeaderList(obj.bw(), true);
      }
    }
    #endregion

    #region Proxy

    [Category("Table")]
    [Description("A set of properties related to proxy access.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    [Browsable(true)]
    public nsoftware.InAzure.Proxy Proxy {
      get { 
        ibz10bs core = obj.ca(); 
        return core != null ? new nsoftware.InAzure.Proxy(core) : null;
      }
      set {
        try {
          // Unlike Firewall, this a overload is called on obj directly, with no ibz10e9 cast.
          obj.a(((value == null) ? null : value.Unwrap()));
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    }
    [EditorBrowsable(EditorBrowsableState.Never)]
    private bool ShouldSerializeProxy() {
      return (this.Proxy != null);
    }

    #endregion

    #region SSLAcceptServerCert

    [Category("Table")]
    [Description("Instructs the component to unconditionally accept the server certificate that matches the supplied certificate.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    [Browsable(true)]
    [Editor(typeof(nsoftware.InAzure.CertificateUITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public nsoftware.InAzure.Certificate SSLAcceptServerCert {
      get { 
        ibz10a6 core = obj.c5(); 
        return core != null ? new nsoftware.InAzure.Certificate(core) : null;
      }
      set {
        // This uses the same ibz10e9 cast as the Firewall setter; the unwrapped argument's type
        // decides which a overload runs.
        try {
          ((ibz10e9)obj).a(((value == null) ? null : value.Unwrap()));
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    }
    [EditorBrowsable(EditorBrowsableState.Never)]
    private bool ShouldSerializeSSLAcceptServerCert() {
      // Like the other ShouldSerialize methods, this builds a wrapper just to test for null.
      return !(SSLAcceptServerCert == null);
    }

    #endregion

    #region SSLCert

    [Category("Table")]
    [Description("The certificate to be used during SSL negotiation.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    [Browsable(true)]
    [Editor(typeof(nsoftware.InAzure.CertificateUITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public nsoftware.InAzure.Certificate SSLCert {
      get { 
        ibz10a6 core = obj.bp(); 
        return core != null ? new nsoftware.InAzure.Certificate(core) : null;
      }
      set {
        try {
          // bq is called on obj directly, not through the ibz10e9 view used for
          // SSLAcceptServerCert.
          obj.bq(((value == null) ? null : value.Unwrap()));
        } catch (ibz10eg e) { throw new InAzureTableException(e); }
      }
    }
    [EditorBrowsable(EditorBrowsableState.Never)]
    private bool ShouldSerializeSSLCert() {
      return !(SSLCert == null);
    }

    #endregion

    #region SSLServerCert
    [Category("Table")]
    [Description("The server certificate for the last established connection.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    [Browsable(true)]
    [ReadOnly(true)]
    public nsoftware.InAzure.Certificate SSLServerCert {
      get { 
        ibz10a6 core = obj.dd(); 
        return core != null ? new nsoftware.InAzure.Certificate(core) : null;
      }
    }
    [EditorBrowsable(EditorBrowsableState.Never)]
    private bool ShouldSerializeSSLServerCert() {
      // Always false: the property is read-only, so it is never written out by the designer.
      return false;
    }
    #endregion

    #region Tables
    [Category("Table")]
    [Description("The list of tables returned by a call to ListTables.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    [Browsable(false)]
    public nsoftware.InAzure.AzureTableList Tables {
      get {
        // Each read builds a fresh AzureTableList over obj.z().
        return new nsoftware.InAzure.AzureTableList(obj.z(), true);
      }
    }
    #endregion
    #endregion Data Management

    #region User Interface
    #region MyDispose

    /// <summary>
    /// license is nulled after disposal, so a repeated Dispose does not release it twice.
    /// </summary>
    private void MyDispose() {
      if (license != null) {
        license.Dispose();
        license = null;
      }
      if (obj != null) obj.Dispose();
    }

    #endregion
    #endregion User Interface
    #region Methods
    #region AddEntityProperty
    /// <summary>
    /// Each method below follows one pattern. When rtk_pass is false it runs the one-time ibz10f3.a
    /// check, then forwards to obj and converts ibz10eg into InAzureTableException; other exception
    /// types propagate unchanged. valueType is passed on as an int with no check here.
    /// </summary>
    public void AddEntityProperty(string name, int valueType, string value) {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        obj.a(name, valueType, value);
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //AddEntityProperty

    #endregion


    #region Config
    public string Config(string configurationString) {
      // The check runs before the NodeID test, so even a NodeID query sets rtk_pass.
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      // This is an exact, case-sensitive match: only "NodeID" is answered by ibz10dn.a() without
      // reaching the client, and that call's exceptions are not wrapped. Any other spelling goes
      // to a1.
      if (configurationString == "NodeID") {
        return ibz10dn.a();
      }
      try {         return obj.a1(configurationString);
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //Config
    #endregion

    #region CreateTable
    /// <summary>
    /// Takes no arguments, so the call depends only on state already set on obj.
    /// </summary>
    public void CreateTable() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        obj.c();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //CreateTable

    #endregion

    #region DeleteEntity
    public void DeleteEntity(string partitionKey, string rowKey) {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // Both keys are passed through as given, null included; only the client validates them.
        obj.b(partitionKey, rowKey);
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //DeleteEntity

    #endregion

    #region DeleteTable
    public void DeleteTable() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        obj.k();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //DeleteTable

    #endregion

    #region DoEvents
    public void DoEvents() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // Forwards to dn() with no arguments. Unlike the property getters, its ibz10eg failures
        // are wrapped.
        obj.dn();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //DoEvents

    #endregion

    #region GetEntity
    public void GetEntity(string partitionKey, string rowKey) {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // d(string, string) is separate from the parameterless d() read by EntityPartitionKey and
        // from the d(string) NextRowKey setter.
        obj.d(partitionKey, rowKey);
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //GetEntity

    #endregion

    #region InsertEntity
    public void InsertEntity(string partitionKey, string rowKey) {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // c(string, string) is one of the four c overloads noted at TableName.
        obj.c(partitionKey, rowKey);
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //InsertEntity

    #endregion

    #region Interrupt
    public void Interrupt() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // b1() takes no arguments, so what it acts on comes from the client's own state.
        obj.b1();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //Interrupt

    #endregion

    #region ListEntities
    public void ListEntities() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // n() here is separate from the n(bool) behind the Connected setter.
        obj.n();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //ListEntities

    #endregion

    #region ListTables
    public void ListTables() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        obj.t();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //ListTables

    #endregion

    #region MergeEntity
    public void MergeEntity() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // Takes no keys, so it acts on whatever entity state the client already holds, unlike
        // GetEntity and DeleteEntity.
        obj.r();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //MergeEntity

    #endregion

    #region Reset
    public void Reset() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // b2() is separate from ResetHeaders' aa().
        obj.b2();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //Reset

    #endregion

    #region ResetHeaders
    public void ResetHeaders() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        obj.aa();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //ResetHeaders

    #endregion

    #region UpdateEntity
    public void UpdateEntity() {
      if (!rtk_pass) {
        ibz10f3.a(13, typeof(Table), rtk);
        rtk_pass = true;
      }
      try {
        // Like MergeEntity, this passes no keys and relies on state already held by the client.
        obj.f();
      } catch (ibz10eg e) {
        throw new InAzureTableException(e);
      }
    } //UpdateEntity

    #endregion

    #endregion
  } // Table

}
