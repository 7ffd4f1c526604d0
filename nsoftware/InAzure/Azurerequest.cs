/*
 * Wraps a core request engine, held in obj, as a web-forms control. Most properties and methods
 * forward to obj and rethrow its ibz10eg exceptions as InAzureAzurerequestException. The class
 * implements core.ibz10ci and passes itself to obj's constructor; its explicit ibz10ci methods
 * fill event-args objects and raise the matching public events. License checks run in the
 * constructor or, when it leaves rtk_pass false, once on the first action method call, using the
 * key in rtk that RuntimeLicense can set beforehand. Dispose releases the license object and obj,
 * then runs the base control cleanup.
 */
using System;
using System.ComponentModel;
using nsoftware.core;
using System.Runtime.CompilerServices;
namespace nsoftware.InAzure {
/// <summary>
/// Names the license provider type and makes OnStatus the designer's default event. The class is
/// both a System.Web.UI.Control and the core.ibz10ci implementation, so the same instance is given
/// to obj as both constructor arguments.
/// </summary>
[LicenseProvider(typeof(AzurerequestExtraValues))]
[DefaultEvent("OnStatus")]
public class Azurerequest : System.Web.UI.Control , core.ibz10ci {
  /// <summary>
  /// Engine behind nearly every property and method here. It is created once in the constructor and
  /// disposed in MyDispose.
  /// </summary>
  internal core.ibz10ct obj;
  /// <summary>
  /// Runtime key. It is set by the string constructor or the RuntimeLicense setter and filled
  /// lazily by the RuntimeLicense getter. The deferred check at the top of AddParameter, Attr,
  /// Config, DoEvents, Get, Interrupt, Reset and SubmitTo passes it to core.ibz10f3.a.
  /// </summary>
  private string rtk;
  /// <summary>
  /// License returned by LicenseManager.Validate in the constructor's last branch. It stays null on
  /// the other branches, which MyDispose handles by testing for null first.
  /// </summary>
  private License lob;
	
  //these methods do the following:
  //(1) avoid a JIT error caused by HttpContext.Current (if it's accessed when the
  //class is loaded and our class is loaded early in the page life)
  //(2) avoid an InvalidOperationException by catching when we're not
  //inside a web request yet (at compile, for instance).
  private static object GetHttpContextBase() 
  {
  	return System.Web.HttpContext.Current;
  }
	
  /// <summary>
  /// Returns null both when no request is active and when reading the context throws. The
  /// constructor can therefore treat null as "outside a web request" and fall through to its final
  /// branch.
  /// </summary>
  private static object GetHttpContext() 
  {
	  try
	  {
	  	return GetHttpContextBase();
	  }
	  catch 
	  {
		  return null;
	  }
  }
  
  /// <summary>
  /// These three chain to the two-argument constructor. A null container skips registration, and a
  /// null key leaves licensing to the later branches there.
  /// </summary>
  public Azurerequest() : this(null, null) {}
  public Azurerequest(string rtk) : this(null, rtk) {}
  public Azurerequest(System.ComponentModel.IContainer container) : this(container, null) {}
  /// <summary>
  /// Static owner token for LicenseManager.LockContext and UnlockContext. Unlocking must use the
  /// same object that locked, so one shared instance is kept for all components of this type.
  /// </summary>
  private static readonly object licenseManagerLock = new object();
  /// <summary>
  /// Becomes true once a license check has passed or been triggered. While it is false, the first
  /// action method call runs core.ibz10f3.a with rtk and then sets it.
  /// </summary>
  private bool rtk_pass = false;
  /// <summary>
  /// Registers with the container if one is given, builds and seeds obj, then takes the first
  /// matching licensing path. The paths, in order: core.ibz10a3.a() returning true, an explicit
  /// key, a web-runtime validation under a temporarily swapped LicenseContext, or a plain
  /// LicenseManager.Validate. Only the first two set rtk_pass.
  /// </summary>
  public Azurerequest(System.ComponentModel.IContainer container, string rtk) {
    if (container != null)
      container.Add(this);
    LicenseContext currentContext = null;
    try {
      // The calls that follow go to the same obj members used by the AccessKey, Account,
      // APIVersion, BuildDOM, FollowRedirects, LocalFile, StoreType, Timeout,
      // TransferredDataLimit, Validate, XErrorPath and XPath setters. The strings start empty,
      // BuildDOM and Validate start true, Timeout starts at 60 and TransferredDataLimit at 0, as
      // their DefaultValue attributes state.
      obj = new core.ibz10ct(this, this);
      obj.q("");
      obj.s("");
      obj.r("");
      obj.e(true);
      obj.g(0);
      obj.g("");
      obj.c(0);
      obj.b0(60);
      obj.a(0L);
      obj.d(true);
      obj.w("");
      obj.v("");
    }
    catch (core.ibz10eg e) {
    }
    
    // An ibz10eg thrown during the seeding above is absorbed, so licensing still runs after it.
    // The branches below are tried in order, and the first match wins.
    if (core.ibz10a3.a()) {
    	rtk_pass = true;
    } else 
    if (rtk != null) {
    	// The key is kept in rtk and passed to core.ibz10f3.a at once. If that call throws, the
    	// exception leaves the constructor and rtk_pass is not set.
    	this.rtk = rtk;
    	core.ibz10f3.a(14, typeof(Azurerequest), rtk);
	rtk_pass = true;
    } else 
    if (GetHttpContext() != null && LicenseManager.CurrentContext.UsageMode == LicenseUsageMode.Runtime) {
    	// Web-runtime path. Locking on the LicenseManager type serializes instances that swap the
    	// static CurrentContext, and LockContext keeps other code from replacing the context while
    	// Validate runs.
    	lock(typeof(LicenseManager)) {
    		// Saved so the finally block can restore the previous context whatever Validate does.
    		currentContext = LicenseManager.CurrentContext;
    		try {
    			// The replacement context is a core.ibz10ag. The License that Validate returns is
    			// not kept, so lob stays null on this path and rtk_pass stays false.
    			LicenseManager.CurrentContext = new core.ibz10ag();
      		        LicenseManager.LockContext(licenseManagerLock);
      		        LicenseManager.Validate(typeof(Azurerequest), this);
      		} catch (System.Exception e) {
      		}
      		finally {
      			// Unlocking comes first because LicenseManager refuses to set CurrentContext while
      			// it is locked. With these two steps reversed, the finally block would throw.
      			LicenseManager.UnlockContext(licenseManagerLock);
      			LicenseManager.CurrentContext = currentContext;
      		}
      	}
    } else {
        // Validate throws LicenseException when no license can be granted, and that exception
        // leaves the constructor. rtk_pass stays false here, as in the web path, so the deferred
        // check still runs on the first action method.
        lob = LicenseManager.Validate(typeof(Azurerequest), this);
    }
  }
  
