/*
 * Runs HTTP requests over an inherited transfer connection. A public action entry stores the URL
 * and calls h, which loops over request rounds. Each round prepares the endpoint, writes the
 * header block built by e(method, bool), streams any body, and parses the reply through the a3
 * state machine. Response headers fill shared fields for redirects, authentication challenges,
 * compression, framing and cookies. After each round, h reads the recorded error code to decide
 * whether to follow a redirect or resend with new credentials. A second send path drives
 * HttpWebRequest and feeds its status, headers and body into the same handlers.
 */
using System;
using System.ComponentModel;
using nsoftware.core.j2cs;
namespace nsoftware.core {
  internal class HttpConnection : TransferConnection {
    /// <summary>
    /// Response parse state shared by ReadResponse and a3. 0 waits for a status line, 1 reads
    /// header lines, 2 reads the body and 3 marks the reply complete. ReadResponse spins dq() until
    /// a3 reaches 3, or 2 for a HEAD request.
    /// </summary>
    protected internal int oh = 0;
    /// <summary>
    /// Body sink chosen when the headers end. 1 appends body bytes to transferredData, 2 passes
    /// them to this.a(...) and reports progress without data. 0 is set after a write failure, so
    /// later bytes are dropped.
    /// </summary>
    protected internal int oj = 0;
    /// <summary>
    /// Code of the running action, 0 when idle. h maps 1 to GET, 2 to POST, 3 to HEAD, 4 to a
    /// reset, 5 to PUT and 6 to DELETE. A new action is refused while this is non-zero.
    /// </summary>
    private int currentAction = 0;
    /// <summary>
    /// Body framing read from headers: 0 unknown, 1 Content-Length, 2 chunked and waiting for a
    /// size line, 3 inside a chunk, 4 reading trailer lines after the zero-size chunk.
    /// </summary>
    private int transferMode = 0;
    /// <summary>
    /// Bytes still expected in the current Content-Length body or chunk; a3 subtracts each block it
    /// consumes.
    /// </summary>
    private long remainingLength = 0;
    private long bytesTransferred = 0;
    private bool keepAlive = false;
    /// <summary>
    /// Set by ParseAuthChallenge, and at Reset when oc is 4 or 5. While it is true, e() leaves out
    /// Connection: close so a challenge-response exchange can continue on the same socket.
    /// </summary>
    private bool keepConnection = false;
    private bool allowCompression = true;
    private bool useChunkedEncoding = false;
    private string url = "";
    private string urlScheme = "";
    private string urlServer = "";
    private string urlPath = "";
    private ibz10g9 urlEncoder = null;
    /// <summary>
    /// ParseUrl percent-encodes the path of a directly set URL only when encodeUrl is true, and the
    /// path of a redirect location only when encodeRedirectLocation is true. The query is encoded
    /// in either case only if encodeQueryString is also true.
    /// </summary>
    private bool encodeUrl = false;
    private bool encodeQueryString = true;
    private bool encodeRedirectLocation = false;
    /// <summary>
    /// When true, a 302 reply is handled like 303: CheckResponseStatus switches the action to GET
    /// and drops the body before the redirect retry.
    /// </summary>
    private bool getOn302Redirect = false;
    /// <summary>
    /// 0 never follows redirects, 1 follows any Location, and 2 follows only when the scheme stays
    /// the same. Any other value does not follow. A non-zero value also makes ProcessHeader record
    /// Location, and it sets AllowAutoRedirect on the platform client.
    /// </summary>
    private int followRedirects = 0;
    private string redirectLocation = "";
    private string userName = "";
    private string userPassword = "";
    private string authorization = "";
    private string accept = "";
    private string acceptEncoding = "gzip, deflate";
    private string fromAddress = "";
    private string ifModifiedSince = "";
    private string referer = "";
    private string pragma = "";
    private string otherHeaders = "";
    private string statusLine = "";
    /// <summary>
    /// Starts as oe, "1.1". e() writes Range and Connection: close only when the version equals oe.
    /// </summary>
    private string httpVersion = oe;
    private string userAgent = "Contoso IPWorks HTTP/S Component - www.contoso.example";
    private bool usePlatformClient = false;
    private bool aborted = false;
    private int authAttempts = 0;
    private string wwwAuthenticate = ibz10a3.hk;
    private string proxyAuthenticate = ibz10a3.hk;
    /// <summary>
    /// Scheme word used in NTLM-style Authorization values. It starts as "NTLM" and
    /// ParseAuthChallenge replaces it with the first token of an NTLM or Negotiate challenge.
    /// </summary>
    private string authSchemeName = "NTLM";
    /// <summary>
    /// Token that follows the scheme name in an NTLM or Negotiate challenge. It is passed back into
    /// this.a(...) to build the next authorization value, and TryAuthenticate retries while it is
    /// non-empty.
    /// </summary>
    private string authChallengeData = ibz10a3.hk;
    /// <summary>
    /// When false, NTLM and Negotiate authorization is built before any challenge arrives, and the
    /// platform client gets PreAuthenticate.
    /// </summary>
    private bool authenticateAfterHeader = true;
    /// <summary>
    /// When true and oc is 4 or 5, the first round (authAttempts 0) sends Content-Length: 0 with no
    /// body. The body is sent only on a retry.
    /// </summary>
    private bool postDataAfterNtlm = true;
    private bool keepCookiesOnUrlChange = false;
    private string digestRealm = "";
    private string digestQop = "";
    private string digestNonce = "";
    private string digestOpaque = "";
    private string digestAlgorithm = "";
    /// <summary>
    /// If this starts with '*', ParseAuthChallenge keeps it instead of generating a new client
    /// nonce. BuildDigestAuthorization strips the '*' before sending.
    /// </summary>
    private string digestCnonce = "";
    /// <summary>
    /// Incremented before every Digest header is built. ComputeDigestResponse reads the same value
    /// without incrementing, so nc in the header and in the hash match.
    /// </summary>
    private int digestNonceCount = 0;
    private int urlPort = 80;
    private int defaultPort = 80;
    private string defaultScheme = "http";
    private byte[]     postData = ibz10a3.b;
    private string range = "";
    private string contentType = "";
    private string returnedContentType = "";
    private string firewallScheme = "";
    private string httpMethod = "";
    private string requestMethod = "";
    /// <summary>
    /// Cap on the bytes kept in transferredData when oj is 1. Both receive paths trim only when the
    /// cap is positive, so 0 means no cap. a(long) clamps negative values to 0.
    /// </summary>
    private long transferredDataLimit = 65536;
    /// <summary>
    /// Bytes of the last request header block written on the socket path. The SentHeaders setting
    /// reads this field.
    /// </summary>
    protected internal byte[]     pm = null;
    /// <summary>
    /// Created only while the TransferredRequest setting is On. a6 appends every outgoing block
    /// here and ad() clears it at the start of each round.
    /// </summary>
    protected internal ibz10fc pn = null;
    nsoftware.core.j2cs.ibz10i               cookies = new nsoftware.core.j2cs.ibz10i();
    /// <summary>
    /// Raw Cookie value that replaces the stored cookie list for one request. e() writes it and
    /// then clears it.
    /// </summary>
    private string httpCookies = ibz10a3.hk;
    private ibz10fc transferredHeaders = new ibz10fc();
    private ibz10fc transferredData = new ibz10fc();
    protected internal ibz10bs ps = new ibz10bs();
    private ibz10d2 events = null;
    /// <summary>
    /// -1 means no limit; b(ibz10cq) stops appending new cookies at this count, but replacements
    /// still happen.
    /// </summary>
    private int maxCookies = -1;
    /// <summary>
    /// -1 means no limit; h(name, value) stops storing headers at this count but still raises the
    /// header event.
    /// </summary>
    private int maxHeaders = -1;
    /// <summary>
    /// Response headers of the current reply, in arrival order. They are cleared before each round
    /// and searched by TryAuthenticate for Proxy-Connection.
    /// </summary>
    protected internal nsoftware.core.j2cs.ibz10i bn = new nsoftware.core.j2cs.ibz10i();
    private ibz10c1 inflater = null;
    /// <summary>
    /// -1 means the body is not compressed. Otherwise it holds ibz10br.c for gzip or ibz10br.a for
    /// deflate, as chosen from Content-Encoding.
    /// </summary>
    private int compressionType = -1;
    private nsoftware.core.j2cs.ibz10m decompressed = null;
    private byte[]        inflateBuffer = ibz10a3.b;
    /// <summary>
    /// The gzip header is parsed once per response. This flag keeps later blocks from being checked
    /// for it again.
    /// </summary>
    private bool gzipHeaderRead = false;
    private bool absoluteUri = false;
    /// <summary>
    /// Maximum number of redirects one action follows. h copies it into a countdown at the start of
    /// every action.
    /// </summary>
    private int maxRedirectAttempts = 20;
    /// <summary>
    /// Events are forwarded only when the owner implements ibz10d2; otherwise every event override
    /// below does nothing. The URL encoder is set up once here, and c(string, bool) only toggles
    /// its '/' and '=' handling per call.
    /// </summary>
    public HttpConnection(object owner, object config) : base(owner, config) {
      if (owner is ibz10d2) {
        events = (ibz10d2) owner;
      }
      urlEncoder = new ibz10g9(null, config);
      urlEncoder.e(3);
      urlEncoder.a('&', true);
      t(false);
      base.n = 80;
      Reset();
    }
    public void a(bool enable) {
      keepAlive = enable;
      if (!enable && c4()) {
        @do();
      }
    }
    public bool ac() {
      return keepAlive;
    }
    /// <summary>
    /// Each URL action entry stores the URL through ab and then runs e(int) with an action code: x
    /// uses 6 (DELETE), ag 1 (GET), ah 2 (POST) and ai 5 (PUT).
    /// </summary>
    public virtual void x(string newUrl) {
      ab(newUrl);
      e(6);
    }
    public virtual void ag(string newUrl) {
      ab(newUrl);
      e(1);
    }
    /// <summary>
    /// The aborted flag is seen by CheckAbort inside the platform-client wait and copy loops. The
    /// socket path relies on base.b1().
    /// </summary>
    public override void b1() {
      aborted = true;
      base.b1();
    }
    public virtual void ah(string newUrl) {
      ab(newUrl);
      e(2);
    }
    public virtual void ai(string newUrl) {
      ab(newUrl);
      e(5);
    }
    /// <summary>
    /// Action 4 skips credential building and only calls bd() inside h.
    /// </summary>
    public void aa() {
      e(4);
    }
    /// <summary>
    /// Linear search using ibz10cq.Equals; returns -1 when the cookie is absent. b(ibz10cq) uses
    /// the index to replace a matching cookie in place.
    /// </summary>
    public int a(ibz10cq cookie) {
      int index;
      for (index = 0; index < cookies.a(); index++) {
        if (cookie.Equals(cookies.b(index))) {
          return index;
        }
      }
      return - 1;
    }
    /// <summary>
    /// Called from SetUrl when the host or port changes. Unless keepCookiesOnUrlChange is set, it
    /// builds a new list holding only the cookies whose f() is false.
    /// </summary>
    public void bk() {
      if (!keepCookiesOnUrlChange && cookies.a() != 0) {
        nsoftware.core.j2cs.ibz10i kept;
        int index;
        ibz10cq cookie;
        kept = new nsoftware.core.j2cs.ibz10i();
        for (index = 0; index < cookies.a(); index++) {
          cookie = (ibz10cq) (cookies.d(index));
          if (!cookie.f()) {
            kept.a(cookie);
          }
        }
        cookies = kept;
      }
    }
    public void c(nsoftware.core.j2cs.ibz10f stream) {
      d(stream);
      if (stream != null)   ob = ibz10a3.hk;
    }
    /// <summary>
    /// Loads kf with the host and port that the system proxy list gives for the scheme and picks a
    /// kf mode. The mode is 7 for http, 1 for https, 3 for socks, and 0 when host or port is
    /// missing or the scheme is anything else. Going from a non-empty firewallScheme to an empty
    /// scheme first calls bd(), which resets URL and credential state.
    /// </summary>
    private void ConfigureSystemFirewall(string scheme) {
      if (firewallScheme.Length != 0 && scheme.Length == 0)   bd();
      this.firewallScheme = scheme;
      if (kf == null)   kf = new ibz10b6();
      kf.c(GetSystemProxyHost(scheme));
      kf.b(GetSystemProxyPort(scheme));
      string host = kf.b();
      int port = kf.d();
      if (host.Length == 0 || port == 0) {
        kf.a(0);
      }
      else if (scheme.Equals("http")) {
        kf.a(7);
      }
      else if (scheme.Equals("https")) {
        kf.a(1);
      }
      else if (scheme.Equals("socks")) {
        kf.a(3);
      }
      else {
        kf.a(0);
      }
    }
    