  /// <summary>
  /// Disposes the license once and clears lob, so a second call skips it. obj is disposed whenever
  /// it is non-null.
  /// </summary>
  private void MyDispose() {
    if (lob != null) {
      lob.Dispose();
      lob = null;
    }
	if (obj != null)
    	obj.Dispose();
  }

  [DefaultValue("")]
  [Description("Runtime license key (derived automatically from the development license).")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  [Category("AzureRequest")]
  [Browsable(false)]
  public string RuntimeLicense {
    // A non-empty cached key is returned as is. Otherwise core.ibz10f3.a is asked for one and the
    // result is cached in rtk, with null mapped to "". An exception from that lookup is swallowed,
    // so the getter still returns rtk, or "" when rtk is null.
    get {
      if (rtk != null && rtk.Length > 0)
        return rtk;
	
	try {
		// sflags is passed by ref and never read afterwards.
		int sflags = 0;
	    	rtk = core.ibz10f3.a(14, typeof(Azurerequest), ref sflags);
	} catch (System.Exception) {
	}
    	return rtk == null ? "" : rtk;
    }
    // A null or empty value is ignored and keeps the old key. For "-", the length test first
    // stores it and the next test clears rtk to null, so the getter will look a key up again.
    set {
      if (value != null && value.Length > 0)
        rtk = value;
      if (value == "-")
        rtk = null;
    }
  }
  /// <summary>
  /// base.Dispose runs in finally, so the control's own cleanup happens even when MyDispose throws.
  /// </summary>
  public override void Dispose() {
    try { MyDispose(); }
    finally {
      base.Dispose();
    }
  }
  /// <summary>
  /// Output is written only when HttpContext.Current is null, that is, outside a live request.
  /// During a request the control renders nothing.
  /// </summary>
  protected override void Render(System.Web.UI.HtmlTextWriter output) {
    if (System.Web.HttpContext.Current == null) {
      // Fills the template with the control itself as {0} (through its ToString), its ID as {1}
      // and a product line as {2}.
      output.Write(string.Format(aspxRenderTemplate, this, ID, "Azure Integrator from Example Vendor - <a href='http://www.vendor.example/'>www.vendor.example</a>."));
    }
  }
  /// <summary>
  /// Inline-styled box in system colors. It shows bold {0}, then {1} after a dash, then {2} on a
  /// new line.
  /// </summary>
  private static string aspxRenderTemplate = "<div style='display:inline-block;padding:4px;font:messagebox;color:buttontext;background-color:buttonface;border:solid 1px;border-color:buttonhighlight buttonshadow buttonshadow buttonhighlight;white-space:nowrap;'><b>{0}</b> - {1}<br>{2}</div>";
  
  [ParenthesizePropertyName(true)]
  [Editor(typeof(AboutAzurerequestTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
  [Description("Information about the component. Click to visit the product web page.")]
  [DefaultValue("Azure Integrator - www.vendor.example")]
  public string About {
    // Fixed text. The setter discards any value, so About always reads the same string.
    get { 
		return "Azure Integrator [Build 4500]"; 
	}
    set { }
  }

  #region Event Handling
  /// <summary>
  /// Each handler delegate pairs with one event below and one explicit core.ibz10ci method further
  /// down that fills the matching event-args class.
  /// </summary>
  public delegate void OnCharactersHandler(object sender, AzurerequestCharactersEventArgs e);

  [Description("Fired for plain text segments of the input stream.")]
  public event OnCharactersHandler OnCharacters;

  public delegate void OnCommentHandler(object sender, AzurerequestCommentEventArgs e);

  [Description("Fired when a comment section is encountered.")]
  public event OnCommentHandler OnComment;

  public delegate void OnConnectedHandler(object sender, AzurerequestConnectedEventArgs e);

  [Description("Fired immediately after a connection completes (or fails).")]
  public event OnConnectedHandler OnConnected;

  public delegate void OnConnectionStatusHandler(object sender, AzurerequestConnectionStatusEventArgs e);

  [Description("Fired to indicate changes in connection state.")]
  public event OnConnectionStatusHandler OnConnectionStatus;

  public delegate void OnDisconnectedHandler(object sender, AzurerequestDisconnectedEventArgs e);

  [Description("Fired when a connection is closed.")]
  public event OnDisconnectedHandler OnDisconnected;

  public delegate void OnEndElementHandler(object sender, AzurerequestEndElementEventArgs e);

  [Description("Fired when an end-element tag is encountered.")]
  public event OnEndElementHandler OnEndElement;

  public delegate void OnEndPrefixMappingHandler(object sender, AzurerequestEndPrefixMappingEventArgs e);

  [Description("Fired when leaving the scope of a namespace declaration.")]
  public event OnEndPrefixMappingHandler OnEndPrefixMapping;

  public delegate void OnErrorHandler(object sender, AzurerequestErrorEventArgs e);

  /// <summary>
  /// Raised for errors obj reports through ibz10ci.c. It is also raised, carrying the wrapped
  /// exception's code and text, when another event's handler throws.
  /// </summary>
  [Description("Information about errors during data delivery.")]
  public event OnErrorHandler OnError;

  public delegate void OnEvalEntityHandler(object sender, AzurerequestEvalEntityEventArgs e);

  /// <summary>
  /// A handler may replace the value; the dispatcher copies it back into the caller's array.
  /// </summary>
  [Description("Fired every time an entity needs to be evaluated.")]
  public event OnEvalEntityHandler OnEvalEntity;

  public delegate void OnHeaderHandler(object sender, AzurerequestHeaderEventArgs e);

  [Description("Fired every time a header line comes in.")]
  public event OnHeaderHandler OnHeader;

  public delegate void OnIgnorableWhitespaceHandler(object sender, AzurerequestIgnorableWhitespaceEventArgs e);

  [Description("Fired when a section of ignorable whitespace is encountered.")]
  public event OnIgnorableWhitespaceHandler OnIgnorableWhitespace;

  public delegate void OnMetaHandler(object sender, AzurerequestMetaEventArgs e);

  [Description("Fired when a meta section is encountered.")]
  public event OnMetaHandler OnMeta;

  public delegate void OnPIHandler(object sender, AzurerequestPIEventArgs e);

  [Description("Fired when a processing instruction section is encountered.")]
  public event OnPIHandler OnPI;

  public delegate void OnRedirectHandler(object sender, AzurerequestRedirectEventArgs e);

  /// <summary>
  /// The handler's Accept choice is copied back so the caller sees it.
  /// </summary>
  [Description("Fired when a redirection is received from the server.")]
  public event OnRedirectHandler OnRedirect;

  public delegate void OnSpecialSectionHandler(object sender, AzurerequestSpecialSectionEventArgs e);

  [Description("Fired when a special section is encountered.")]
  public event OnSpecialSectionHandler OnSpecialSection;

  public delegate void OnSSLServerAuthenticationHandler(object sender, AzurerequestSSLServerAuthenticationEventArgs e);

  /// <summary>
  /// As with OnRedirect, the handler's Accept choice is written back to the caller's flag array.
  /// </summary>
  [Description("Fired after the server presents its certificate to the client.")]
  public event OnSSLServerAuthenticationHandler OnSSLServerAuthentication;

  public delegate void OnSSLStatusHandler(object sender, AzurerequestSSLStatusEventArgs e);

  [Description("Shows the progress of the secure connection.")]
  public event OnSSLStatusHandler OnSSLStatus;

  public delegate void OnStartElementHandler(object sender, AzurerequestStartElementEventArgs e);

  [Description("Fired when a begin-element tag is encountered in the document.")]
  public event OnStartElementHandler OnStartElement;

  public delegate void OnStartPrefixMappingHandler(object sender, AzurerequestStartPrefixMappingEventArgs e);

  [Description("Fired when entering the scope of a namespace declaration.")]
  public event OnStartPrefixMappingHandler OnStartPrefixMapping;

  public delegate void OnStatusHandler(object sender, AzurerequestStatusEventArgs e);

  [Description("Fired when the HTTP status line is received from the server.")]
  public event OnStatusHandler OnStatus;

  #endregion

  /// <summary>
  /// Both accessors go straight to obj without ibz10eg wrapping, unlike the other settable
  /// properties.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Description("Gets or sets an object that can be used to synchronize access to this component.")]
  [Browsable(false)]
  public object SyncRoot {
      get{
          return obj.dw();
      }
      set{
          obj.f(value);
      }
  }

  /// <summary>
  /// Most dispatchers share this shape. With no subscriber nothing happens. Otherwise the args are
  /// filled and the handler runs; if it throws, the exception is wrapped in ibz10eg, reported
  /// through OnError when subscribed, then passed to obj.d, and is not rethrown here.
  /// </summary>
  void core.ibz10ci.a(byte[] text) {
    if (OnCharacters != null) {
      AzurerequestCharactersEventArgs e = new AzurerequestCharactersEventArgs();
      // The byte array is handed over as received; no copy is made here.
      e._TextB = text;
      try {
        OnCharacters(this, e);
      }
      catch (Exception ex) {
        // -1 is passed as the code for every handler failure, and the message keeps the handler's
        // text. For example, a handler throwing "boom" yields "External application error: boom".
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	// obj.d receives the wrapped error whether or not an OnError handler ran.
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Single-string dispatchers are told apart only by member name: a for comments, b for end prefix
  /// mapping, c for ignorable whitespace, d for meta, e for processing instructions and f for SSL
  /// status.
  /// </summary>
  void core.ibz10ci.a(string text) {
    if (OnComment != null) {
      AzurerequestCommentEventArgs e = new AzurerequestCommentEventArgs();
      e._Text = text;
      try {
        OnComment(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Connected (a) and Disconnected (b) share the (int, string) signature and differ only by name,
  /// so a swap of the two members would compile silently.
  /// </summary>
  void core.ibz10ci.a(int statusCode, string description) {
    if (OnConnected != null) {
      AzurerequestConnectedEventArgs e = new AzurerequestConnectedEventArgs();
      e._StatusCode = statusCode;
      e._Description = description;
      try {
        OnConnected(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// ConnectionStatus (a) and Status (b) both take (string, int, string); only the member name
  /// separates them.
  /// </summary>
  void core.ibz10ci.a(string connectionEvent, int statusCode, string description) {
    if (OnConnectionStatus != null) {
      AzurerequestConnectionStatusEventArgs e = new AzurerequestConnectionStatusEventArgs();
      e._ConnectionEvent = connectionEvent;
      e._StatusCode = statusCode;
      e._Description = description;
      try {
        OnConnectionStatus(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Disconnected, paired with the a(int, string) Connected dispatcher.
  /// </summary>
  void core.ibz10ci.b(int statusCode, string description) {
    if (OnDisconnected != null) {
      AzurerequestDisconnectedEventArgs e = new AzurerequestDisconnectedEventArgs();
      e._StatusCode = statusCode;
      e._Description = description;
      try {
        OnDisconnected(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// EndElement (a) and StartElement (b) share the signature (namespace, element, qualified name,
  /// empty flag) and are told apart only by name.
  /// </summary>
  void core.ibz10ci.a(string nameSpace, string element, string QName, bool isEmpty) {
    if (OnEndElement != null) {
      AzurerequestEndElementEventArgs e = new AzurerequestEndElementEventArgs();
      e._Namespace = nameSpace;
      e._Element = element;
      e._QName = QName;
      e._IsEmpty = isEmpty;
      try {
        OnEndElement(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Fires as a namespace declaration's scope closes, paired with StartPrefixMapping under
  /// c(string, string).
  /// </summary>
  void core.ibz10ci.b(string prefix) {
    if (OnEndPrefixMapping != null) {
      AzurerequestEndPrefixMappingEventArgs e = new AzurerequestEndPrefixMappingEventArgs();
      e._Prefix = prefix;
      try {
        OnEndPrefixMapping(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Unlike the other dispatchers, a throwing OnError handler is not reported through OnError
  /// again, which would re-enter the same failing handler. The wrapped error goes straight to
  /// obj.d.
  /// </summary>
  void core.ibz10ci.c(int errorCode, string description) {
    if (OnError != null) {
      AzurerequestErrorEventArgs e = new AzurerequestErrorEventArgs();
      e._ErrorCode = errorCode;
      e._Description = description;
      try {
        OnError(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// value must hold at least one element whenever a handler is subscribed, because value[0] is
  /// read first. With no subscriber the array is never touched.
  /// </summary>
  void core.ibz10ci.a(string entity, string[] value) {
    if (OnEvalEntity != null) {
      AzurerequestEvalEntityEventArgs e = new AzurerequestEvalEntityEventArgs();
      e._Entity = entity;
      e._Value = value[0];
      try {
        OnEvalEntity(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
      // Whatever e._Value holds after the handler is copied back, even when the handler threw. A
      // value changed before the throw therefore still reaches the caller.
      value[0] = e._Value;
    }
  }

  /// <summary>
  /// Header (a), SpecialSection (b) and StartPrefixMapping (c) all take two strings and differ only
  /// by member name.
  /// </summary>
  void core.ibz10ci.a(string field, string value) {
    if (OnHeader != null) {
      AzurerequestHeaderEventArgs e = new AzurerequestHeaderEventArgs();
      e._Field = field;
      e._Value = value;
      try {
        OnHeader(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Ignorable whitespace arrives as its own callback, separate from the character data in the
  /// byte-array dispatcher.
  /// </summary>
  void core.ibz10ci.c(string text) {
    if (OnIgnorableWhitespace != null) {
      AzurerequestIgnorableWhitespaceEventArgs e = new AzurerequestIgnorableWhitespaceEventArgs();
      e._Text = text;
      try {
        OnIgnorableWhitespace(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Meta sections, dispatched through d(string).
  /// </summary>
  void core.ibz10ci.d(string text) {
    if (OnMeta != null) {
      AzurerequestMetaEventArgs e = new AzurerequestMetaEventArgs();
      e._Text = text;
      try {
        OnMeta(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Processing instructions, dispatched through e(string).
  /// </summary>
  void core.ibz10ci.e(string text) {
    if (OnPI != null) {
      AzurerequestPIEventArgs e = new AzurerequestPIEventArgs();
      e._Text = text;
      try {
        OnPI(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// accept[0] seeds e._Accept, so a handler that leaves it alone returns the caller's value
  /// unchanged. As with entities, the array must be non-empty when someone is subscribed.
  /// </summary>
  void core.ibz10ci.a(string location, bool[] accept) {
    if (OnRedirect != null) {
      AzurerequestRedirectEventArgs e = new AzurerequestRedirectEventArgs();
      e._Location = location;
      e._Accept = accept[0];
      try {
        OnRedirect(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
      // Written back after the handler, whether it returned or threw.
      accept[0] = e._Accept;
    }
  }

  /// <summary>
  /// The section id and its text are both forwarded unchanged.
  /// </summary>
  void core.ibz10ci.b(string sectionId, string text) {
    if (OnSpecialSection != null) {
      AzurerequestSpecialSectionEventArgs e = new AzurerequestSpecialSectionEventArgs();
      e._SectionId = sectionId;
      e._Text = text;
      try {
        OnSpecialSection(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Carries the raw encoded certificate bytes plus subject, issuer and status strings. accept[0]
  /// seeds the flag and receives the handler's choice afterwards, thrown or not.
  /// </summary>
  void core.ibz10ci.a(byte[] certEncoded, string certSubject, string certIssuer, string status, bool[] accept) {
    if (OnSSLServerAuthentication != null) {
      AzurerequestSSLServerAuthenticationEventArgs e = new AzurerequestSSLServerAuthenticationEventArgs();
      e._CertEncodedB = certEncoded;
      e._CertSubject = certSubject;
      e._CertIssuer = certIssuer;
      e._Status = status;
      e._Accept = accept[0];
      try {
        OnSSLServerAuthentication(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
      accept[0] = e._Accept;
    }
  }

  /// <summary>
  /// SSL progress messages, dispatched through f(string).
  /// </summary>
  void core.ibz10ci.f(string message) {
    if (OnSSLStatus != null) {
      AzurerequestSSLStatusEventArgs e = new AzurerequestSSLStatusEventArgs();
      e._Message = message;
      try {
        OnSSLStatus(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// StartElement, the b counterpart of the a(…) EndElement dispatcher with the same four
  /// arguments.
  /// </summary>
  void core.ibz10ci.b(string nameSpace, string element, string QName, bool isEmpty) {
    if (OnStartElement != null) {
      AzurerequestStartElementEventArgs e = new AzurerequestStartElementEventArgs();
      e._Namespace = nameSpace;
      e._Element = element;
      e._QName = QName;
      e._IsEmpty = isEmpty;
      try {
        OnStartElement(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// StartPrefixMapping passes both the prefix and its URI.
  /// </summary>
  void core.ibz10ci.c(string prefix, string URI) {
    if (OnStartPrefixMapping != null) {
      AzurerequestStartPrefixMappingEventArgs e = new AzurerequestStartPrefixMappingEventArgs();
      e._Prefix = prefix;
      e._URI = URI;
      try {
        OnStartPrefixMapping(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// Status line callback. It is raised with the version, code and reason text, and OnStatus is
  /// also the designer's default event.
  /// </summary>
  void core.ibz10ci.b(string HTTPVersion, int statusCode, string description) {
    if (OnStatus != null) {
      AzurerequestStatusEventArgs e = new AzurerequestStatusEventArgs();
      e._HTTPVersion = HTTPVersion;
      e._StatusCode = statusCode;
      e._Description = description;
      try {
        OnStatus(this, e);
      }
      catch (Exception ex) {
        core.ibz10eg ex2 = new core.ibz10eg(ex, -1, "External application error: " + ex.Message);
        if (OnError != null) {
          AzurerequestErrorEventArgs e2 = new AzurerequestErrorEventArgs();
          e2._ErrorCode = ex2.a();
          e2._Description = ex2.b();
          OnError(this, e2);
        }
	obj.d(ex2);
      }
      
    }
  }

  /// <summary>
  /// A set of properties related to firewall access.
  /// </summary>
  [Category("AzureRequest")]
  [Description("A set of properties related to firewall access.")]
  [Browsable(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  public Firewall Firewall {
    // A new Firewall wrapper is built on every read; the getter returns null when obj has none.
    get {
      core.ibz10b6 c = obj.c8();
      return c != null ? new Firewall(c) : null;
    }
    // null is passed through as null; otherwise the core object from Unwrap is handed to obj. An
    // ibz10eg becomes InAzureAzurerequestException.
    set {
      try {
        obj.a(value != null ? value.Unwrap() : null);
      }
      catch (core.ibz10eg e) {
       throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// ShouldSerializeFirewall follows the ShouldSerialize&lt;Property&gt; convention that designer
  /// serialization looks for. It reads the property, so each call builds a throwaway wrapper.
  /// </summary>
  [EditorBrowsable(EditorBrowsableState.Never)]
  private bool ShouldSerializeFirewall() { return Firewall != null; }
  /// <summary>
  /// A collection of namespaces in the current stack.
  /// </summary>
  [Browsable(false)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
  [Description("A collection of namespaces in the current stack.")]
  [Category("AzureRequest")]
  public XMLNamespaceList Namespaces {
    get {
      // A fresh list wrapper is built per read. The true flag here, in ParsedHeaders, XAttributes
      // and XChildren differs from the false that Parameters passes.
      return new XMLNamespaceList(obj.a2(), true);
    }
  }

  /// <summary>
  /// Parameters to be sent in the request.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  [Category("AzureRequest")]
  [Browsable(false)]
  [Description("Parameters to be sent in the request.")]
  public AzureParamList Parameters {
    get {
      // Rebuilt on every read over obj.c(). AddParameter goes through obj.a(name, value) instead
      // of this wrapper.
      return new AzureParamList(obj.c(), false);
    }
  }

  /// <summary>
  /// Collection of headers returned from the last request.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
  [Category("AzureRequest")]
  [Description("Collection of headers returned from the last request.")]
  [Browsable(false)]
  public HeaderList ParsedHeaders {
    get {
      return new HeaderList(obj.bw(), true);
    }
  }

  /// <summary>
  /// A set of properties related to proxy access.
  /// </summary>
  [Category("AzureRequest")]
  [Description("A set of properties related to proxy access.")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  [Browsable(true)]
  public Proxy Proxy {
    get {
      core.ibz10bs c = obj.ca();
      return c != null ? new Proxy(c) : null;
    }
    set {
      try {
        // obj.a is overloaded here, as in the Firewall and SSLAcceptServerCert setters. The
        // overload is picked by the static type that Unwrap returns, while SSLCert uses obj.bq.
        obj.a(value != null ? value.Unwrap() : null);
      }
      catch (core.ibz10eg e) {
       throw new InAzureAzurerequestException(e);
      }
    }
  }

  [EditorBrowsable(EditorBrowsableState.Never)]
  private bool ShouldSerializeProxy() { return Proxy != null; }
  /// <summary>
  /// Instructs the component to unconditionally accept the server certificate that matches the supplied certificate.
  /// </summary>
  [Editor(typeof(CertificateUITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
  [Browsable(true)]
  [Description("Instructs the component to unconditionally accept the server certificate that matches the supplied certificate.")]
  [Category("AzureRequest")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  public Certificate SSLAcceptServerCert {
    get {
      core.ibz10a6 c = obj.c5();
      return c != null ? new Certificate(c) : null;
    }
    set {
      try {
        // The certificate given here goes to another obj.a overload, so setting it null clears it
        // through the same path.
        obj.a(value != null ? value.Unwrap() : null);
      }
      catch (core.ibz10eg e) {
       throw new InAzureAzurerequestException(e);
      }
    }
  }

  [EditorBrowsable(EditorBrowsableState.Never)]
  private bool ShouldSerializeSSLAcceptServerCert() { return SSLAcceptServerCert != null; }
  /// <summary>
  /// The certificate to be used during SSL negotiation.
  /// </summary>
  [Editor(typeof(CertificateUITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
  [Browsable(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  [Category("AzureRequest")]
  [Description("The certificate to be used during SSL negotiation.")]
  public Certificate SSLCert {
    get {
      core.ibz10a6 c = obj.bp();
      return c != null ? new Certificate(c) : null;
    }
    set {
      try {
        // Unlike the certificate above, the client certificate goes to obj.bq rather than an obj.a
        // overload.
        obj.bq(value != null ? value.Unwrap() : null);
      }
      catch (core.ibz10eg e) {
       throw new InAzureAzurerequestException(e);
      }
    }
  }

  [EditorBrowsable(EditorBrowsableState.Never)]
  private bool ShouldSerializeSSLCert() { return SSLCert != null; }
  /// <summary>
  /// The server certificate for the last established connection.
  /// </summary>
  [Browsable(true)]
  [Description("The server certificate for the last established connection.")]
  [ReadOnly(true)]
  [Category("AzureRequest")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  public Certificate SSLServerCert {
    get {
      core.ibz10a6 c = obj.dd();
      return c != null ? new Certificate(c) : null;
    }
  }

  /// <summary>
  /// Returning false keeps the read-only server certificate out of designer serialization.
  /// </summary>
  [EditorBrowsable(EditorBrowsableState.Never)]
  private bool ShouldSerializeSSLServerCert() { return false; }
  /// <summary>
  /// A collection of attributes of the current element.
  /// </summary>
  [Description("A collection of attributes of the current element.")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
  [Browsable(false)]
  [Category("AzureRequest")]
  public XMLAttributeList XAttributes {
    get {
      return new XMLAttributeList(obj.a9(), true);
    }
  }

  /// <summary>
  /// Collection of child elements of the current element.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
  [Category("AzureRequest")]
  [Browsable(false)]
  [Description("Collection of child elements of the current element.")]
  public XMLElementList XChildren {
    get {
      return new XMLElementList(obj.ay(), true);
    }
  }

  /// <summary>
  /// The Windows Azure access key.
  /// </summary>
  [Browsable(true)]
  [Category("AzureRequest")]
  [Description("The Windows Azure access key.")]
  [DefaultValue("")]
  public string AccessKey {
    get {
      // Reads and writes go straight to obj. An ibz10eg from the setter surfaces as
      // InAzureAzurerequestException, the pattern shared by all the settable properties below.
      return obj.an();
    }
    set {
      try {
        obj.q((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The Windows Azure storage account name.
  /// </summary>
  [Description("The Windows Azure storage account name.")]
  [DefaultValue("")]
  [Browsable(true)]
  [Category("AzureRequest")]
  public string Account {
    get {
      return obj.ah();
    }
    set {
      try {
        obj.s((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// Version of the API you're using to submit a transaction.
  /// </summary>
  [Description("Version of the API you're using to submit a transaction.")]
  [Browsable(true)]
  [Category("AzureRequest")]
  [DefaultValue("")]
  public string APIVersion {
    get {
      return obj.ap();
    }
    set {
      try {
        obj.r((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// When True, an internal object model of the XML document is created.
  /// </summary>
  [Description("When True, an internal object model of the XML document is created.")]
  [Browsable(true)]
  [DefaultValue(true)]
  [Category("AzureRequest")]
  public bool BuildDOM {
    get {
      return obj.a8();
    }
    set {
      try {
        obj.e(value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// Shows whether the component is connected.
  /// </summary>
  [Description("Shows whether the component is connected.")]
  [Browsable(false)]
  [DefaultValue(false)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Category("AzureRequest")]
  public bool Connected {
    get {
      // The getter asks obj.c4 and the setter calls obj.n, so a read reflects obj's state rather
      // than the last value set.
      return obj.c4();
    }
    set {
      try {
        obj.n((bool) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// Content type for posts and puts.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Description("Content type for posts and puts.")]
  [DefaultValue("")]
  [Browsable(false)]
  [Category("AzureRequest")]
  public string ContentType {
    get {
      return obj.bg();
    }
    set {
      try {
        obj.y((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// Determines what happens when the server issues a redirect.
  /// </summary>
  [Browsable(true)]
  [DefaultValue(AzurerequestFollowRedirects.frNever)]
  [Description("Determines what happens when the server issues a redirect.")]
  [Category("AzureRequest")]
  public AzurerequestFollowRedirects FollowRedirects {
    get {
      // The int from obj is cast to the enum without a range check. An undefined number comes back
      // as an unnamed enum value rather than an error.
      return (AzurerequestFollowRedirects) obj.bf();
    }
    set {
      try {
        // Passes the enum's underlying int. obj.g also has a string overload, which LocalFile
        // uses.
        obj.g((int) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The HTTP method used for the request.
  /// </summary>
  [Category("AzureRequest")]
  [Description("The HTTP method used for the request.")]
  [DefaultValue("")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Browsable(false)]
  public string HTTPMethod {
    get {
      return obj.b9();
    }
    set {
      try {
        obj.al((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The current status of the component.
  /// </summary>
  [Description("The current status of the component.")]
  [ReadOnly(true)]
  [Browsable(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [DefaultValue(true)]
  [Category("AzureRequest")]
  public bool Idle {
    get {
      // Read-only; there is no setter to change it.
      return obj.bi();
    }
  }

  /// <summary>
  /// The path to a local file for downloading.  If the file exists, it is overwritten.
  /// </summary>
  [Browsable(true)]
  [Category("AzureRequest")]
  [DefaultValue("")]
  [Description("The path to a local file for downloading.  If the file exists, it is overwritten.")]
  public string LocalFile {
    get {
      return obj.ab();
    }
    set {
      try {
        obj.g((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The name of the local host or user-assigned IP interface through which connections are initiated or accepted.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Category("AzureRequest")]
  [DefaultValue("")]
  [Browsable(true)]
  [Description("The name of the local host or user-assigned IP interface through which connections are initiated or accepted.")]
  public string LocalHost {
    get {
      return obj.cj();
    }
    set {
      try {
        obj.av((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// Other headers as determined by the user (optional).
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Category("AzureRequest")]
  [Description("Other headers as determined by the user (optional).")]
  [DefaultValue("")]
  [Browsable(false)]
  public string OtherHeaders {
    get {
      return obj.aj();
    }
    set {
      try {
        obj.t((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The data to post with the URL if the POST method is used.
  /// </summary>
  [Description("The data to post with the URL if the POST method is used.")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Category("AzureRequest")]
  [Browsable(false)]
  public byte[] PostDataB {
    get {
      // Returns whatever array obj.bc gives; no copy is made here.
      return obj.bc();
    }
    set {
      try {
        // The caller's array is cloned before it reaches obj, so later edits to that array do not
        // reach obj; null stays null.
        obj.b((byte[]) value != null ? (byte[]) ((byte[])value).Clone() : null);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [DefaultValue("")]
  [Browsable(false)]
  [Category("AzureRequest")]
  [Description("The data to post with the URL if the POST method is used.")]
  public string PostData {
    get {
      // Converts obj's post bytes to a string through core.j2cs.ibz10a.a. PostData and PostDataB
      // read and write the same obj members, so setting either replaces the other.
      return core.j2cs.ibz10a.a(obj.bc());
    }
    set {
      try {
        obj.b(core.j2cs.ibz10a.a((string) value));
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }

  }
  /// <summary>
  /// Passes the buffer, offset and length to core.ibz10cn.i and sends the result to the same obj.b
  /// that the PostData setters use. Unlike the action methods below, it runs no deferred license
  /// check.
  /// </summary>
  public void SetPostData(byte[] value, int offset, int length) {
    try {
      obj.b(core.ibz10cn.i((byte[]) value, (int) offset, (int) length));
    }
    catch (core.ibz10eg e) {
      throw new InAzureAzurerequestException(e);
    }
  }

  /// <summary>
  /// The first line of the last server response.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [ReadOnly(true)]
  [Browsable(false)]
  [Description("The first line of the last server response.")]
  [DefaultValue("")]
  [Category("AzureRequest")]
  public string StatusLine {
    get {
      return obj.bh();
    }
  }

  /// <summary>
  /// The type of store the for which the request is being built.
  /// </summary>
  [DefaultValue(AzurerequestStoreTypes.stBlobQueue)]
  [Description("The type of store the for which the request is being built.")]
  [Browsable(true)]
  [Category("AzureRequest")]
  public AzurerequestStoreTypes StoreType {
    get {
      // Cast from obj's int without a range check, the same as FollowRedirects.
      return (AzurerequestStoreTypes) obj.ak();
    }
    set {
      try {
        obj.c((int) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// A timeout for the component.
  /// </summary>
  [DefaultValue(60)]
  [Description("A timeout for the component.")]
  [Browsable(true)]
  [Category("AzureRequest")]
  public int Timeout {
    get {
      // Starts at 60 from the constructor's seed.
      return obj.dr();
    }
    set {
      try {
        obj.b0(value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The contents of the last response from the server.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [ReadOnly(true)]
  [Category("AzureRequest")]
  [Description("The contents of the last response from the server.")]
  [Browsable(false)]
  public byte[] TransferredDataB {
    get {
      // Returns obj.bb directly with no copy; there is no setter.
      return obj.bb();
    }
  }

  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [DefaultValue("")]
  [Browsable(false)]
  [Description("The contents of the last response from the server.")]
  [Category("AzureRequest")]
  public string TransferredData {
    get {
      // Converts the same bytes TransferredDataB returns, using the helper PostData uses.
      return core.j2cs.ibz10a.a(obj.bb());
    }
  }

  /// <summary>
  /// The maximum of bytes of data to be transferred.
  /// </summary>
  [Browsable(true)]
  [Category("AzureRequest")]
  [DefaultValue(0L)]
  [Description("The maximum of bytes of data to be transferred.")]
  public long TransferredDataLimit {
    get {
      // Starts at 0 from the constructor's obj.a(0L) seed. This is the long overload of the
      // heavily overloaded obj.a.
      return obj.bu();
    }
    set {
      try {
        obj.a(value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The full set of headers as received from the server.
  /// </summary>
  [Browsable(false)]
  [ReadOnly(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [DefaultValue("")]
  [Category("AzureRequest")]
  [Description("The full set of headers as received from the server.")]
  public string TransferredHeaders {
    get {
      return obj.b3();
    }
  }

  /// <summary>
  /// When True, the parser checks that the document consists of well-formed XML.
  /// </summary>
  [DefaultValue(true)]
  [Browsable(true)]
  [Category("AzureRequest")]
  [Description("When True, the parser checks that the document consists of well-formed XML.")]
  public bool Validate {
    get {
      // Starts true from the constructor's obj.d(true) seed. obj.d also has the overload that
      // receives wrapped handler errors.
      return obj.ba();
    }
    set {
      try {
        obj.d(value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The name of the current element.
  /// </summary>
  [Browsable(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [ReadOnly(true)]
  [Category("XPath")]
  [Description("The name of the current element.")]
  [DefaultValue("")]
  public string XElement {
    get {
      // The XPath-category read-only properties return obj's current values with no checks or
      // wrapping.
      return obj.a7();
    }
  }

  /// <summary>
  /// An XPath to check the server response for errors.
  /// </summary>
  [Browsable(true)]
  [DefaultValue("")]
  [Category("AzureRequest")]
  [Description("An XPath to check the server response for errors.")]
  public string XErrorPath {
    get {
      return obj.a4();
    }
    set {
      try {
        obj.w((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The namespace of the current element.
  /// </summary>
  [Browsable(true)]
  [DefaultValue("")]
  [ReadOnly(true)]
  [Description("The namespace of the current element.")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Category("XPath")]
  public string XNamespace {
    get {
      return obj.a5();
    }
  }

  /// <summary>
  /// The parent of the current element.
  /// </summary>
  [DefaultValue("")]
  [Browsable(true)]
  [ReadOnly(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Category("XPath")]
  [Description("The parent of the current element.")]
  public string XParent {
    get {
      return obj.a3();
    }
  }

  /// <summary>
  /// Provides a way to point to a specific element in the response.
  /// </summary>
  [Description("Provides a way to point to a specific element in the response.")]
  [DefaultValue("")]
  [Browsable(true)]
  [Category("XPath")]
  public string XPath {
    get {
      return obj.a6();
    }
    set {
      try {
        // The new path goes to obj.v; a rejected path comes back as InAzureAzurerequestException.
        obj.v((string) value);
      }
      catch (core.ibz10eg e) {
        throw new InAzureAzurerequestException(e);
      }
    }
  }

  /// <summary>
  /// The prefix of the current element.
  /// </summary>
  [Description("The prefix of the current element.")]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Category("XPath")]
  [DefaultValue("")]
  [ReadOnly(true)]
  [Browsable(true)]
  public string XPrefix {
    get {
      return obj.ax();
    }
  }

  /// <summary>
  /// A snapshot of the current element in the document.
  /// </summary>
  [ReadOnly(true)]
  [Browsable(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [DefaultValue("")]
  [Description("A snapshot of the current element in the document.")]
  [Category("XPath")]
  public string XSubTree {
    get {
      return obj.a1();
    }
  }

  /// <summary>
  /// The text of the current element.
  /// </summary>
  [ReadOnly(true)]
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
  [Description("The text of the current element.")]
  [Category("XPath")]
  [DefaultValue("")]
  [Browsable(true)]
  public string XText {
    get {
      return obj.az();
    }
  }

  /// <summary>
  /// The guard at the top is the deferred license check shared by the action methods. On the first
  /// call with rtk_pass false, core.ibz10f3.a runs with rtk and then the flag is set. If that call
  /// throws, the flag stays false and the exception leaves unwrapped, since it sits outside the
  /// try; the next call tries again.
  /// </summary>
  public void AddParameter(string paramName, string paramValue)
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}
  	try {
  		 obj.a(paramName, paramValue);
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}
  }

  /// <summary>
  /// Returns obj.u's result for the given name, after the same guard and wrapping.
  /// </summary>
  public string Attr(string attrName)
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}
  	try {
  		return obj.u(attrName);
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}
  }

  /// <summary>
  /// Only the exact, case-sensitive string "NodeID" is answered by core.ibz10dn.a(), outside the
  /// try and without obj. Any other string goes to the one-argument obj.a1, distinct from the
  /// parameterless a1 behind XSubTree.
  /// </summary>
  public string Config(string configurationString)
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}if(configurationString == "NodeID") {
  		return core.ibz10dn.a();
  	} else {
  	try {
  		return obj.a1(configurationString);
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}}
  }

  /// <summary>
  /// Same guard and wrapping; obj.dn does the work.
  /// </summary>
  public void DoEvents()
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}
  	try {
  		 obj.dn();
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}
  }

  /// <summary>
  /// Same guard and wrapping; the URL goes to obj.ag.
  /// </summary>
  public void Get(string URL)
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}
  	try {
  		 obj.ag(URL);
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}
  }

  /// <summary>
  /// Same guard and wrapping; calls obj.b1.
  /// </summary>
  public void Interrupt()
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}
  	try {
  		 obj.b1();
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}
  }

  /// <summary>
  /// Same guard and wrapping; calls obj.b2.
  /// </summary>
  public void Reset()
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}
  	try {
  		 obj.b2();
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}
  }

  /// <summary>
  /// The URL goes to the one-argument obj.a(string), distinct from the two-argument overload
  /// AddParameter uses.
  /// </summary>
  public void SubmitTo(string URL)
  {
  	if(!rtk_pass) {
  		core.ibz10f3.a(14, typeof(Azurerequest), rtk);
  		rtk_pass = true;
  	}
  	try {
  		 obj.a(URL);
  	}
  	catch (core.ibz10eg e) {
           throw new InAzureAzurerequestException(e);
	}
  }

}
}