    /// <summary>
    /// Walks the ';'-separated list from ibz10bs.b() and returns on the first match. An entry with
    /// ':' but no '=' applies to every scheme except socks; an entry starting with scheme= applies
    /// to that scheme only. Example: for "http=p1:8080;https=p2:8443" and scheme https, the first
    /// entry fails both tests. In "https=p2:8443" '=' is at 5 and ':' at 8, so the host is the span
    /// from 6 to 8.
    /// </summary>
    private string GetSystemProxyHost(string scheme) {
      if (!ibz10bs.c())   return ibz10a3.hk;
      nsoftware.core.j2cs.ibz10b tokens = new nsoftware.core.j2cs.ibz10b(ibz10bs.b(), ";");
      string entry = ibz10a3.hk;
      while (tokens.c()) {
        entry = tokens.b();
        int equalsIndex = entry.IndexOf("=");
        int colonIndex = entry.IndexOf(":");
        if (equalsIndex < 0 && colonIndex > - 1 && !scheme.Equals("socks")) {
          return ibz10cn.a(entry, 0, colonIndex);
        }
        if (colonIndex > - 1 && entry.StartsWith(scheme + "=")) {
          return ibz10cn.a(entry, equalsIndex + 1, colonIndex);
        }
      }
      return ibz10a3.hk;
    }
    /// <summary>
    /// Uses the same matching as GetSystemProxyHost but parses the text after the colon as an int,
    /// 8443 in that example. It returns 0 when nothing matches or ibz10bs.c() is false.
    /// </summary>
    private int GetSystemProxyPort(string scheme) {
      if (!ibz10bs.c())   return 0;
      nsoftware.core.j2cs.ibz10b tokens = new nsoftware.core.j2cs.ibz10b(ibz10bs.b(), ";");
      string entry;
      int port = 0;
      while (tokens.c()) {
        entry = tokens.b();
        var equalsIndex = entry.IndexOf("=");
        var colonIndex = entry.IndexOf(":");
        if (colonIndex > - 1 && (equalsIndex < 0 && !scheme.Equals("socks") || entry.StartsWith(scheme + "="))) {
          return int.Parse(ibz10cn.a(entry, colonIndex + 1));
        }
      }
      return port;
    }
    /// <summary>
    /// If the scheme yields kf mode 0, the socks entry is tried instead. For http, a proxy found
    /// this way is copied into ps as server and port and kf is set back to mode 0, so
    /// PrepareConnection treats it as a ps proxy.
    /// </summary>
    public void aa(string scheme) {
      ConfigureSystemFirewall(scheme);
      if (kf.g() == 0) {
        ConfigureSystemFirewall("socks");
      }
      else if (scheme.Equals("http")) {
        ps.c(kf.b());
        ps.c(kf.d());
        kf.a(0);
      }
    }
    /// <summary>
    /// Validates the scheme (http, or https only when base.a7 is set) and picks the endpoint. It
    /// uses the ps proxy when ps.e() is set and ps.h() is not 3, and the URL host and port
    /// otherwise.
    /// </summary>
    private void PrepareConnection() {
      if (urlServer.Length == 0) {
        throw new ibz10eg(152, "No server specified in URL.");
      }
      if (!ibz10cn.c(urlScheme, "http")) {
        if (!ibz10cn.c(urlScheme, "https")) {
          throw new ibz10eg(153, "Specified URLScheme (" + urlScheme + ") is invalid.");
        }

        if (!base.a7) {
          throw new ibz10eg(153, "Specified URLScheme (" + urlScheme + ") is invalid: this edition does not support SSL URLs.");
        }
      }
      // Loads the system proxy first when ps.f() holds, so the ps checks below see the values it
      // copies.
      if (ps.f()) {
        aa(urlScheme);
      }
      if (ps.e().Length > 0 && ps.h() != 3) {
        aq(ps.e());
        n(ps.g());
      }
      else {
        aq(urlServer);
        n(urlPort);
      }
      // q(3) is chosen for http and q(1) for https. A configured proxy can then override this:
      // ProxySSL (ps.h()) 1 forces q(1), 2 forces q(3), and 3 copies the proxy into kf instead.
      if (ibz10cn.c(urlScheme, "http")) {
        q(3);
      }
      else if (base.a7 && ibz10cn.c(urlScheme, "https")) {
        q(1);
      }
      else {
        throw new ibz10eg(153, "Specified URLScheme is invalid.");
      }
      if (ps.e().Length > 0) {
        int mode = ps.h();
        switch (mode)
        {
          case 1:
            q(1);
            break;
          case 2:
            q(3);
            break;
          case 3:
            // The kf mode follows the proxy auth scheme ps.d(): 0 becomes 1, 4 stays 4 and 5 stays
            // 5. Other schemes leave the kf mode as it was, but host, port, user and password are
            // still copied.
            mode = ps.d();
            switch (mode)
            {
              case 0:
                kf.a(1);
                break;
              case 4:
                kf.a(4);
                break;
              case 5:
                kf.a(5);
                break;
            }
            kf.c(ps.e());
            kf.b(ps.g());
            kf.a(ps.k());
            kf.b(ps.j());
            break;
        }
      }
    }
    public string ae(string method) {
      return e(method, true);
    }
    public string e(string method, bool includeRequestLine) {
      // Stored for ComputeDigestResponse, which hashes the method as part of the Digest response.
      requestMethod = method;
      var defaultPortUsed = urlPort == 80;
      if (cm() != 3) {
        defaultPortUsed = urlPort == 443;
      }

      nsoftware.core.j2cs.ibz10c builder = new nsoftware.core.j2cs.ibz10c();
      if (includeRequestLine) {
        builder.a(method + " ");
        if (ps.e().Length > 0) {
          builder.a(urlScheme + "://" + urlServer);
          if (!defaultPortUsed) {
            builder.a(":" + urlPort);
          }
        }

        // With absoluteUri the whole url replaces the path, and the Host header below is left out.
        if (absoluteUri) {
          builder.a(url);
        }
        else {
          builder.a(urlPath);
        }

        builder.a(" HTTP/" + httpVersion + ibz10a3.hm);
      }

      // A caller-supplied Host is detected by comparing the first five characters of otherHeaders
      // with "host:". When found, no second Host line is added; shorter otherHeaders give an empty
      // prefix.
      var headerStart = otherHeaders.Length > 4 ? ibz10cn.a(otherHeaders, 0, 5) : "";
      if (!absoluteUri && !ibz10cn.c(headerStart, "host:")) {
        builder.a("Host: " + urlServer);
        if (!defaultPortUsed) {
          builder.a(":" + urlPort);
        }

        builder.a(ibz10a3.hm);
      }

      if (authorization.Length > 0) {
        builder.a("Authorization: " + authorization + ibz10a3.hm);
      }

      if (ps.i().Length > 0) {
        builder.a("Proxy-Authorization: " + ps.i() + ibz10a3.hm);
      }

      if (accept.Length > 0) {
        builder.a("Accept: " + accept + ibz10a3.hm);
      }

      if (allowCompression && acceptEncoding.Length > 0) {
        builder.a("Accept-Encoding: " + acceptEncoding + ibz10a3.hm);
      }

      if (fromAddress.Length > 0) {
        builder.a("From: " + fromAddress + ibz10a3.hm);
      }

      if (userAgent.Length > 0) {
        builder.a("User-Agent: " + userAgent + ibz10a3.hm);
      }

      if (ifModifiedSince.Length > 0) {
        builder.a("If-Modified-Since: " + ifModifiedSince + ibz10a3.hm);
      }

      if (referer.Length > 0) {
        builder.a("Referer: " + referer + ibz10a3.hm);
      }

      if (pragma.Length > 0) {
        builder.a("Pragma: " + pragma + ibz10a3.hm);
      }

      if (httpVersion.Equals(oe)) {
        if (range.Length > 0) {
          builder.a("Range: bytes=" + range + ibz10a3.hm);
        }

        // Connection: close is sent only when neither keep-alive nor an authentication exchange
        // needs the socket, and never when a proxy server is set.
        if (!keepAlive && !keepConnection && ps.e().Length == 0) {
          builder.a("Connection: close" + ibz10a3.hm);
        }
      }

      // A raw httpCookies value wins over the cookie list and is used for one request only.
      // Otherwise the stored cookies are joined with "; " in list order; i(index) also fills any
      // null slot before ToString is called.
      if (httpCookies.Length > 0) {
        builder.a("Cookie: ").a(httpCookies).a(ibz10a3.hm);
        httpCookies = ibz10a3.hk;
      }
      else if (cookies.a() > 0) {
        builder.a("Cookie: ").a(i(0).ToString());
        var count = cookies.a();
        for (var index = 1; index < count; index++) {
          builder.a("; ").a(i(index).ToString());
        }

        builder.a(ibz10a3.hm);
      }

      // Hook for subclasses to add headers before the body headers; it does nothing here.
      n(builder);
      // Body headers are written when there is post data, an upload stream, an attached file name,
      // or the action is POST (2) or PUT (5), so an empty POST still gets a length. With chunked
      // encoding, Transfer-Encoding replaces Content-Length. Otherwise the length is
      // postData.Length plus cb(): 10 bytes of post data and a cb() of 90 give "Content-Length:
      // 100".
      if (!((postData == null || postData.Length <= 0) && base.e == null && (base.f == null || base.f.Length <= 0) && currentAction != 2 && currentAction != 5)) {
        if (!(postDataAfterNtlm && (oc == 4 || oc == 5)) || authAttempts != 0) {
          if (contentType.Length > 0) {
            builder.a("Content-Type: " + contentType + ibz10a3.hm);
          }

          if (useChunkedEncoding) {
            builder.a("Transfer-Encoding: chunked" + ibz10a3.hm);
          }
          else {
            var contentLength = postData.Length + cb();
            builder.a("Content-Length: " + contentLength + ibz10a3.hm);
          }
        }
        else {
          // First NTLM or Negotiate round with postDataAfterNtlm: the length is announced as zero
          // because d() holds the body back until authAttempts is above 0.
          builder.a("Content-Length: 0" + ibz10a3.hm);
        }
      }

      if (otherHeaders.Length > 0) {
        builder.a(otherHeaders);
      }

      // The empty line that ends the header block; any otherHeaders value is appended just before
      // it.
      builder.a(ibz10a3.hm);
      return builder.a();
    }
    private byte[]        BuildRequestBytes(string method) {
      return ((ibz10a3)this).s.a(ae(method));
    }
    protected internal virtual void n(nsoftware.core.j2cs.ibz10c builder) {
    }
    /// <summary>
    /// Sends the request through HttpWebRequest instead of the socket path. Credentials come from
    /// oc and userName. Headers are rebuilt by parsing e(method, false), so both paths send the
    /// same header values. Restricted headers are set through typed properties, and Connection,
    /// Host, Proxy-Authorization and Transfer-Encoding are skipped because KeepAlive, the URI,
    /// Proxy and SendChunked cover them.
    /// </summary>
    private void SendWithPlatformClient(string method, bool hasBody) {
      var requestUrl = urlScheme + "://" + urlServer + ":" + urlPort + urlPath;
      var request = (System.Net.HttpWebRequest) System.Net.WebRequest.Create(new System.Uri(requestUrl));
      request.Method = method;
      // True only when there is no user name, oc is not 4 or 5, and oc is not 2. Only then is the
      // Authorization line built by e() copied below, so a Basic or Digest value is never sent
      // alongside a NetworkCredential.
      bool noCredentials = false;
      if (oc == 2) {
        request.Headers["Authorization"] = authorization;
      }
      if ((userName == null || userName.Length == 0) && (oc == 4 || oc == 5)) {
        request.Credentials = System.Net.CredentialCache.DefaultCredentials;
      }
      else if (userName != null && userName.Length > 0) {
        request.Credentials = new System.Net.NetworkCredential(userName, userPassword, kb);
      }
      else if (oc != 2) {
        noCredentials = true;
      }

      request.AllowAutoRedirect = followRedirects == 0 ? false : true;
      request.SendChunked = useChunkedEncoding;
      request.KeepAlive = keepAlive;
      request.PreAuthenticate = !authenticateAfterHeader;
      if (contentType != null && contentType.Length > 0) {
        request.ContentType = contentType;
      }

      // With write buffering off, the body is streamed. The Content-Length line copied from e(),
      // or SendChunked, must therefore be set before the request stream is opened.
      request.AllowWriteStreamBuffering = false;

      var requestHeaders = new nsoftware.core.j2cs.ibz10i();
      ibz10b5.b(requestHeaders, e(method, false));
      foreach(ibz10gl header in requestHeaders) {
        var headerName = header.b();
        if (headerName.Equals("Accept")) {
          request.Accept = header.a();
        }
        else if (headerName.Equals("Authorization")) {
          if (noCredentials) {
            request.Headers[header.b()] = header.a();
          }
        }
        else if (headerName.Equals("Connection")) {
          continue;
        }
        else if (headerName.Equals("Content-Type")) {
          request.ContentType = header.a();
        }
        else if (headerName.Equals("Content-Length")) {
          request.ContentLength = long.Parse(header.a());
        }
        else if (headerName.Equals("Host")) {
          continue;
        }
        else if (headerName.Equals("If-Modified-Since")) {
          request.IfModifiedSince = DateTime.Parse(header.a());
        }
        else if (headerName.Equals("Proxy-Authorization")) {
          continue;
        }
        else if (headerName.Equals("Referer")) {
          request.Referer = header.a();
        }
        else if (headerName.Equals("Transfer-Encoding")) {
          continue;
        }
        else if (headerName.Equals("User-Agent")) {
          request.UserAgent = header.a();
        }
        else {
          request.Headers[header.b()] = header.a();
        }
      }
      // When kf.c() holds, the platform default proxy is used. Otherwise kf modes 1, 4 and 5
      // become an explicit WebProxy with the kf user credentials, or default credentials when no
      // user is set. Mode 0 connects directly and every other mode throws error 118.
      if (kf.c()) {
        request.Proxy = System.Net.WebProxy.GetDefaultProxy();
      }
      else {
        switch (kf.g())
        {
          case 1:
          case 4:
          case 5:
            request.Proxy = new System.Net.WebProxy(kf.b(), kf.d());
            if (kf.i() != null && kf.i().Length > 0) {
              request.Proxy.Credentials = new System.Net.NetworkCredential(kf.i(), kf.h());
            }
            else {
              request.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials;
            }
            break;
          case 0:
            break;
          default:
            throw new ibz10eg(118, "Only HTTP/NTLM/NEGOTIATE firewall tunnels are support with platform client.");
        }
      }
      System.IAsyncResult asyncResult = null;
      var completion = new ibz10r();
      if (hasBody) {
        System.IO.Stream requestStream = null;
        try {
          asyncResult = request.BeginGetRequestStream(new System.AsyncCallback(OnAsyncComplete), completion);
          // The async call is awaited in 100 ms steps. Each step calls CheckAbort and dq(), so an
          // abort or other pending work is handled while the platform call is running.
          while (!completion.a) {
            CheckAbort(request);
            dq();
            asyncResult.AsyncWaitHandle.WaitOne(100);
          }
          requestStream = request.EndGetRequestStream(asyncResult);
        }
        catch (System.Net.WebException ex) {
          throw new ibz10eg(ex, 151, "Cannot get HTTP request stream: " + ibz10eg.c(ex));
        }
        try {
          // An upload stream from base.e takes priority. The attached file is opened only when
          // there is no stream, and a file opened here is always closed afterwards.
          System.IO.Stream upload = nsoftware.core.j2cs.ibz10f.a(base.e);
          bool closeUpload = base.ag;
          string uploadName = "UploadStream";
          if (upload == null && base.f != null && base.f.Length > 0) {
            try {
              upload = new System.IO.FileStream(base.f, System.IO.FileMode.Open, System.IO.FileAccess.Read);
              uploadName = "AttachedFile";
              closeUpload = true;
            }
            catch (System.IO.IOException ex) {
              throw new ibz10eg(ex, 151, "Cannot open AttachedFile: " + ibz10eg.c(ex));
            }
          }

          // Progress bookkeeping: base.m[0].qg is set to the total body size before writing and
          // base.l counts the bytes written. a5 passes base.m[direction].a(bytes) on as the
          // percent.
          base.l = 0;
          base.m[0].qg = 0;
          if (postData != null) {
              base.m[0].qg += postData.Length;
          }
          if (upload != null) {
              base.m[0].qg += upload.Length;
          }

          if (postData != null) {
            try {
              int remaining = postData.Length;
              int offset = 0;
              // Post data is written in slices of at most 4096 bytes with a progress event after
              // each. Example: 10000 bytes go out as 4096, 4096 and 1808, and the loop ends when
              // the next slice size is 0.
              int chunk = System.Math.Min(remaining, 4096);
              while (chunk > 0) {
                CheckAbort(request);
                requestStream.Write(postData, offset, chunk);
                base.l += chunk;
                a5(0, base.l, postData);
                remaining -= chunk;
                offset += chunk;
                chunk = System.Math.Min(remaining, 4096);
              }
            }
            catch (System.IO.IOException ex) {
              throw new ibz10eg(ex, 151, "Cannot upload data: " + ibz10eg.c(ex));
            }
          }

          if (upload != null) {
            try {
              var count = 0;
              var buffer = new byte[4096];
              while ((count = upload.Read(buffer, 0, buffer.Length)) > 0) {
                CheckAbort(request);
                requestStream.Write(buffer, 0, count);
                base.l += count;
                this.a(0, base.l, buffer, 0, count);
              }
            }
            catch (System.IO.IOException ex) {
              throw new ibz10eg(ex, 151, "Cannot upload " + uploadName + ": " + ibz10eg.c(ex));
            }
            finally {
              if (closeUpload) {
                upload.Close();
              }
            }
          }
        }
        finally {
          if (requestStream != null)   requestStream.Dispose();
        }
      }

      var statusCode = 0;
      string statusText = "";
      completion.a = false;
      System.Net.HttpWebResponse response = null;
      try {
        asyncResult = request.BeginGetResponse(new System.AsyncCallback(OnAsyncComplete), completion);
        while (!completion.a) {
          CheckAbort(request);
          dq();
          asyncResult.AsyncWaitHandle.WaitOne(100);
        }
        response = (System.Net.HttpWebResponse) request.EndGetResponse(asyncResult);
      }
      catch (System.Net.WebException ex) {
        if (ex.Response != null) {
          response = (System.Net.HttpWebResponse) ex.Response;
        }
        else {
          throw new ibz10eg(ex, 151, "Cannot retrieve HTTP response: " + ibz10eg.c(ex));
        }
      }
      catch (System.Exception ex) {
        throw new ibz10eg(ex, 151, "Cannot retrieve HTTP response: " + ibz10eg.c(ex));
      }

      try {
        statusCode = (int) response.StatusCode;
        statusText = response.StatusDescription;
        // The status event reports the configured version from bl(), not the version the server
        // replied with.
        b9(bl(), statusCode, statusText);
        statusLine = "HTTP/" + bl() + " " + statusCode + " " + statusText;
        requestHeaders.Clear();
        // Each value of a repeated header goes through ProcessHeader separately, so Set-Cookie
        // values are added one at a time and a later challenge overwrites an earlier one.
        foreach (string headerName in response.Headers.Keys) {
          foreach (string headerValue in response.Headers.GetValues(headerName)) {
            ProcessHeader(headerName, headerValue);
          }
        }

        try {
          var responseStream = response.GetResponseStream();
          try {
            cc();
            transferredData.c();
            // The sink is chosen the same way as on the socket path: oj 2 when cf() holds, with
            // b(0L) called first when ob is non-empty, and oj 1 otherwise.
            if (cf()) {
              oj = 2;
              if (ob != null && ob.Length > 0) {
                ((TransferConnection)this).b(0L);
              }
            }
            else {
              oj = 1;
            }

            int count = 0;
            var buffer = new byte[4096];
            while ((count = responseStream.Read(buffer, 0, buffer.Length)) > 0) {
              CheckAbort(request);
              bytesTransferred += count;
              if (oj == 1) {
                if (transferredDataLimit > 0) {
                  // Keeps only the part of this read that fits under the limit. Example: with a
                  // limit of 65536, 65000 bytes before this read and a count of 4096, the count
                  // becomes 536. Every later read gets max(0, negative) = 0, so nothing more is
                  // stored, though progress events still fire.
                  count = (int) System.Math.Max(0, System.Math.Min(count, transferredDataLimit - (bytesTransferred - count)));
                }

                if (count > 0) {
                  transferredData.c(buffer, 0, count);
                }

                this.a5(1, bytesTransferred, ibz10cn.i(buffer, 0, count));
                continue;
              }

              if (oj == 2) {
                try {
                  this.a(buffer, 0, count, ibz10a3.b);
                  a5(1, bytesTransferred, ibz10a3.b);
                }
                catch (ibz10eg ex) {
                  oj = 0;
                  ((ibz10a3)this).d(ex);
                  g(ex);
                }
              }
            }
          }
          finally {
            if (responseStream != null)   responseStream.Dispose();
          }
        }
        catch (Exception ex) {
          throw new ibz10eg(ex, 151, "HTTP protocol error. Cannot read reply: " + ibz10eg.c(ex));
        }
        finally {
          // Runs after the body even when reading failed, so a non-2xx status still turns into an
          // ibz10eg with the codes h examines.
          CheckResponseStatus();
        }
      }
      finally {
        if (response != null)   ((System.IDisposable) response).Dispose();
      }
    }
    
    
    /// <summary>
    /// Completion callback for both async calls. It only sets the flag that the polling loops wait
    /// on, and that flag is cleared again before the response is requested.
    /// </summary>
    private void OnAsyncComplete(System.IAsyncResult result) {
      ibz10r completion = result.AsyncState as ibz10r;
      completion.a = true;
    }
    /// <summary>
    /// Once b1 has set aborted, the web request is aborted and dy() is called from inside the
    /// polling or copy loop.
    /// </summary>
    private void CheckAbort(System.Net.HttpWebRequest request) {
      if (aborted) {
        request.Abort();
        dy();
      }
    }
    /// <summary>
    /// Runs one request and reply on the socket path. Per-response state is cleared before sending,
    /// because ProcessHeader fills it again from the new reply. ReadResponse runs in finally, so
    /// the status and headers are parsed even when the upload throws.
    /// </summary>
    protected internal void d(string method, bool hasBody) {
      base.m[1].qg = 0;
      statusLine = "";
      wwwAuthenticate = "";
      proxyAuthenticate = "";
      bn.Clear();
      transferredHeaders.c();
      // The endpoint is chosen only when c4() is false, so a kept-alive connection keeps its
      // target for follow-up rounds.
      if (!c4()) {
        PrepareConnection();
      }

      // A non-empty httpMethod replaces the verb chosen by the action, although the action code
      // still decides whether a body is sent.
      if (httpMethod.Length > 0) {
        method = httpMethod;
      }

      if (usePlatformClient) {
        aborted = false;
        SendWithPlatformClient(method, hasBody);
        return;
      }

      if (!c4()) {
        ce();
      }

      pm = BuildRequestBytes(method);
      try {
        this.b(pm, 1);
        long bodyLength = 0;
        // Same rule as the body headers: the first NTLM or Negotiate round with postDataAfterNtlm
        // sends no body. Otherwise the length is cb() plus the post data length.
        if (hasBody && !(postDataAfterNtlm && (oc == 4 || oc == 5) && !(authAttempts > 0))) {
          bodyLength = cb() + postData.Length;
        }

        if (bodyLength > 0) {
          base.m[0].qg = bodyLength;
          base.l = 0;
          // The direction-0 start and end events fire only when redirectLocation is empty.
          if (redirectLocation.Length == 0) {
            b7(0);
          }

          if (postData.Length > 0) {
            // Post data is wrapped as an ibz10f source so it goes through the same upload loop as
            // the stream and the file.
            UploadSource(new nsoftware.core.j2cs.RsaKeyFactory(postData), "PostData", true);
          }

          if (base.e != null) {
            UploadSource(base.e, "UploadStream", base.ag);
            // When base.ag is set, UploadSource closes the stream and it is dropped here, so a
            // retry does not read it again.
            if (base.ag) {
              base.e = null;
            }
          }
          else if (base.f != null && base.f.Length > 0) {
            try {
              UploadSource(new nsoftware.core.j2cs.ibz10j(base.f), "AttachedFile", true);
            }
            catch (System.IO.IOException ex) {
              throw new ibz10eg(ex, 151, "Cannot open AttachedFile: " + ibz10eg.c(ex));
            }
          }

          // In chunked mode this writes the final zero-size chunk and the empty trailer after all
          // sources.
          if (useChunkedEncoding) {
            base.d("0" + ibz10a3.hm + ibz10a3.hm, 1);
          }

          if (redirectLocation.Length == 0) {
            b5(0);
          }
        }
      }
      finally {
        ReadResponse();
      }
    }
    /// <summary>
    /// Copies one source to the connection in 8192-byte reads. In chunked mode each block is
    /// preceded by a size line from ibz10cn.a(count) and followed by ibz10a3.k. Any failure is
    /// rethrown as error 151 naming the source, and errors while closing the source are swallowed.
    /// </summary>
    private void UploadSource(nsoftware.core.j2cs.ibz10f source, string sourceName, bool closeSource) {
      try {
        int count = 0;
        byte[]       buffer = new byte[8192];
        while ((count = source.bh(buffer, 0, buffer.Length)) > 0) {
          if (useChunkedEncoding) {
            base.d(ibz10cn.a(count) + ibz10a3.hm, 1);
          }

          ((ibz10e9)this).a(buffer, 0, count, 2);
          if (useChunkedEncoding) {
            this.b(ibz10a3.k, 1);
          }
        }
      }
      catch (Exception ex) {
        string message = "Cannot upload " + sourceName + ": " + ibz10eg.c(ex);
        throw new ibz10eg(ex, 151, message);
      }
      finally {
        if (closeSource) {
          try {
            source.di();
          }
          catch (System.IO.IOException) {
            // ignore errors from trying to close the file
          }
        }
      }
    }
    /// <summary>
    /// Returns the second token of the status line, the status code. "HTTP/1.1 404 Not Found" gives
    /// "404". Any failure, including a null line or one with a single token, becomes error 151 that
    /// quotes the line.
    /// </summary>
    protected internal string ad(string line) {
      try {
        nsoftware.core.j2cs.ibz10b tokens = new nsoftware.core.j2cs.ibz10b(line);
        tokens.b();
        return tokens.b();
      }
      catch (Exception) {
        string message = "Http protocol error. Cannot parse status line";
        if (line != null) {
          message = message + " \"" + line + "\"";
        }

        message += ".";
        throw new ibz10eg(151, message);
      }
    }
    /// <summary>
    /// Returns the text after the code plus one following character, the reason phrase. In
    /// "HTTP/1.1 404 Not Found" the code starts at 9, so the text from 13 gives "Not Found". Unlike
    /// ad, it returns ibz10a3.hk on failure instead of throwing.
    /// </summary>
    protected internal string an(string line) {
      try {
        nsoftware.core.j2cs.ibz10b tokens = new nsoftware.core.j2cs.ibz10b(line);
        tokens.b();
        string code = tokens.b();
        return ibz10cn.a(line, line.IndexOf(code) + code.Length + 1);
      }
      catch (Exception) {
        return ibz10a3.hk;
      }
    }
    /// <summary>
    /// Reads status lines while c4() holds and oh stays 0. After each one it enters header state
    /// and spins dq() until a3 moves oh off 1. A 1xx or empty status sends a3 back to 0, so the
    /// loop reads the next status line. Afterwards it waits for oh 3, or 2 when the action is HEAD
    /// (3), because HEAD replies carry no body.
    /// </summary>
    private void ReadResponse() {
      try {
        oh = 0;
        SetReadMode(true, 0);
        while (c4() && oh == 0) {
          statusLine = ck();
          try {
            var code = ad(statusLine);
            var description = an(statusLine);
            // A code that int.Parse rejects becomes error 151 that quotes ((ibz10e9)this).a5.
            // statusLine is then replaced with that same value.
            b9(bl(), int.Parse(code), description);
          }
          catch (System.FormatException) {
            string message = "Http protocol error. Cannot parse response code in \"" + ((ibz10e9)this).a5 + "\".";
            throw new ibz10eg(151, message);
          }
          statusLine = ((ibz10e9)this).a5;
          transferredHeaders.c();
          bn.Clear();
          oh = 1;
          t(true);
          while (oh == 1) {
            dq();
          }
        }

        while (c4() && !(oh == 3 || (currentAction == 3 && oh == 2))) {
          dq();
        }

        CheckResponseStatus();
      }
      finally {
        t(false);
      }
      // The direction-1 end event is skipped while a redirect is pending, because that reply's
      // body is not delivered.
      if (redirectLocation.Length == 0) {
        b5(1);
      }
    }
    /// <summary>
    /// Turns the final status into errors. An unanswerable challenge because the scheme is 3 gives
    /// 160, and a Range request not answered with 206 gives 155. Any other non-2xx gives 151 with
    /// the text after the first space, e.g. "HTTP protocol error. 404 Not Found.". A 2xx reply
    /// passes silently.
    /// </summary>
    private void CheckResponseStatus() {
      var code = ad(statusLine);
      if (wwwAuthenticate.Length > 0 && oc == 3) {
        throw new ibz10eg(160, "Server requires authentication and AuthScheme was set to authNone.");
      }

      if (proxyAuthenticate.Length > 0 && ps.d() == 3) {
        throw new ibz10eg(160, "Server requires proxy authentication and proxy AuthScheme was set to authNone.");
      }

      if (range.Length > 0 && !code.Equals("206")) {
        var message = "Range operation is not supported by server. Set range to empty to retrieve the entire page.";
        throw new ibz10eg(155, message);
      }

      if (!code.StartsWith("2")) {
        // For GET or HEAD, a 304 or 305 clears redirectLocation so TryRedirect does not follow its
        // Location.
        if ((currentAction == 1 || currentAction == 3) && (code.Equals("304") || code.Equals("305"))) {
          redirectLocation = "";
        }

        // A 303, or a 302 with getOn302Redirect, switches the action to GET and drops the post
        // data and upload stream before the redirect retry. The stream is closed first when
        // base.ag says this object owns it.
        if ((code.Equals("303") || (code.Equals("302") && getOn302Redirect))) {
          currentAction = 1;
          postData = ibz10a3.b;
          if (base.ag && base.e != null) {
            try {
              base.e.di();
            }
            catch (System.IO.IOException) {
            }
          }

          base.e = null;
        }

        var message = "HTTP protocol error. " + ibz10cn.a(statusLine, statusLine.IndexOf(' ') + 1) + ".";
        throw new ibz10eg(151, message);
      }
    }
    /// <summary>
    /// Radix 10 is used for Content-Length and 16 for chunk size lines; "1a" with radix 16 gives
    /// 26. A negative or unparsable value becomes error 151 that quotes the value.
    /// </summary>
    private long ParseLength(string value, int radix) {
      try {
        long result = radix != 10 ? System.Convert.ToInt64(value, radix) : long.Parse(value);
        if (result >= 0) {
          return result;
        }
      }
      catch (Exception) {
      }

      string message = "HTTP protocol error. Value " + value + " not valid.";
      throw new ibz10eg(151, message);
    }
    /// <summary>
    /// Extracts the value of key= from a challenge and drops the enclosing quotes. Scanning ends at
    /// a comma seen while the quote count is 0. In realm="a,b", nonce="x" the value for realm
    /// starts after the quote, and the inner comma is skipped because the count is 1. The closing
    /// quote lowers it to 0, the next comma ends the value and the quote before it is trimmed,
    /// giving a,b. A missing key returns ibz10a3.hk.
    /// </summary>
    internal static string b(string header, string key) {
      int start = 0;
      int end = - 1;
      int quotes = 0;
      start = header.IndexOf(key + "=");
      if (start == - 1)   return ibz10a3.hk;
      start += key.Length + 1;
      if (header[start] == '\"')   start = start + (++quotes);
      var index = start;
      while (end == - 1 && index < header.Length) {
        switch (header[index])
        {
          case ',':
            if (quotes == 0)   end = index;
            if (end > 0 && header[end - 1] == '\"')   end--;
            break;
          case '\"':
            quotes--;
            break;
        }

        index++;
      }

      // With no ending comma the value runs to the end of the header, minus a trailing quote.
      if (end == - 1)   end = header[header.Length - 1] == '\"' ? header.Length - 1 : header.Length;
      return ibz10cn.a(header, start, end);
    }
    /// <summary>
    /// Sets keepConnection for any non-empty challenge. NTLM and Negotiate challenges only store
    /// the scheme word and the optional token. Any other challenge is read as Digest: the algorithm
    /// defaults to MD5, and the qop list is reduced to the first of auth or auth-int, so
    /// "auth-int,auth" picks auth-int.
    /// </summary>
    private void ParseAuthChallenge(string challenge) {
      if (challenge.Length == 0) {
        return;
      }

      this.keepConnection = true;
      string lowerChallenge = challenge.ToLower();
      if (lowerChallenge.StartsWith("ntlm") || lowerChallenge.StartsWith("negotiate")) {
        nsoftware.core.j2cs.ibz10b tokens = new nsoftware.core.j2cs.ibz10b(challenge);
        this.authSchemeName = tokens.b();
        if (tokens.c()) {
          this.authChallengeData = tokens.b();
        }
        else {
          this.authChallengeData = ibz10a3.hk;
        }

        return;
      }

      digestQop = b(challenge, "qop");
      digestAlgorithm = b(challenge, "algorithm");
      if (digestAlgorithm.Length == 0)   digestAlgorithm = "MD5";
      digestRealm = b(challenge, "realm");
      digestNonce = b(challenge, "nonce");
      digestOpaque = b(challenge, "opaque");
      if (digestQop.Length > 0) {
        string[]       options = ibz10cn.a(digestQop, ",", true);
        digestQop = "";
        for (int index = 0; index < options.Length; index++) {
          if (options[index].Equals("auth") || options[index].Equals("auth-int")) {
            digestQop = options[index];
            break;
          }
        }
      }

      // A new client nonce is made only when a qop was chosen and none is pinned with '*'. It is
      // hashed from the challenge fields plus ibz10l.a(), and the nonce count restarts at 0.
      if (digestQop.Length > 0 && !digestCnonce.StartsWith("*")) {
        this.digestCnonce = digestQop + digestAlgorithm + digestRealm + digestNonce + digestOpaque + nsoftware.core.j2cs.ibz10l.a();
        digestCnonce = HashHex(6, digestCnonce);
        this.digestNonceCount = 0;
      }
    }
    /// <summary>
    /// Handles one response header for both send paths. Unless a redirect is pending, the header is
    /// first stored and announced through h(name, value). The lowercased name then selects the
    /// branch, matched by prefix, and a later matching header overwrites fields set by an earlier
    /// one.
    /// </summary>
    private void ProcessHeader(string name, string value) {
      if (this.redirectLocation.Length == 0) {
        this.h(name, value);
      }

      name = name.ToLower();
      // Location is kept only when following is enabled and the current status starts with 3. An
      // unparsable status line is ignored here.
      if (name.StartsWith("location") && followRedirects != 0) {
        try {
          if (ad(statusLine).StartsWith("3")) {
            redirectLocation = value;
          }
        }
        catch (ibz10eg) {
        }
      }
      else if (name.StartsWith("www-authenticate")) {
        string lowerValue = value.ToLower();
        // A challenge is accepted only when it names a scheme that oc allows: 0 Basic, 1 Digest, 4
        // NTLM, 5 Negotiate. 6 accepts any of them.
        if ((oc == 6 || oc == 0) && lowerValue.IndexOf("basic") > - 1) {
          wwwAuthenticate = value;
          ParseAuthChallenge(wwwAuthenticate);
        }
        else if ((oc == 6 || oc == 1) && lowerValue.IndexOf("digest") > - 1) {
          wwwAuthenticate = value;
          ParseAuthChallenge(wwwAuthenticate);
        }
        else if ((oc == 6 || oc == 4) && lowerValue.IndexOf("ntlm") > - 1) {
          wwwAuthenticate = value;
          ParseAuthChallenge(wwwAuthenticate);
        }
        else if ((oc == 6 || oc == 5) && lowerValue.IndexOf("negotiate") > - 1) {
          wwwAuthenticate = value;
          ParseAuthChallenge(wwwAuthenticate);
        }
      }
      else if (name.StartsWith("proxy-authenticate")) {
        // The proxy list differs: with scheme 4 it accepts either ntlm or negotiate, and no case
        // handles 5.
        int proxyScheme = ps.d();
        string lowerValue = value.ToLower();
        if ((proxyScheme == 6 || proxyScheme == 0) && lowerValue.IndexOf("basic") > - 1) {
          proxyAuthenticate = value;
          ParseAuthChallenge(proxyAuthenticate);
        }
        else if ((proxyScheme == 6 || proxyScheme == 1) && lowerValue.IndexOf("digest") > - 1) {
          proxyAuthenticate = value;
          ParseAuthChallenge(proxyAuthenticate);
        }
        else if ((proxyScheme == 6 || proxyScheme == 4) && (lowerValue.IndexOf("ntlm") > - 1 || lowerValue.IndexOf("negotiate") > - 1)) {
          proxyAuthenticate = value;
          ParseAuthChallenge(proxyAuthenticate);
        }
      }
      else if (allowCompression && name.StartsWith("content-encoding")) {
        // gzip is checked before deflate. Choosing either creates a new inflater and a 65536-byte
        // output buffer and clears the gzip header flag.
        if (value.IndexOf("gzip") > - 1) {
          compressionType = ibz10br.c;
        }
        else if (value.IndexOf("deflate") > - 1) {
          compressionType = ibz10br.a;
        }

        if (compressionType != - 1) {
          inflater = new ibz10c1();
          decompressed = new nsoftware.core.j2cs.ibz10m();
          inflateBuffer = new byte[65536];
          gzipHeaderRead = false;
        }
      }
      else if (name.StartsWith("content-length") && transferMode == 0) {
        try {
          remainingLength = this.ParseLength(value.Trim(), 10);
          base.m[1].qg = remainingLength;
          transferMode = 1;
        }
        catch (ibz10eg ex) {
          g(ex);
          try {
            n(false);
          }
          catch (ibz10eg) {
            // ignore errors trying to stop things, they're already out of sync
          }

          ((ibz10a3)this).d(ex);
        }
      }
      else if (name.StartsWith("transfer-encoding")) {
        transferMode = 2;
      }
      else if (name.StartsWith("content-type")) {
        // Only the media type before ';' is kept: "text/html; charset=utf-8" becomes "text/html".
        int end = value.IndexOf(";");
        if (end == - 1)   end = value.Length;
        returnedContentType = ibz10cn.a(value, 0, end);
      }
      else if (name.StartsWith("set-cookie")) {
        ibz10cq cookie = ibz10cq.a(value);
        if (cookie != null)   this.b(cookie);
      }
    }
    /// <summary>
    /// Called with each received line when lineMode is set, or with each fixed-size block
    /// otherwise. In state 1 each non-empty line is a header and the empty line ends the headers.
    /// State 2 handles chunk size lines, trailers and body bytes.
    /// </summary>
    public override void a3(byte[]        data, bool lineMode) {
      int length;
      switch (oh)
      {
        case 1:
          if (data.Length > 0) {
            // The raw header lines are collected in transferredHeaders, which b3() returns.
            transferredHeaders.d(data).c(ibz10a3.k);
            string line = ibz10cn.b(data);
            var name = ibz10b5.b(line);
            var value = ibz10b5.a(line);
            ProcessHeader(name, value);
          }
          else {
            try {
              // An interim 1xx reply, or no status line at all, resets framing and returns to
              // state 0 so ReadResponse reads the next status line.
              if (statusLine.Length == 0 || ad(statusLine).StartsWith("1")) {
                transferMode = 0;
                oh = 0;
                t(false);
                break;
              }
            }
            catch (ibz10eg ex) {
              g(ex);
            }

            int status = int.Parse(ad(statusLine));
            // There is no body when Content-Length is 0 or the status is 204. The reply completes
            // at once and reading returns to line mode.
            if ((transferMode == 1 && remainingLength == 0) || status == 204) {
              oh = 3;
              SetReadMode(true, 0);
              break;
            }

            oh = 2;
            if (redirectLocation.Length == 0) {
              bool writeToFile = cf();
              bool success;
              // Only 200 and 206 may go to the cf() sink; with a Range request set, other statuses
              // may too. Every other reply is kept in memory (oj 1).
              switch (status)
              {
                case 206:
                  success = true;
                  break;
                case 200:
                  success = true;
                  break;
                default:
                  success = range.Length != 0;
                  break;
              }

              if (!success)         {
                writeToFile = false;
              }

              if (writeToFile)         {
                oj = 2;
                if (ob.Length > 0) {
                  try {
                    ((TransferConnection)this).b(0L);
                  }
                  catch (ibz10eg ex) {
                    ((ibz10a3)this).d(ex);
                    g(ex);
                  }
                }
              }
              else {
                oj = 1;
              }

              b7(1);
            }

            // Length-framed bodies are read in blocks of at most c2(), and the last block is sized
            // to the remainder. With Content-Length 100 and c2() 4096, one 100-byte block is
            // requested. Chunked bodies stay in line mode to read the first size line.
            if (transferMode != 2) {
              if (transferMode == 1 && remainingLength < c2()) {
                SetReadMode(false, remainingLength);
              }
              else {
                SetReadMode(false, c2());
              }
            }
          }
          break;
        case 2:
          // A size line is hex: "400" means 1024 bytes, read as one block in mode 3. A size of 0
          // moves to trailer mode 4. The empty line after each chunk's data arrives with zero
          // length and is skipped. A bad size stops reading with a(false, false) and records the
          // error.
          if (transferMode == 2 && lineMode) {
            if (data.Length > 0) {
              try {
                this.remainingLength = this.ParseLength(ibz10cn.b(data).Trim(), 16);
                if (this.remainingLength == 0) {
                  transferMode = 4;
                }
                else {
                  transferMode = 3;
                  SetReadMode(false, remainingLength);
                }
              }
              catch (ibz10eg ex) {
                try {
                  ((ibz10e9)this).a(false, false);
                }
                catch (ibz10eg) {
                  // ignore exceptions trying to stop things, they are already out of sync
                }

                ((ibz10a3)this).d(ex);
              }
            }
          }
          else if (transferMode == 4) {
            // Trailer lines go to transferredHeaders and the header list like normal headers. The
            // empty line after them ends the reply.
            if (data.Length > 0) {
              transferredHeaders.d(data).c(ibz10a3.k);
              var line = ibz10cn.b(data);
              var name = ibz10b5.b(line);
              var value = ibz10b5.a(line);
              if (redirectLocation.Length == 0) {
                h(name, value);
              }
            }
            else {
              oh = 3;
            }
          }
          else {
            if (redirectLocation.Length == 0) {
              length = data.Length;
              // Bytes past the announced length or chunk size are cut off, and the remainder is
              // reduced by what is consumed.
              if (transferMode == 3 || transferMode == 1) {
                length = (int) (System.Math.Min(length, remainingLength));
                remainingLength -= length;
              }

              // The wire byte count is saved before decompression, so bytesTransferred and
              // progress count received bytes, not inflated ones.
              int received = length;
              if (inflater != null) {
                int offset = 0;
                // Parses the gzip header from the first block only. It needs the magic bytes 31,
                // 139 and method 8, then a flag byte with its top three bits clear, then skips six
                // bytes for time, extra flags and OS. Optional parts follow: an extra field whose
                // two-byte little-endian length is skipped (0x10, 0x00 skips 16), zero-terminated
                // name and comment, and a two-byte header CRC. The whole header must fit inside
                // this block.
                if (compressionType == ibz10br.c && !gzipHeaderRead) {
                  if (length < 10 || !(data[offset++] == 31 && data[offset++] == 139 && data[offset++] == 8)) {
                    throw new ibz10eg(102, "The GZIP header is invalid.");
                  }

                  var flags = data[offset++];
                  if ((flags & 0xe0) > 0) {
                    throw new ibz10eg(102, "The GZIP header is invalid.");
                  }

                  offset += 4;
                  offset++;
                  offset++;
                  if ((flags & 0x04) > 0) {
                    if (offset + 2 > length) {
                      throw new ibz10eg(102, "The GZIP header is invalid.");
                    }

                    int next = data[offset++];
                    if (next == - 1) {
                      throw new ibz10eg(102, "The GZIP header is invalid.");
                    }

                    var lowByte = (byte) (next & 0xff);
                    next = data[offset++];
                    if (next == - 1) {
                      throw new ibz10eg(102, "The GZIP header is invalid.");
                    }

                    var highByte = (byte) (next & 0xff);
                    byte[]          extra = new byte[lowByte + (highByte << 8)];
                    for (var index = 0; index < extra.Length; index++) {
                      offset++;
                    }

                    if (offset > length) {
                      throw new ibz10eg(102, "The GZIP header is invalid.");
                    }
                  }

                  if ((flags & 0x08) > 0)
                    offset = SkipGzipField(data, offset, length);

                  if ((flags & 0x10) > 0)
                    offset = SkipGzipField(data, offset, length);

                  if ((flags & 0x02) > 0) {
                    offset++;
                    offset++;
                    if (offset > length) {
                      throw new ibz10eg(102, "The GZIP header is invalid.");
                    }
                  }

                  gzipHeaderRead = true;
                }

                // Feeds the rest of the block to the inflater and drains it into decompressed
                // until inflater.c() reports 0. The inflated bytes then replace data, and the
                // collector is emptied with b() for the next block.
                inflater.b(data, offset, length - offset);
                int inflated = 0;
                do {
                  inflated = inflater.a(inflateBuffer, 0, inflateBuffer.Length);
                  decompressed.dg(inflateBuffer, 0, inflated);
                }
                while (inflater.c() > 0);
                data = decompressed.c();
                length = data.Length;
                decompressed.b();
              }

              // The memory cap uses bytesTransferred before this block is added. With a limit of
              // 65536 and 65000 already counted, a 4096-byte block is trimmed to 536.
              if (oj == 1 && transferredDataLimit > 0) {
                length = System.Math.Min(length, (int) (transferredDataLimit - bytesTransferred));
              }

              bytesTransferred += received;
              if (oj == 1) {
                if (length > 0) {
                  transferredData.c(data, 0, length);
                }

                this.a5(1, bytesTransferred, data);
              }
              else if (oj == 2) {
                try {
                  this.a(data, 0, length, ibz10a3.b);
                  a5(1, bytesTransferred, ibz10a3.b);
                }
                catch (ibz10eg ex) {
                  oj = 0;
                  ((ibz10a3)this).d(ex);
                  g(ex);
                }
              }
            }

            // A finished chunk returns to line mode for the next size line, and a finished
            // Content-Length body completes the reply. Otherwise the next block is shrunk when
            // fewer than c2() bytes remain.
            switch (transferMode)
            {
              case 3:
                if (remainingLength == 0) {
                  transferMode = 2;
                  SetReadMode(true, 0);
                }
                else if (remainingLength < c2()) {
                  SetReadMode(false, remainingLength);
                }

                break;
              case 1:
                if (remainingLength == 0) {
                  oh = 3;
                  SetReadMode(true, 0);
                }
                else if (remainingLength < c2()) {
                  SetReadMode(false, remainingLength);
                }

                // While a redirect is pending, the reply is marked complete as soon as this test
                // holds, so the redirect is not delayed by reading the whole body.
                if (redirectLocation.Length > 0 && bytesTransferred + data.Length >= remainingLength) {
                  oh = 3;
                }

                break;
            }
          }
          break;
      }
    }
    /// <summary>
    /// Moves past a zero-terminated gzip header field and returns the index just after the zero. It
    /// throws 102 when no zero appears before length.
    /// </summary>
    private static int SkipGzipField(byte[] data, int offset, int length) {
      while (true) {
        if (offset >= length) {
          throw new ibz10eg(102, "The GZIP header is invalid.");
        }

        if (data[offset++] == 0) {
          return offset;
        }
      }
    }
    /// <summary>
    /// Switches the base reader between line mode, ended by ibz10a3.k, and fixed blocks of count
    /// bytes. dc() is recorded first and passed back to t() after the change.
    /// </summary>
    private void SetReadMode(bool lineMode, long count) {
      bool wasReading = dc();
      t(false);
      w(lineMode);
      c(lineMode ? ibz10a3.k : ibz10a3.b);
      ka.c((int) count);
      t(wasReading);
    }
    /// <summary>
    /// Action 4 and a cleared firewall scheme both end here, which resets the URL, request and
    /// credential state.
    /// </summary>
    protected internal virtual void bd() {
      Reset();
    }
    /// <summary>
    /// Clears the Digest fields so the next challenge starts a fresh nonce, client nonce and nonce
    /// count.
    /// </summary>
    internal void b0() {
      digestRealm = "";
      digestQop = "";
      digestAlgorithm = "md5";
      digestNonce = "";
      digestCnonce = "";
      digestNonceCount = 0;
      digestOpaque = "";
    }
    /// <summary>
    /// Clears the URL, request headers, credentials of both server and proxy, cookies, received
    /// headers and decompression state. keepConnection starts true when oc is 4 or 5. Settings such
    /// as keepAlive, followRedirects and the encode flags are left as they are.
    /// </summary>
    private void Reset() {
      urlPort = defaultPort;
      urlScheme = defaultScheme;
      postData = ibz10a3.b;
      requestMethod = range = redirectLocation = httpMethod = ob = base.f = statusLine = otherHeaders = pragma = referer = ifModifiedSince = fromAddress = accept = returnedContentType = contentType = urlPath = urlServer = url = "";
      b0();
      keepConnection = oc == 4 || oc == 5;
      authChallengeData = wwwAuthenticate = proxyAuthenticate = "";
      authAttempts = 0;
      ps.a("");
      ps.b("");
      ps.np = "";
      userName = userPassword = authorization = ibz10a3.hk;
      cookies.Clear();
      bn.Clear();
      ResetDecompression();
    }
    private void ResetDecompression() {
      inflater = null;
      compressionType = - 1;
      decompressed = null;
      inflateBuffer = ibz10a3.b;
      gzipHeaderRead = false;
    }
    /// <summary>
    /// Resets the per-round counters and framing on top of base.ad(). It also empties the captured
    /// request so TransferredRequest shows only the latest round.
    /// </summary>
    internal void ad() {
      base.ad();
      remainingLength = 0;
      bytesTransferred = 0;
      transferMode = 0;
      oj = 0;
      if (pn != null) {
        pn.c();
      }
    }
    public bool bi() {
      return currentAction == 0;
    }
    /// <summary>
    /// Decides whether to follow redirectLocation. With followRedirects 2 the location is parsed as
    /// relative against the current URL, so a relative location keeps the scheme and passes. The aj
    /// event may veto through accepted[0]. On acceptance the recorded error is cleared with d(null)
    /// and SetUrl switches the URL. With no attempts left, the error is replaced by 310.
    /// </summary>
    private bool TryRedirect(int attemptsLeft) {
      if (redirectLocation.Length != 0) {
        var follow = false;
        switch (followRedirects - 1) {
          case 0:
            follow = true;
            break;
          case 1:
            string[]     scheme = {
              urlScheme
            };
            string[]     server = {
              urlServer
            };
            int[]        port = {
              urlPort
            };
            string[]     path = {
              urlPath
            };
            string[]     user = {
              userName
            };
            string[]     password = {
              userPassword
            };
            ParseUrl(redirectLocation, scheme, server, path, user, password, port, true);
            follow = ibz10cn.c(urlScheme, scheme[0]);
            break;
          default:
            follow = false;
            break;
        }

        if (follow) {
          if (attemptsLeft > 0) {
            bool[]    accepted = {
              true
            };
            aj(redirectLocation, accepted);
            if (accepted[0]) {
              ((ibz10a3)this).d(null);
              SetUrl(redirectLocation, true);
            }

            return accepted[0];
          }

          ((ibz10a3)this).d(null);
          ((ibz10a3)this).d(new ibz10eg(310, "There were too many redirects."));
          return false;
        }
      }

      return false;
    }
    /// <summary>
    /// Decides whether a challenge can be answered by another round. Only Digest, on the first
    /// attempt, and NTLM or Negotiate clear the recorded error with d(null); schemes 0, 2 and 6
    /// leave it, so no retry follows. The method returns true when hp is null after these steps.
    /// </summary>
    private bool TryAuthenticate(bool[]    closeConnection) {
      if (wwwAuthenticate.Length != 0 || proxyAuthenticate.Length != 0) {
        bool isProxy = wwwAuthenticate.Length == 0;
        string challenge = isProxy ? proxyAuthenticate.ToLower() : wwwAuthenticate.ToLower();
        switch (isProxy ? ps.d() : oc)
        {
          case 0:
          case 2:
            break;
          case 1:
            if (challenge.StartsWith("digest")) {
              if (authAttempts == 0) {
                ((ibz10a3)this).d(null);
              }
            }

            break;
          case 4:
          case 5:
            // Proxy NTLM or Negotiate retries while no proxy authorization exists or the proxy
            // sent a token. It closes the socket only if the reply carried Proxy-Connection:
            // close. A server exchange retries under the same rule and keeps the socket open,
            // because the handshake is tied to the connection.
            if (challenge.StartsWith("ntlm") || challenge.StartsWith("negotiate")) {
              if (isProxy) {
                if (ps.np.Length == 0 || authChallengeData.Length != 0) {
                  ((ibz10a3)this).d(null);
                }

                var proxyConnection = ibz10b5.a(bn, "Proxy-Connection");
                closeConnection[0] = proxyConnection != null && ibz10cn.c(proxyConnection.a(), "close");
              }
              else if (authorization.Length == 0 || authChallengeData.Length != 0) {
                ((ibz10a3)this).d(null);
                closeConnection[0] = false;
              }
            }

            break;
          case 6:
            break;
        }
      }

      return hp == null;
    }
    /// <summary>
    /// authAttempts is always reset when the action ends, so the next action starts its
    /// authentication from the first round.
    /// </summary>
    public void e(int action) {
      try {
        h(action);
      }
      finally {
        authAttempts = 0;
      }
    }
    public void h(int action) {
      if (action == 0) {
        @do();
        return;
      }

      if (currentAction != 0) {
        throw new ibz10eg(143, "Busy performing other action.");
      }

      currentAction = action;
      // Each followed redirect uses up one attempt and resets authAttempts. Once the count reaches
      // 0, TryRedirect records error 310 instead of following.
      int redirectsLeft = maxRedirectAttempts;
      try {
        while (true) {
          ad();
          bn.Clear();
          ResetDecompression();
          statusLine = "";
          redirectLocation = "";
          returnedContentType = "";
          oh = 0;
          transferredHeaders.c();
          transferredData.c();
          try {
            if (currentAction != 4) {
              this.UpdateAuthorization();
              this.UpdateProxyAuthorization();
            }

            // wwwAuthenticate still holds the challenge from the previous round here, because d()
            // clears it only when it sends. An empty authorization after UpdateAuthorization
            // therefore means the challenge cannot be answered.
            if (((currentAction != 4 && wwwAuthenticate.Length > 0) && authorization.Length == 0)) {
              var message = "Server requires authentication but valid authorization credentials could not be found.";
              ((ibz10a3)this).d(new ibz10eg(160, message));
            }
            else if (((currentAction != 4 && proxyAuthenticate.Length > 0) && ps.np.Length == 0)) {
              var message = "Server requires proxy authentication but valid proxy authorization credentials could not be found.";
              ((ibz10a3)this).d(new ibz10eg(160, message));
            }
            else {
              switch (currentAction)
              {
                case 1:
                  d("GET",  false);
                  break;
                case 2:
                  d("POST",  true);
                  break;
                case 3:
                  d("HEAD",  false);
                  break;
                case 4:
                  bd();
                  return;
                case 5:
                  d("PUT",  true);
                  break;
                case 6:
                  d("DELETE",  false);
                  break;
              }
            }
          }
          catch (ibz10eg ex) {
            ((ibz10a3)this).d(new ibz10eg(ex));
          }

          // The socket is closed after the round by default when keep-alive is off.
          // TryAuthenticate may change this for proxy handshakes.
          bool[] closeConnection = {
            !keepAlive
          };
          bool retry = false;
          bool authRetry = false;
          if (hp != null) {
            switch (hp.a())
            {
              case 151:
              case 32000:
                if (TryRedirect(redirectsLeft)) {
                  redirectsLeft--;
                  authAttempts = 0;
                  retry = true;
                }
                else if (TryAuthenticate(closeConnection)) {
                  authAttempts++;
                  retry = true;
                  authRetry = true;
                }
                break;
              case 201:
                closeConnection[0] = true;
                break;
            }
          }

          bool waitForClose;
          // Without keep-alive, and with no forced close or authentication retry, the loop waits
          // until the server ends the connection. An authentication retry skips the wait so the
          // handshake continues on the open socket.
          if (!keepAlive && !closeConnection[0] && !authRetry) {
            waitForClose = true;
          }
          else {
            waitForClose = false;
          }

          if (closeConnection[0]) {
            ((ibz10e9)this).a(false, false);
            waitForClose = true;
          }

          if (waitForClose) {
            // Spins dq() until c4() is false and kf.e() no longer holds.
            while (c4() || (kf != null && kf.e())) {
              dq();
            }
          }

          if (retry) {
            continue;
          }

          break;
        }
      }
      finally {
        // Always returns to idle and drops pending redirect and challenge state, so a failed
        // action cannot leave the object busy.
        currentAction = 0;
        al();
        redirectLocation = ibz10a3.hk;
        wwwAuthenticate = ibz10a3.hk;
        proxyAuthenticate = ibz10a3.hk;
        ResetDecompression();
        cc();
      }

      dy();
    }
    public void ab(string newUrl) {
      SetUrl(newUrl, false);
    }
    /// <summary>
    /// An empty URL restores the default scheme and port and clears the URL parts and credentials.
    /// For a redirect, a location equal to the current URL aborts with 151; otherwise relative
    /// parts resolve against the current scheme, server, port and path. For a new URL, the port
    /// default comes from the http: or https: prefix. A change of scheme, server or port calls
    /// ((ibz10e9)this).a(false, false).
    /// </summary>
    private void SetUrl(string newUrl, bool redirect) {
      int[]       port = {
        0
      };
      string[]     scheme = {
        ""
      };
      string[]     server = {
        ""
      };
      string[]     path = {
        ""
      };
      string[]     user = {
        ""
      };
      string[]     password = {
        ""
      };
      var oldServer = urlServer;
      var oldPort = urlPort;
      if (newUrl.Length == 0) {
        urlScheme = defaultScheme;
        url = "";
        urlServer = "";
        urlPort = defaultPort;
        urlPath = "";
        userPassword = "";
        userName = "";
      }
      else {
        if (redirect) {
          if (ibz10cn.c(newUrl, url)) {
            ((ibz10e9)this).a(false, false);
            string message = "Attempting to redirect to identical URL.  Aborting connection.";
            throw new ibz10eg(151, message);
          }

          scheme[0] = urlScheme;
          server[0] = urlServer;
          port[0] = urlPort;
          path[0] = urlPath;
        }
        else {
          // The prefix test ignores case and updates defaultPort for later calls as well;
          // defaultScheme itself is never changed here.
          string upperUrl = newUrl.ToUpper();
          if (upperUrl.StartsWith("HTTP:")) {
            defaultPort = 80;
          }
          else if (upperUrl.StartsWith("HTTPS:")) {
            defaultPort = 443;
          }

          port[0] = defaultPort;
          scheme[0] = defaultScheme;
        }

        url = newUrl;
        ParseUrl(newUrl, scheme, server, path, user, password, port, redirect);
        urlPath = path[0];
        if (!ibz10cn.c(urlScheme, scheme[0]) || !ibz10cn.c(urlServer, server[0]) || urlPort != port[0]) {
          ((ibz10e9)this).a(false, false);
        }

        if (scheme[0].Length > 0) {
          urlScheme = scheme[0];
        }

        if (server[0].Length > 0) {
          urlServer = server[0];
        }

        if (port[0] != 0) {
          urlPort = port[0];
        }

        b0();
        urlScheme = scheme[0];
        urlServer = server[0];
        urlPort = port[0];
        // On a redirect the credentials are replaced by those in the location, usually empty,
        // unless followRedirects is 1 and the server is unchanged. Credentials written into any
        // URL always replace the stored ones.
        if ((redirect && (followRedirects != 1 || !ibz10cn.c(urlServer, oldServer))) || user[0].Length > 0 || password[0].Length > 0) {
          userName = user[0];
          userPassword = password[0];
        }

        // Only a direct URL change prunes cookies on a host or port change; redirects keep them.
        if (!redirect) {
          if (!(urlPort == oldPort && ibz10cn.c(urlServer, oldServer))) {
            bk();
          }
        }

        // Authorization is rebuilt for the new path and credentials, and the authentication
        // attempt count restarts.
        UpdateAuthorization();
        authAttempts = 0;
      }
    }
    private void ParseUrl(string location, string[] scheme, string[] server, string[] path, string[] user, string[] password, int[] port, bool relative) {
      string query = "";
      string ipv6Host = null;
      int index = location.IndexOf("[");
      int end;
      if (index > - 1) {
        end = location.IndexOf("]", index);
        ipv6Host = ibz10cn.a(location, index, end + 1);
        location = ibz10cn.a(location, 0, index) + ibz10cn.a(location, end + 1);
      }

      index = location.IndexOf("?");
      if (index > - 1) {
        query = ibz10cn.a(location, index + 1);
        location = ibz10cn.a(location, 0, index);
      }

      index = location.IndexOf("://");
      if (index > - 1) {
        var parsedScheme = scheme[0] = ibz10cn.a(location, 0, index);
        if (ibz10cn.c(parsedScheme, "http")) {
          port[0] = 80;
        }
        else if (ibz10cn.c(parsedScheme, "https")) {
          port[0] = 443;
        }

        location = ibz10cn.a(location, index + 3);
        path[0] = "";
      }

      // A relative location without a scheme replaces the path when it starts with '/'. Otherwise
      // it is resolved against the directory of the current path: with current path
      // /dir/page.html, both "img.png" and "./img.png" give /dir/img.png.
      if (index < 0 && relative) {
        if (location.Length > 0 && location[0] == '/') {
          path[0] = location;
        }
        else {
          if (location.Length > 1 && location[0] == '.' && location[1] == '/') {
            location = ibz10cn.a(location, 2);
          }

          end = path[0].Length;
          while (end > 0 && path[0][end - 1] != '/') {
            end--;
          }

          if (end == 0) {
            path[0] = "/" + location;
          }
          else {
            path[0] = path[0].Substring(0, end) + location;
          }
        }
      }
      else {
        index = location.IndexOf("/");
        if (index > - 1) {
          path[0] = ibz10cn.a(location, index);
          location = ibz10cn.a(location, 0, index);
        }

        // A ':' that comes before an '@' belongs to the user info, so the port separator is
        // searched for again after it.
        index = location.IndexOf(":");
        if (index > - 1) {
          if (location.IndexOf("@", index) > - 1) {
            index = location.IndexOf(":", index + 1);
          }
        }

        if (index > - 1) {
          port[0] = int.Parse(ibz10cn.a(location, index + 1));
          location = ibz10cn.a(location, 0, index);
        }

        server[0] = location;
        index = location.IndexOf("@");
        if (index > - 1) {
          server[0] = ibz10cn.a(location, index + 1);
          location = ibz10cn.a(location, 0, index);
          index = location.IndexOf(":");
          if (index > - 1) {
            password[0] = ibz10cn.a(location, index + 1);
            location = ibz10cn.a(location, 0, index);
          }

          user[0] = location;
        }
      }

      if (ipv6Host != null) {
        server[0] = ipv6Host;
      }

      var encode = relative ? encodeRedirectLocation : encodeUrl;
      // An empty path becomes "/" before any encoding, and the query is added back after '?' at
      // the end.
      if (path[0].Length == 0) {
        path[0] = "/";
      }

      if (encode) {
        if (path[0].Length > 0) {
          path[0] = c(path[0], false);
        }

        if (query.Length > 0) {
          if (encodeQueryString) {
            query = c(query, true);
          }
        }
      }

      if (query.Length > 0) {
        path[0] = path[0] + "?" + query;
      }
    }
    /// <summary>
    /// Encodes one path or query through the shared urlEncoder. The handling of '/' gets true for
    /// paths and the handling of '=' gets true for queries; the constructor has already set
    /// '&amp;'.
    /// </summary>
    protected internal string c(string text, bool isQuery) {
      urlEncoder.a('/', !isQuery);
      urlEncoder.a('=', isQuery);
      urlEncoder.b(ibz10cn.f(text));
      urlEncoder.v();
      return ibz10cn.c(urlEncoder.u());
    }
    public string b5() {
      return urlPath;
    }
    public ibz10bs ca() {
      return ps;
    }
    public void a(ibz10bs proxySettings) {
      ps = proxySettings;
    }
    public byte[]        bc() {
      return postData;
    }
    public void b(byte[]        data) {
      postData = ibz10cn.i(data);
    }
    public string bg() {
      return contentType;
    }
    public void y(string value) {
      contentType = value != null ? value : ibz10a3.hk;
    }
    public string bq() {
      return returnedContentType;
    }
    public bool b6() {
      return pn != null;
    }
    /// <summary>
    /// Enabling creates a new capture buffer, and disabling drops the bytes captured so far.
    /// </summary>
    public void i(bool enable) {
      if (enable) {
        pn = new ibz10fc();
      }
      else {
        pn = null;
      }
    }
    public string bj() {
      if (pn == null)   return "";
      return ibz10cn.c(pn.e());
    }
    public bool be() {
      return allowCompression;
    }
    public void j(bool enable) {
      allowCompression = enable;
    }
    public bool bm() {
      return useChunkedEncoding;
    }
    public void h(bool enable) {
      useChunkedEncoding = enable;
    }
    /// <summary>
    /// Rebuilds the value before returning it, so the Authorization setting reflects the current
    /// credentials and challenge.
    /// </summary>
    public string by() {
      UpdateAuthorization();
      return authorization;
    }
    /// <summary>
    /// Builds the proxy authorization into ps.np from the proxy user ps.k() and password ps.j().
    /// Scheme 0 gives Basic, scheme 1 gives Digest once a nonce is known, and scheme 4 gives an
    /// NTLM-style value once a proxy challenge is present. Other schemes leave ps.np unchanged. The
    /// Digest fields are shared with server authentication.
    /// </summary>
    private void UpdateProxyAuthorization() {
      switch (ps.d())
      {
        case 0:
          ps.np = ibz10a3.hk;
          if (ps.k().Length != 0 || ps.j().Length != 0) {
            ps.np = "Basic " + ibz10cn.a(1, ps.k() + ibz10a3.h + ps.j());
          }

          break;
        case 1:
          ps.np = ibz10a3.hk;
          if ((ps.k().Length != 0 || ps.j().Length != 0) && digestNonce.Length > 0) {
            ps.np = this.BuildDigestAuthorization(ps.k(), ps.j(), proxyAuthenticate);
          }

          break;
        case 4:
          ps.np = ibz10a3.hk;
          if (proxyAuthenticate.Length != 0) {
            ps.np = authSchemeName + " " + this.a(authSchemeName, ps.k(), ps.j(), urlServer, authChallengeData);
          }

          break;
      }
    }
    /// <summary>
    /// Builds authorization from the stored credentials according to oc. Schemes 2, 3 and 6 leave
    /// the value as it is, so an explicit value set through aj survives.
    /// </summary>
    private void UpdateAuthorization() {
      switch (oc)
      {
        case 0:
          authorization = ibz10a3.hk;
          if (userName.Length != 0 || userPassword.Length != 0) {
            authorization = "Basic " + ibz10cn.a(1, userName + ibz10a3.h + userPassword);
          }

          break;
        case 1:
          authorization = ibz10a3.hk;
          // Digest needs a received challenge and a parsed nonce. Before that, no Authorization
          // header is sent and the first reply supplies them.
          if ((userName.Length != 0 || userPassword.Length != 0) && wwwAuthenticate.Length > 0 && digestNonce.Length > 0) {
            authorization = this.BuildDigestAuthorization(userName, userPassword, wwwAuthenticate);
          }

          break;
        case 4:
          authorization = ibz10a3.hk;
          // NTLM-style values are built before any challenge only when authenticateAfterHeader is
          // false, using the challenge token once one has arrived.
          if (!authenticateAfterHeader || wwwAuthenticate.Length > 0) {
            authorization = authSchemeName + " " + this.a(authSchemeName, userName, userPassword, urlServer, authChallengeData);
          }

          break;
        case 5:
          authorization = ibz10a3.hk;
          if (!authenticateAfterHeader || wwwAuthenticate.Length > 0) {
            var target = da();
            // The Negotiate target comes from da(), falling back to "HTTP/" followed by the URL
            // server.
            if (target == null || target.Length == 0)   target = "HTTP/" + urlServer;
            authorization = "Negotiate " + this.a("Negotiate", userName, userPassword, target, authChallengeData);
          }

          break;
      }
    }
    /// <summary>
    /// Assembles the Digest header. The nonce count is incremented first, so the first header after
    /// a new client nonce carries a count of 1. The uri is the current request path from b5().
    /// </summary>
    private string BuildDigestAuthorization(string user, string password, string challenge) {
      if (challenge.Length == 0)   return ibz10a3.hk;
      var builder = new nsoftware.core.j2cs.ibz10c("Digest username=\"" + user + "\"");
      builder.a(", realm=\"" + digestRealm + "\"");
      if (digestQop.Length > 0) {
        builder.a(", qop=\"" + digestQop + "\"");
      }

      builder.a(", algorithm=\"" + digestAlgorithm + "\"");
      builder.a(", uri=\"" + b5() + "\"");
      builder.a(", nonce=\"" + digestNonce + "\"");
      var nonceCount = ibz10cn.a(8, ibz10cn.a(digestNonceCount = digestNonceCount + 1, 4));
      builder.a(", nc=" + ibz10cn.c(nonceCount));
      var cnonce = digestCnonce;
      if (cnonce.StartsWith("*")) {
        cnonce = ibz10cn.a(cnonce, 1);
      }

      builder.a(", cnonce=\"" + cnonce + "\"");
      builder.a(", response=\"" + this.ComputeDigestResponse(user, password, cnonce) + "\"");
      if (digestOpaque.Length > 0) {
        builder.a(", opaque=\"" + digestOpaque + "\"");
      }

      return builder.a();
    }
    /// <summary>
    /// Derives the Digest response hash. The first hash source is user, realm and password,
    /// extended with nonce and client nonce for MD5-sess. The second is method and path, plus the
    /// hash of the post data for auth-int. The response hashes both together with the nonce and,
    /// when a qop is set, the count, client nonce and qop. Every field is joined with ibz10a3.h.
    /// </summary>
    private string ComputeDigestResponse(string user, string password, string cnonce) {
      int algorithm = - 1;
      string ha1Source = ibz10a3.hk;
      if (digestAlgorithm.StartsWith("MD5")) {
        algorithm = 6;
        ha1Source = user + ibz10a3.h + digestRealm + ibz10a3.h + password;
        if (digestAlgorithm.Equals("MD5-sess")) {
          ha1Source = HashHex(algorithm, ha1Source) + ibz10a3.h + digestNonce + ibz10a3.h + cnonce;
        }
      }

      var ha2Source = requestMethod + ibz10a3.h + b5();
      if (ibz10cn.c(digestQop, "auth-int")) {
        ha2Source = ha2Source + ibz10a3.h + HashHex(algorithm, ibz10cn.c(bc()));
      }

      var response = digestNonce + ibz10a3.h;
      if (digestQop.Length > 0) {
        var nonceCount = ibz10cn.c(ibz10cn.a(8, ibz10cn.a(digestNonceCount, 4)));
        response = response + nonceCount + ibz10a3.h + cnonce + ibz10a3.h + digestQop + ibz10a3.h;
      }

      response = response + HashHex(algorithm, ha2Source);
      response = HashHex(algorithm, HashHex(algorithm, ha1Source), response);
      return response;
    }
    
    /// <summary>
    /// Hashes the text bytes with the given algorithm code and returns the result of ibz10cn.a(8,
    /// ...) as a string.
    /// </summary>
    private static string HashHex(int algorithm, string value) {
      var data = ibz10cn.f(value);
      data = ibz10cn.a(algorithm, data);
      data = ibz10cn.a(8, data);
      return ibz10cn.c(data);
    }
    private static string HashHex(int algorithm, string first, string second) {
      return HashHex(algorithm, first + ibz10a3.h + second);
    }
    /// <summary>
    /// An explicit Authorization value sets oc to 2, so UpdateAuthorization keeps it and the
    /// platform client sends it as a header.
    /// </summary>
    public void aj(string value) {
      authorization = ibz10cn.k(value);
      oc = 2;
    }
    public string b4() {
      return fromAddress;
    }
    public void af(string value) {
      fromAddress = value != null ? value : ibz10a3.hk;
    }
    public string b7() {
      return userAgent;
    }
    public void ak(string value) {
      userAgent = value != null ? value : ibz10a3.hk;
    }
    public string b8() {
      return ifModifiedSince;
    }
    public void z(string value) {
      ifModifiedSince = value != null ? value : ibz10a3.hk;
    }
    public string bh() {
      return statusLine;
    }
    public bool br() {
      return usePlatformClient;
    }
    public void g(bool enable) {
      usePlatformClient = enable;
    }
    public string bl() {
      return httpVersion;
    }
    public void ac(string value) {
      httpVersion = value != null ? value : ibz10a3.hk;
    }
    public int bf() {
      return followRedirects;
    }
    public void g(int value) {
      followRedirects = value;
    }
    public long bu() {
      return transferredDataLimit;
    }
    /// <summary>
    /// Negative limits are stored as 0, which turns the cap off.
    /// </summary>
    public void a(long value) {
      transferredDataLimit = value >= 0 ? value : 0;
    }
    public ibz10cq i(int index) {
      f(index);
      return (ibz10cq) (cookies.b(index));
    }
    /// <summary>
    /// Throws 156 for an index out of range. A null slot is filled with a new cookie, so i(int)
    /// never returns null.
    /// </summary>
    internal void f(int index) {
      if (index < 0 || index >= cookies.a()) {
        throw new ibz10eg(156, "Invalid cookie index.");
      }

      if (cookies.b(index) == null) {
        cookies.a(new ibz10cq(), index);
      }
    }
    public nsoftware.core.j2cs.ibz10i bw() {
      return bn;
    }
    public string b9() {
      return httpMethod;
    }
    public void al(string value) {
      httpMethod = ibz10cn.k(value);
    }
    public byte[]        bb() {
      return transferredData.e();
    }
    public string b3() {
      return transferredHeaders.f();
    }
    /// <summary>
    /// Reads or writes one named setting. When setting.c() holds, the current value is returned as
    /// text; otherwise the value is applied and ibz10a3.hk is returned. Unmatched names, and writes
    /// to read-only names such as TransferredData, SentHeaders, ReturnedContentType and
    /// BytesTransferred, fall through to base.c5.
    /// </summary>
    protected internal override string c5(ibz10c5    setting) {
      if (setting.a("UsePlatformHTTPClient")) {
        if (setting.c()) {
          return br() + "";
        }

        g(setting.e());
      }
      else if (setting.a("HttpVersion")) {
        if (setting.c()) {
          return bl();
        }

        ac(setting.g());
      }
      else if (setting.a("UseChunkedEncoding")) {
        if (setting.c()) {
          return bm() + "";
        }

        h(setting.e());
      }
      else if (setting.a("IgnoreInvalidChunkHeaders")) {
      }
      else if (setting.a("AllowHTTPCompression")) {
        if (setting.c()) {
          return be() + "";
        }

        j(setting.e());
      }
      else if (setting.a("UserAgent")) {
        if (setting.c()) {
          return b7();
        }

        ak(setting.g());
      }
      else if (setting.a("Authorization")) {
        if (setting.c()) {
          return by();
        }

        aj(setting.g());
      }
      else if (setting.a("TransferredDataLimit") || setting.a("MaxTransferredData")) {
        if (setting.c()) {
          return (ibz10a3.hk + transferredDataLimit);
        }

        // This write stores the value directly without the clamp that a(long) applies.
        transferredDataLimit = setting.f();
      }
      else if (setting.a("TransferredData") && setting.c()) {
        return ibz10cn.c(bb());
      }
      else if (setting.a("TransferredRequest")) {
        if (setting.c()) {
          return "" + bj();
        }

        // Capture is turned on only for the value "On"; any other value turns it off.
        i(ibz10cn.c(setting.a(), "On"));
      }
      else if (setting.a("SentHeaders") && setting.c()) {
        return ibz10cn.c(pm);
      }
      else if (setting.a("ReturnedContentType") && setting.c()) {
        return bq();
      }
      else if (setting.a("KeepAlive")) {
        if (setting.c()) {
          return ibz10a3.hk + ac();
        }

        this.a(setting.e());
      }
      else if (setting.a("ProxyAuthScheme")) {
        if (setting.c()) {
          return ibz10a3.hk + ps.d();
        }

        ps.a(setting.b());
      }
      else if (setting.a("ProxyAuthorization")) {
        if (setting.c()) {
          return ps.i();
        }

        ps.d(setting.g());
      }
      else if (setting.a("ProxyPassword")) {
        if (setting.c()) {
          return ps.j();
        }

        ps.b(setting.g());
      }
      else if (setting.a("ProxyUser")) {
        if (setting.c()) {
          return ps.k();
        }

        ps.a(setting.g());
      }
      else if (setting.a("ProxyServer"    )) {
        if (setting.c()) {
          return ps.e();
        }

        ps.c(setting.g());
      }
      else if (setting.a("ProxyPort"    )) {
        if (setting.c()) {
          return ibz10a3.hk + ps.g();
        }

        ps.c(setting.b());
      }
      else if (setting.a("ProxySSL") && base.a7) {
        if (setting.c()) {
          return ibz10a3.hk + ps.h();
        }

        ps.b(setting.b());
      }
      else if (setting.a("IfModifiedSince")) {
        if (setting.c()) {
          return b8();
        }

        z(setting.a());
      }
      else if (setting.a("LocalFile")) {
        if (setting.c()) {
          return ab();
        }

        g(setting.a());
      }
      else if (setting.a("MaxHTTPCookies")) {
        if (setting.c()) {
          return ibz10a3.hk + maxCookies;
        }

        maxCookies = setting.b();
      }
      else if (setting.a("MaxHeaders")) {
        if (setting.c()) {
          return ibz10a3.hk + maxHeaders;
        }

        maxHeaders = setting.b();
      }
      else if (setting.a("AcceptEncoding")) {
        if (setting.c()) {
          return ibz10a3.hk + acceptEncoding;
        }

        acceptEncoding = setting.g();
      }
      else if (setting.a("EncodeURL")) {
        if (setting.c()) {
          return ibz10a3.hk + encodeUrl;
        }

        encodeUrl = setting.e();
      }
      else if (setting.a("EncodeQueryString")) {
        if (setting.c()) {
          return ibz10a3.hk + encodeQueryString;
        }

        encodeQueryString = setting.e();
      }
      else if (setting.a("EncodeRedirectLocation")) {
        if (setting.c()) {
          return ibz10a3.hk + encodeRedirectLocation;
        }

        encodeRedirectLocation = setting.e();
      }
      else if (setting.a("GetOn302Redirect")) {
        if (setting.c()) {
          return ibz10a3.hk + getOn302Redirect;
        }

        getOn302Redirect = setting.e();
      }
      else if (setting.a("AbsoluteURI")) {
        if (setting.c()) {
          return ibz10a3.hk + absoluteUri;
        }

        absoluteUri = setting.e();
      }
      else if (setting.a("AuthenticateAfterHeader")) {
        if (setting.c()) {
          return ibz10a3.hk + authenticateAfterHeader;
        }

        authenticateAfterHeader = setting.e();
      }
      else if (setting.a("PostDataAfterNTLM")) {
        if (setting.c()) {
          return ibz10a3.hk + postDataAfterNtlm;
        }

        postDataAfterNtlm = setting.e();
      }
      else if (setting.a("DontClearCookiesOnUrlChange")) {
        if (setting.c()) {
          return ibz10a3.hk + keepCookiesOnUrlChange;
        }

        keepCookiesOnUrlChange = setting.e();
      }
      else if (setting.a("FollowRedirects")) {
        if (setting.c()) {
          return ibz10a3.hk + bf();
        }

        g(setting.b());
      }
      else if (setting.a("MaxRedirectAttempts")) {
        if (setting.c()) {
          return ibz10a3.hk + maxRedirectAttempts;
        }

        maxRedirectAttempts = setting.b();
      }
      else if (setting.a("HttpCookies")) {
        if (setting.c()) {
          return ibz10a3.hk + httpCookies;
        }

        httpCookies = setting.g();
      }
      else if (setting.a("BytesTransferred") && setting.c()) {
        return ibz10a3.hk + bytesTransferred;
      }
      else {
        return base.c5(setting);
      }

      return ibz10a3.hk;
    }
    public override void b3(int code, string description) {
      if (events != null) {
        events.a(code, description);
      }
    }
    public override void a4(string text, int code, string detail, string extra) {
      if (events != null) {
        events.a(text, code, detail);
      }
    }
    public override void b4(int code, string description) {
      if (events != null) {
        events.b(code, description);
      }
    }
    public override void b7(int direction) {
      if (events != null) {
        events.b(direction);
      }
    }
    /// <summary>
    /// The percent passed on comes from base.m[direction].a(bytes), which is based on the total set
    /// before the transfer.
    /// </summary>
    public override void a5(int direction, long bytes, byte[]        text) {
      b8(direction, bytes, base.m[direction].a(bytes), text);
    }
    public virtual void b8(int direction, long bytes, int percent, byte[]        text) {
      if (events != null) {
        events.a(direction, bytes, percent, text);
      }
    }
    /// <summary>
    /// Every outgoing block is copied into the capture buffer, when there is one, before it goes to
    /// the base.
    /// </summary>
    public override void a6(int direction, byte[]        data) {
      if (pn != null) {
        pn.c(data, 0, data.Length);
      }

      base.a6(direction, data);
    }
    public override void b5(int direction) {
      if (events != null) {
        events.a(direction);
      }
    }
    public override void c1(int code, string description) {
      if (events != null) {
        events.c(code, description);
      }
    }
    /// <summary>
    /// An empty name marks a continuation line whose value is added to the last stored header via
    /// d(value). New headers stop being stored at maxHeaders, but the event still fires. With
    /// maxHeaders 2, a third header is dropped and still reported.
    /// </summary>
    public void h(string name, string value) {
      if (name.Length == 0 && !(maxHeaders != - 1 && bn.a() > maxHeaders)) {
        ((ibz10gl) bn.c()).d(value);
      }
      else if (maxHeaders == - 1 || bn.a() < maxHeaders) {
        bn.a(new ibz10gl(name, value));
      }

      b6(name, value);
    }
    public virtual void b6(string name, string value) {
      // Header events are suppressed while hp is set, so headers of a failed round are not
      // reported.
      if (events != null && hp == null) {
        events.a(name, value);
      }
    }
    public virtual void b9(string version, int code, string description) {
      if (events != null) {
        events.b(version, code, description);
      }
    }
    /// <summary>
    /// A cookie equal to a stored one replaces it at the same index. A new cookie is appended only
    /// while under maxCookies. The cookie event fires in every case.
    /// </summary>
    public void b(ibz10cq cookie) {
      int index = a(cookie);
      if (index != - 1) {
        cookies.a(cookie, index);
      }
      else if (maxCookies == - 1 || cookies.a() < maxCookies) {
        cookies.a(cookie);
      }

      ak(cookie.e(), cookie.c(), cookie.g(), cookie.b(), cookie.d(), cookie.a());
    }
    public virtual void ak(string name, string value, string expiration, string domain, string path, bool secure) {
      if (events != null && hp == null) {
        events.a(name, value, expiration, domain, path, secure);
      }
    }
    /// <summary>
    /// The handler can set accept[0] to false to stop TryRedirect from following the location.
    /// </summary>
    public virtual void aj(string location, bool[]    accept) {
      if (events != null) {
        events.a(location, accept);
      }
    }
    internal static string od = "1.0";
    /// <summary>
    /// oe is the default version and the only one for which e() writes Range and Connection: close.
    /// </summary>
    internal static string oe = "1.1";
    internal static string of = "x-nsproxy-";
  }
}
