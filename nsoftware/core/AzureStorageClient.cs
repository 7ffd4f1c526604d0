/*
 * Builds, signs and checks HTTP requests for Azure storage with the SharedKey scheme. ResetRequest
 * clears the per-request header and query state and reapplies OtherHeaders. The state is then
 * filled through SetRequestHeader, SetDateHeader, SetVersionHeader, ApplyMetadataHeaders and
 * AddQueryParameter, and BuildUrl turns the account, path and query list into the address. The
 * override n writes an Authorization line whose signature is an HMAC-SHA256 over a string built
 * from those same fields; signature mode, and whether version equals 2009-09-19, pick the layout.
 * CheckResponse tests the status code, ParseErrorResponse extracts the service error, and c5 gets
 * or sets named settings.
 */
using System;
using System.Windows.Forms;
using nsoftware.core.j2cs;

namespace nsoftware.core {
  using System.Text;
  using System.Xml.Serialization;

  /// <summary>
  /// Overrides n, b1, b2, ag and c5 of ibz10dg. Request state lives in the fields below and
  /// persists between requests until ResetRequest or b2 clears it.
  /// </summary>
  internal class AzureStorageClient : ibz10dg {

    /**
     * Fields
     */

    protected internal int signatureMode;
    /// <summary>
    /// Sent as the timeout query parameter only when above 0; set through the AzureTimeout setting.
    /// </summary>
    protected internal int timeout;

    /// <summary>
    /// Set by b1 and cleared by ResetRequest; while it is set, CheckResponse throws error 301.
    /// </summary>
    private bool interrupted;
    private bool useSsl;
    protected internal bool debugTrace;

    /// <summary>
    /// The name and value lists are parallel: a value belongs to the name at the same index. Only
    /// these ms headers enter the signed header block, while the extra lists are written in n but
    /// never signed.
    /// </summary>
    private ibz10do msHeaderNames = new ibz10do();
    private ibz10do msHeaderValues = new ibz10do();
    private ibz10do extraHeaderNames = new ibz10do();
    private ibz10do extraHeaderValues = new ibz10do();

    /// <summary>
    /// Each standard header keeps a single value, and a later SetRequestHeader call for the same
    /// name overwrites it. Each has a fixed slot in the current-version string to sign.
    /// </summary>
    private ibz10hq contentEncoding = new ibz10hq();
    private ibz10hq contentLanguage = new ibz10hq();
    private ibz10hq contentLength = new ibz10hq();
    private ibz10hq contentMd5 = new ibz10hq();
    private ibz10hq date = new ibz10hq();
    private ibz10hq ifModifiedSince = new ibz10hq();
    private ibz10hq ifNoneMatch = new ibz10hq();
    private ibz10hq ifUnmodifiedSince = new ibz10hq();
    private ibz10hq range = new ibz10hq();
    /// <summary>
    /// Both are required by CheckCredentials. The account also starts the canonicalized resource,
    /// and the access key becomes the HMAC key through ibz10cn.j.
    /// </summary>
    private ibz10hq account = new ibz10hq();
    private ibz10hq accessKey = new ibz10hq();
    private ibz10hq dateFormat = new ibz10hq();

    private ibz10am dateFormatter = new ibz10am();

    /// <summary>
    /// When non-empty, this replaces the account-and-suffix host in BuildUrl; it is set through the
    /// URL setting.
    /// </summary>
    protected internal ibz10hq url = new ibz10hq();
    protected internal ibz10hq etag = new ibz10hq();
    protected internal ibz10hq contentType = new ibz10hq();
    protected internal ibz10hq ifMatch = new ibz10hq();
    protected internal ibz10hq resourcePath = new ibz10hq();
    protected internal ibz10hq requestData = new ibz10hq();
    /// <summary>
    /// ResetRequest resets this to 2009-09-19. Only that exact value selects the current
    /// string-to-sign layouts and sends x-ms-version.
    /// </summary>
    protected internal ibz10hq version = new ibz10hq();
    /// <summary>
    /// Holds header lines separated by CRLF. ResetRequest reapplies them through ApplyOtherHeaders,
    /// so they survive every reset until b2 clears them.
    /// </summary>
    protected internal ibz10hq otherHeaders = new ibz10hq();
    protected internal ibz10hq lastModified = new ibz10hq();
    protected internal ibz10hq hostSuffix = new ibz10hq();
    /// <summary>
    /// CheckResponse searches this for the status code text, and the response fails when e returns
    /// a negative index.
    /// </summary>
    protected internal ibz10hq acceptedStatusCodes = new ibz10hq();

    /// <summary>
    /// ResetRequest does not clear this, only b2 does, so items added with AddMetadata stay for
    /// later requests.
    /// </summary>
    protected internal nsoftware.core.j2cs.ibz10i metadata = new nsoftware.core.j2cs.ibz10i();
    /// <summary>
    /// Holds name/value items in insertion order; duplicate names are kept and later grouped by
    /// name.
    /// </summary>
    private nsoftware.core.j2cs.ibz10i queryParameters = new nsoftware.core.j2cs.ibz10i();

    private ibz10b7 owner = null;

    /// <summary>
    /// Mode 0 selects the full SharedKey string. b2 runs inside a try, so an ibz10eg it throws does
    /// not stop construction.
    /// </summary>
    public AzureStorageClient(object parent, object context) : base(parent, context) {
      SetSignatureMode(0);
      dateFormatter.a();
      if (parent is ibz10b7) {
        owner = (ibz10b7)parent;
      }
      try {
        b2();
      }
      catch (ibz10eg) {
      }
    }


    /**
     * Properties
     */

    public string GetAccount() {
      return account.b();
    }


    public string GetAccessKey() {
      return accessKey.b();
    }


    public bool GetUseSsl() {
      return useSsl;
    }


    public string GetVersion() {
      return version.b();
    }


    public int GetSignatureMode() {
      return signatureMode;
    }


    public string GetOtherHeaders() {
      return otherHeaders.b();
    }


    public int SetAccessKey(string value) {
      accessKey.h(value);
      accessKey.d();
      return 0;
    }


    public int SetUseSsl(bool value) {
      useSsl = value;
      return 0;
    }


    public int SetAccount(string value) {
      account.h(value);
      account.d();
      return 0;
    }


    public int SetVersion(string value) {
      version.h(value);
      return 0;
    }


    public int SetSignatureMode(int value) {
      signatureMode = value;
      return 0;
    }


    public void SetOtherHeaders(string value) {
      otherHeaders.h(value);
    }


    /// <summary>
    /// Writes Authorization first, then the standard headers in a fixed order, skipping each one
    /// whose d("") test holds. Extra headers follow, then ms headers, both in insertion order, and
    /// every line ends with CRLF.
    /// </summary>
    protected internal override void n(nsoftware.core.j2cs.ibz10c A_0) {
      WriteAuthorizationHeader(A_0);
      if (!contentEncoding.d("")) {
        A_0.a("Content-Encoding: ");
        A_0.a(contentEncoding.b());
        A_0.a("\r\n");
      }
      if (!contentLanguage.d("")) {
        A_0.a("Content-Language: ");
        A_0.a(contentLanguage.b());
        A_0.a("\r\n");
      }
      if (!contentMd5.d("")) {
        A_0.a("Content-MD5: ");
        A_0.a(contentMd5.b());
        A_0.a("\r\n");
      }
      if (!contentLength.d("")) {
        A_0.a("Content-Length: ");
        A_0.a(contentLength.b());
        A_0.a("\r\n");
      }
      if (!contentType.d("")) {
        A_0.a("Content-Type: ");
        A_0.a(contentType.b());
        A_0.a("\r\n");
      }
      if (!date.d("")) {
        A_0.a("Date: ");
        A_0.a(date.b());
        A_0.a("\r\n");
      }
      if (!ifModifiedSince.d("")) {
        A_0.a("If-Modified-Since: ");
        A_0.a(ifModifiedSince.b());
        A_0.a("\r\n");
      }
      if (!ifMatch.d("")) {
        A_0.a("If-Match: ");
        A_0.a(ifMatch.b());
        A_0.a("\r\n");
      }
      if (!ifNoneMatch.d("")) {
        A_0.a("If-None-Match: ");
        A_0.a(ifNoneMatch.b());
        A_0.a("\r\n");
      }
      if (!ifUnmodifiedSince.d("")) {
        A_0.a("If-Unmodified-Since: ");
        A_0.a(ifUnmodifiedSince.b());
        A_0.a("\r\n");
      }
      if (!range.d("")) {
        A_0.a("Range: ");
        A_0.a(range.b());
        A_0.a("\r\n");
      }
      for (int index = 0; index < extraHeaderNames.b(); index++) {
        A_0.a(extraHeaderNames.a(index));
        A_0.a(": ");
        A_0.a(extraHeaderValues.a(index));
        A_0.a("\r\n");
      }
      for (int index = 0; index < msHeaderNames.b(); index++) {
        A_0.a(msHeaderNames.a(index));
        A_0.a(": ");
        A_0.a(msHeaderValues.a(index));
        A_0.a("\r\n");
      }
    }


    /// <summary>
    /// Mode 0 builds the full string to sign and any other mode the lite one. The line written is
    /// Authorization: SharedKey, followed by the account, a colon and the signature.
    /// </summary>
    private void WriteAuthorizationHeader(nsoftware.core.j2cs.ibz10c writer) {
      ibz10hq stringToSign = new ibz10hq();
      ibz10hq signature = new ibz10hq();
      if (GetSignatureMode() == 0) BuildSharedKeyString(stringToSign);
      else BuildSharedKeyLiteString(stringToSign);
      Sign(stringToSign, signature);
      writer.a("Authorization: SharedKey ");
      writer.a(GetAccount());
      writer.a(":");
      writer.a(signature.b());
      writer.a("\r\n");
    }


    /// <summary>
    /// Any version other than 2009-09-19 falls back to the legacy layout, which keeps only MD5,
    /// type and date.
    /// </summary>
    protected internal void BuildSharedKeyString(ibz10hq result) {
      if (IsCurrentVersion()) {
        BuildStringToSign(result);
      }
      else {
        BuildLegacyStringToSign(result);
      }
    }


    protected internal void BuildSharedKeyLiteString(ibz10hq result) {
      if (IsCurrentVersion()) {
        BuildLiteStringToSign(result);
      }
      else {
        BuildLegacyLiteStringToSign(result);
      }
    }


    /// <summary>
    /// Distinct query names keep the order in which they first appear, and repeated values under
    /// one name are joined with %2c, an encoded comma. For example, with plain values, comp=list,
    /// include=metadata and include=snapshots added in that order give
    /// ?comp=list&amp;include=metadata%2csnapshots after the encoded path.
    /// </summary>
    protected internal int BuildUrl(ibz10hq result) {
      result.j();
      if (url.g() > 0) {
        if (result.g("/")) {
          result.a(0, result.g() - 1);
        }
        result.i(url.b());
      }
      else {
        if (useSsl) {
          result.i("");
        }
        else {
          result.i("");
        }
        result.i(GetAccount());
        result.i(".");
        result.i(hostSuffix.b());
      }
      ibz10hq path = new ibz10hq();
      EncodeResourcePath(path);
      result.i(path.b());
      ibz10hq separator = new ibz10hq();
      separator.h("?");
      ibz10do names = new ibz10do();
      ibz10do values = new ibz10do();
      CollectQueryParameterNames(names);
      for (int nameIndex = 0; nameIndex < names.b(); nameIndex++) {
        string name = names.a(nameIndex);
        ibz10hq joined = new ibz10hq();
        ibz10hq comma = new ibz10hq();
        GetQueryParameterValues(name, values);
        for (int valueIndex = 0; valueIndex < values.b(); valueIndex++) {
          joined.i(comma.b());
          joined.f(values.a(valueIndex));
          comma.h("%2c");
        }
        result.i(separator.b());
        result.f(name);
        result.i("=");
        result.i(joined.b());
        separator.h("&");
      }
      return 0;
    }


    /// <summary>
    /// Converts local time to UTC before formatting with R, the RFC 1123 pattern that ends in GMT.
    /// </summary>
    protected internal int FormatCurrentDate(ibz10hq result) {
      result.j();
      System.DateTime now = System.DateTime.Now;
      now = now.ToUniversalTime();
      return result.h(now.ToString("R"));
    }


    /// <summary>
    /// Clears the account, key, url, path, metadata, ETag and other settings, then runs
    /// ResetRequest, and runs the base reset last.
    /// </summary>
    public override void b2() {
      debugTrace = false;
      useSsl = false;
      timeout = 0;
      queryParameters.Clear();
      metadata.Clear();
      account.h("");
      resourcePath.h("");
      url.h("");
      accessKey.h("");
      etag.h("");
      otherHeaders.h("");
      lastModified.h("");
      ResetRequest();
      base.b2();
    }


    /// <summary>
    /// Each metadata item becomes a header, prefixed with x-ms-meta- unless c already finds that
    /// prefix; a name color becomes x-ms-meta-color. Call this after ResetRequest, which would
    /// otherwise discard the headers it sets.
    /// </summary>
    protected internal void ApplyMetadataHeaders() {
      for (int index = 0; index < metadata.a(); index++) {
        ibz10dd item = (ibz10dd)metadata.d(index);
        ibz10hq name = new ibz10hq();
        name.h(item.b());
        if (!name.c("x-ms-meta-")) {
          name.h("x-ms-meta-");
          name.i(item.b());
        }
        SetRequestHeader(name.b(), item.a());
      }
    }


    /// <summary>
    /// Setting interrupted before the base call makes the next CheckResponse throw 301.
    /// </summary>
    public override void b1() {
      interrupted = true;
      base.b1();
    }


    /// <summary>
    /// Restores per-request defaults, including version 2009-09-19, and clears headers and query
    /// parameters but not metadata. ApplyOtherHeaders must stay last, because the clearing steps
    /// would wipe any headers it set earlier.
    /// </summary>
    protected internal virtual void ResetRequest() {
      requestData.j();
      msHeaderNames.a();
      msHeaderValues.a();
      extraHeaderNames.a();
      extraHeaderValues.a();
      contentEncoding.j();
      contentLanguage.j();
      contentLength.j();
      contentMd5.j();
      contentType.j();
      date.j();
      ifModifiedSince.j();
      ifMatch.j();
      ifNoneMatch.j();
      ifUnmodifiedSince.j();
      range.j();
      version.h("2009-09-19");
      interrupted = false;
      queryParameters.Clear();
      y("");
      ApplyOtherHeaders();
    }

    /// <summary>
    /// When debugTrace is on, the string to sign is logged through b9. The signature is HMAC-SHA256
    /// over data.e bytes, keyed with ibz10cn.j of the access key and encoded with ibz10cn.g;
    /// exceptions are caught and the method returns 0 either way.
    /// </summary>
    protected internal int Sign(ibz10hq data, ibz10hq signature) {
      if (debugTrace) {
        ibz10hq message = new ibz10hq();
        message.h("Data to sign: ");
        message.i(data.b());
        b9("", -1, message.b());
      }
      byte[] bytes = data.e();
      byte[] key = ibz10cn.j(GetAccessKey());
      try {
        System.Security.Cryptography.KeyedHashAlgorithm hmac = ibz10b1.b("hmacsha256");
        hmac.Key = key;
        signature.b(ibz10cn.g(hmac.ComputeHash(bytes)));
      }
      catch (System.Exception) {
      }
      return 0;
    }


    /// <summary>
    /// A name for which a0 returns 0 is ignored, and a value is added only when a0 returns a
    /// positive number for it. Repeated names stay as separate entries.
    /// </summary>
    protected internal int AddQueryParameter(string name, string value) {
      if (a0(name) == 0) return 0;
      if (a0(value) > 0) {
        ibz10dz parameter = new ibz10dz();
        parameter.b(name);
        parameter.a(value);
        queryParameters.Add(parameter);
      }
      return 0;
    }


    /// <summary>
    /// Names are matched with i. A standard name fills its single field; any other name goes to the
    /// ms list or the extra list depending on header.c, and only the ms list is signed.
    /// </summary>
    protected internal void SetRequestHeader(string name, string value) {
      ibz10hq header = new ibz10hq();
      header.h(name);
      if (i(name, "Content-Encoding") == 0) {
        contentEncoding.h(value);
      }
      else if (i(name, "Content-Language") == 0) {
        contentLanguage.h(value);
      }
      else if (i(name, "Content-Length") == 0) {
        contentLength.h(value);
      }
      else if (i(name, "Content-MD5") == 0) {
        contentMd5.h(value);
      }
      else if (i(name, "Content-Type") == 0) {
        contentType.h(value);
      }
      else if (i(name, "Date") == 0) {
        date.h(value);
      }
      else if (i(name, "If-Modified-Since") == 0) {
        ifModifiedSince.h(value);
      }
      else if (i(name, "If-Match") == 0) {
        ifMatch.h(value);
      }
      else if (i(name, "If-None-Match") == 0) {
        ifNoneMatch.h(value);
      }
      else if (i(name, "If-Unmodified-Since") == 0) {
        ifUnmodifiedSince.h(value);
      }
      else if (i(name, "Range") == 0) {
        range.h(value);
      }
      else if (header.c("")) {
        msHeaderNames.c(name);
        msHeaderValues.c(value);
      }
      else {
        extraHeaderNames.c(name);
        extraHeaderValues.c(value);
      }
    }


    /// <summary>
    /// Both lite layouts read the first x-ms-date value back from the ms header list.
    /// </summary>
    protected internal void SetDateHeader() {
      ibz10hq now = new ibz10hq();
      FormatCurrentDate(now);
      SetRequestHeader("x-ms-date", now.b());
    }


    /// <summary>
    /// Sends x-ms-version only when version equals 2009-09-19. That value parses to the same date,
    /// so CompareTo returns 0 and the else branch sends 2009-09-19. A version that fails to parse
    /// also sends 2009-09-19.
    /// </summary>
    protected internal void SetVersionHeader() {
      if (IsCurrentVersion()) {
        ibz10hq value = new ibz10hq();
        if (version.g() == 0) {
          version.h("2009-09-19");
        }
        value.h(version.b());
        System.DateTime supported = new System.DateTime(2009, 9, 19);
        try {
          System.DateTime requested = System.DateTime.Parse(version.b());
          if (requested.CompareTo(supported) < 0) {
            value.h(version.b());
          }
          else {
            value.h("2009-09-19");
          }
        }
        catch (System.Exception) {
          value.h("2009-09-19");
        }
        SetRequestHeader("x-ms-version", value.b());
      }
    }


    protected internal void SetDataServiceHeaders() {
      SetRequestHeader("DataServiceVersion", "1.0;NetFx");
      SetRequestHeader("MaxDataServiceVersion", "1.0;NetFx");
    }


    /// <summary>
    /// Reads the response body from bb and, when it is non-empty, sets error to Code:Message taken
    /// from /Error/Code and /Error/Message. If parsing throws, error keeps its previous value.
    /// </summary>
    protected internal void ParseErrorResponse(ibz10hq error) {
      ibz10hq body = new ibz10hq();
      ibz10hq message = new ibz10hq();
      body.b(bb());
      if (body.g() != 0) {
        try {
          ibz10g1 parser = new ibz10g1(null, this);
          parser.e(true);
          parser.s(body.b());
          parser.o("/Error/Code");
          message.h(parser.y());
          message.c(':');
          parser.o("/Error/Message");
          message.i(parser.y());
          error.h(message.b());
        }
        catch (System.Exception) {
        }
      }
    }


    protected internal string GetResponseHeaderName(int index) {
      ibz10gl header = (ibz10gl)bw().d(index);
      return header.a();
    }


    protected internal string GetResponseHeaderValue(int index) {
      ibz10gl header = (ibz10gl)bw().d(index);
      return header.b();
    }


    protected internal int GetResponseHeaderCount() {
      return bw().a();
    }


    /// <summary>
    /// Splits the status line from bh on spaces and takes the second token, so HTTP/1.1 404 Not
    /// Found yields 404. When that text is not found in acceptedStatusCodes, error 601 is thrown
    /// with the code in brackets.
    /// </summary>
    protected internal virtual int CheckResponse() {
      if (interrupted) throw new ibz10eg(301, "Interrupted.");
      string statusCode = "";
      try {
        ibz10as tokenizer = new ibz10as();
        tokenizer.a(bh(), " ");
        tokenizer.d();
        statusCode = tokenizer.d();
      }
      catch (System.Exception) {
      }
      if (acceptedStatusCodes.e(statusCode) < 0) {
        ibz10hq message = new ibz10hq();
        message.h("The operation failed with error code[");
        message.i(statusCode);
        message.i("].");
        throw new ibz10eg(601, message.b());
      }
      return 0;
    }


    protected internal int CheckCredentials() {
      if (account.g() == 0) {
        throw new ibz10eg(601, "The account you provided is invalid.");
      }
      if (accessKey.g() == 0) {
        throw new ibz10eg(601, "The AccessKey you provided is invalid.");
      }
      return 0;
    }


    /// <summary>
    /// A timeout of 30 adds the query parameter timeout=30; a timeout of 0 or below adds nothing.
    /// </summary>
    protected internal int AddTimeoutParameter() {
      if (timeout > 0) {
        ibz10hq value = new ibz10hq();
        value.e(timeout);
        AddQueryParameter("timeout", value.b());
      }
      return 0;
    }


    protected internal int FormatDate(ibz10hq result, string value) {
      result.j();
      dateFormatter.b(value);
      dateFormatter.a(result, dateFormat.b());
      return 0;
    }


    public override void ag(string A_0) {
      // After ab, this is cast to HttpConnection and e(1) is called on it; the cast throws
      // InvalidCastException unless the instance is an HttpConnection.
      ab(A_0);
      ((HttpConnection)this).e(1);
    }


    /**
     * Public methods
     */
    public void AddMetadata(string name, string value) {
      ibz10dd item = new ibz10dd();
      item.b(name);
      item.a(value);
      metadata.Add(item);
    }

    /**
     * Private methods
     */
    private int ApplyOtherHeaders() {
      if (otherHeaders.g() == 0) return 0;
      ibz10as lines = new ibz10as();
      ibz10hq line = new ibz10hq();
      ibz10do names = new ibz10do();
      ibz10do values = new ibz10do();
      lines.a(GetOtherHeaders(), "\r\n");
      lines.a(true);
      while (lines.e()) {
        line.h(lines.c());
        // b(':') locates the first colon. The name comes from the text before it and the value
        // from the text after it, so a value may itself contain colons.
        int colon = line.b(':');
        if (colon == -1) {
          values.a(" ");
          values.a(line.b());
        }
        else {
          names.a(line.b(), colon);
          line.d(colon + 1);
          line.d();
          values.c(line.b());
        }
      }
      for (int index = 0; index < names.b(); index++) {
        SetRequestHeader(names.a(index), values.a(index));
      }
      return 0;
    }


    /// <summary>
    /// Returns distinct names in the order they first appear; SortNames orders them afterwards.
    /// </summary>
    private int CollectMsHeaderNames(ibz10do names) {
      names.a();
      for (int index = 0; index < msHeaderNames.b(); index++) {
        if (names.b(msHeaderNames.a(index)) < 0) {
          names.c(msHeaderNames.a(index));
        }
      }
      return 0;
    }


    private int CollectQueryParameterNames(ibz10do names) {
      names.a();
      for (int index = 0; index < queryParameters.a(); index++) {
        ibz10dz parameter = (ibz10dz)queryParameters.d(index);
        if (names.b(parameter.b()) < 0) {
          names.c(parameter.b());
        }
      }
      return 0;
    }


    /// <summary>
    /// Collects every value whose name matches through i, in insertion order, so repeated headers
    /// keep their sequence.
    /// </summary>
    private int GetMsHeaderValues(string name, ibz10do values) {
      values.a();
      for (int index = 0; index < msHeaderNames.b(); index++) {
        if (i(name, msHeaderNames.a(index)) == 0) {
          values.c(msHeaderValues.a(index));
        }
      }
      return 0;
    }


    private int GetQueryParameterValues(string name, ibz10do values) {
      values.a();
      for (int index = 0; index < queryParameters.a(); index++) {
        ibz10dz parameter = (ibz10dz)queryParameters.d(index);
        if (i(name, parameter.b()) == 0) {
          values.c(parameter.a());
        }
      }
      return 0;
    }


    /// <summary>
    /// The text from b9 comes first, then the eleven standard fields in fixed order. Each field
    /// follows a newline even when it is empty, so every field keeps its slot, and reordering them
    /// breaks the signature the service recomputes.
    /// </summary>
    private void BuildStringToSign(ibz10hq result) {
      result.i(b9());
      AppendField(result, contentEncoding.b());
      AppendField(result, contentLanguage.b());
      AppendField(result, contentLength.b());
      AppendField(result, contentMd5.b());
      AppendField(result, contentType.b());
      AppendField(result, date.b());
      AppendField(result, ifModifiedSince.b());
      AppendField(result, ifMatch.b());
      AppendField(result, ifNoneMatch.b());
      AppendField(result, ifUnmodifiedSince.b());
      AppendField(result, range.b());
      AppendCanonicalizedHeaders(result);
      AppendCanonicalizedResource(result);
    }


    private void BuildLegacyStringToSign(ibz10hq result) {
      result.i(b9());
      AppendField(result, contentMd5.b());
      AppendField(result, contentType.b());
      AppendField(result, date.b());
      AppendCanonicalizedHeaders(result);
      AppendLegacyCanonicalizedResource(result);
    }


    private void BuildLiteStringToSign(ibz10hq result) {
      result.i(b9());
      AppendField(result, contentMd5.b());
      AppendField(result, contentType.b());
      ibz10do dates = new ibz10do();
      GetMsHeaderValues("x-ms-date", dates);
      AppendField(result, dates.a(0));
      AppendLegacyCanonicalizedResource(result);
    }


    /// <summary>
    /// Holds only the x-ms-date value and the legacy resource; no b9 text and no newline come
    /// before the date.
    /// </summary>
    private void BuildLegacyLiteStringToSign(ibz10hq result) {
      ibz10do dates = new ibz10do();
      GetMsHeaderValues("x-ms-date", dates);
      result.i(dates.a(0));
      AppendLegacyCanonicalizedResource(result);
    }


    /// <summary>
    /// Ms headers become sorted lines of the form name:value, and several values for one name are
    /// joined with commas. For example, x-ms-version and x-ms-date added in that order come out
    /// with x-ms-date first.
    /// </summary>
    private void AppendCanonicalizedHeaders(ibz10hq result) {
      ibz10do names = new ibz10do();
      ibz10do values = new ibz10do();
      ibz10hq text = new ibz10hq();
      ibz10hq separator = new ibz10hq();
      CollectMsHeaderNames(names);
      SortNames(names);
      for (int nameIndex = 0; nameIndex < names.b(); nameIndex++) {
        result.i("\n");
        text.h(names.a(nameIndex));
        text.i();
        result.i(text.b());
        GetMsHeaderValues(names.a(nameIndex), values);
        separator.h(":");
        for (int valueIndex = 0; valueIndex < values.b(); valueIndex++) {
          text.h(values.a(valueIndex));
          // Values lose leading spaces only. CRLF is replaced before a lone CR or LF, so a CRLF
          // pair becomes one space rather than two.
          TrimLeadingSpaces(text);
          ReplaceAll(text, "\r\n", " ");
          ReplaceAll(text, "\r", " ");
          ReplaceAll(text, "\n", " ");
          result.i(separator.b());
          result.i(text.b());
          separator.h(",");
        }
      }
    }


    /// <summary>
    /// Builds a newline, a slash, the account and the encoded path, then one line per sorted
    /// distinct query name with its raw values joined by commas. For path /photos with comp=list
    /// and restype=container, this gives the account path line followed by comp:list and
    /// restype:container.
    /// </summary>
    private void AppendCanonicalizedResource(ibz10hq result) {
      ibz10do names = new ibz10do();
      ibz10do values = new ibz10do();
      ibz10hq separator = new ibz10hq();
      ibz10hq text = new ibz10hq();
      result.i("\n");
      result.i("/");
      result.i(account.b());
      ibz10hq path = new ibz10hq();
      EncodeResourcePath(path);
      result.i(path.b());
      CollectQueryParameterNames(names);
      SortNames(names);
      for (int nameIndex = 0; nameIndex < names.b(); nameIndex++) {
        result.i("\n");
        text.h(names.a(nameIndex));
        text.i();
        result.i(text.b());
        separator.h(":");
        GetQueryParameterValues(names.a(nameIndex), values);
        for (int valueIndex = 0; valueIndex < values.b(); valueIndex++) {
          result.i(separator.b());
          text.h(values.a(valueIndex));
          result.i(text.b());
          separator.h(",");
        }
      }
    }


    /// <summary>
    /// Appends only the first comp value, as ?comp=value; every other query parameter is left out.
    /// </summary>
    private void AppendLegacyCanonicalizedResource(ibz10hq result) {
      result.i("\n");
      result.i("/");
      result.i(account.b());
      ibz10hq path = new ibz10hq();
      EncodeResourcePath(path);
      result.i(path.b());
      ibz10do values = new ibz10do();
      GetQueryParameterValues("comp", values);
      if (values.b() > 0) {
        result.i("?comp=");
        result.i(values.a(0));
      }
    }


    private void AppendField(ibz10hq result, string value) {
      result.i("\n");
      result.i(value);
    }


    /// <summary>
    /// Scans left to right and replaces matches that do not overlap; after a match, position skips
    /// the rest of the pattern. For a, CR, LF, b with the pattern CRLF, the result is a, space, b.
    /// </summary>
    private void ReplaceAll(ibz10hq text, string oldValue, string newValue) {
      ibz10hq result = new ibz10hq();
      ibz10hq pattern = new ibz10hq();
      pattern.h(oldValue);
      for (int position = 0; position < text.g(); position++) {
        int matched = 0;
        while (matched < pattern.g() && position + matched < text.g() && text.c(position + matched) == pattern.c(matched)) {
          matched++;
        }
        if (matched == pattern.g()) {
          result.i(newValue);
          position += pattern.g() - 1;
        }
        else {
          result.c(text.c(position));
        }
      }
      text.h(result.b());
    }


    /// <summary>
    /// An insertion sort ordered by i: equal names keep their order, and each step shifts larger
    /// names one slot to the right.
    /// </summary>
    private int SortNames(ibz10do names) {
      ibz10hq current = new ibz10hq();
      for (int index = 1; index < names.b(); index++) {
        current.h(names.a(index));
        int previous = index - 1;
        while (previous >= 0 && i(names.a(previous), current.b()) > 0) {
          names.a(previous + 1, names.a(previous));
          previous--;
        }
        names.a(previous + 1, current.b());
      }
      return 0;
    }


    /// <summary>
    /// Removes only leading ' ' characters; tabs and trailing spaces stay, so '  a b ' becomes 'a b
    /// '.
    /// </summary>
    private int TrimLeadingSpaces(ibz10hq text) {
      ibz10hq result = new ibz10hq();
      int position = 0;
      while (position < text.g() && text.c(position) == ' ') {
        position++;
      }
      while (position < text.g()) {
        result.c(text.c(position));
        position++;
      }
      text.h(result.b());
      return 0;
    }

    /// <summary>
    /// The comparison uses i, so any other version, older or newer, selects the legacy layouts.
    /// </summary>
    private bool IsCurrentVersion() {
      return i("2009-09-19", version.b()) == 0;
    }

    /// <summary>
    /// BuildUrl and both canonicalized resources all take the path from here, so the signed path
    /// and the sent path stay identical.
    /// </summary>
    protected internal int EncodeResourcePath(ibz10hq result) {
      return UrlEncode(result, resourcePath.b());
    }

    protected internal int UrlEncode(ibz10hq result, string value) {
      // The flag table goes unchanged to result.a, which applies it to value; editing any entry
      // changes both the URL and the signed path.
      bool[] safeCharacters = new bool[]{false, false, false, false, false, false, false, true, true, true, false, false, true, true, true, true, true, true, true, true, true, true, true, true, true, true, false, false, false, true, false, false, false, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, false, false, false, false, true, false, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, true, false, false, false, true, false};
      result.a(value, safeCharacters);
      return 0;
    }

    protected internal bool IsValidNameChar(char value) {
      // True only for a to z, 0 to 9 and '-'; uppercase letters return false, so 'A' fails while
      // 'a' and '-' pass.
      return !((value < 'a' || value > 'z') && (value < '0' || value > '9')) || value == '-';
    }

    /// <summary>
    /// When A_0.c() is true the call is a read and returns the current value; otherwise the setting
    /// is written and hk is returned. Read-only names ignore writes, SentHeaders and FullRequest
    /// need b6 on first, and names that match nothing fall through to the base.
    /// </summary>
    protected internal override string c5(ibz10c5 A_0) {
      if (A_0.a("TransferredData")) {
        if (A_0.c()) return ibz10cn.b(bb());
        return ibz10a3.hk;
      }
      if (A_0.a("TransferredHeaders")) {
        if (A_0.c()) return b3();
        return ibz10a3.hk;
      }
      if (A_0.a("SentHeaders")) {
        if (!b6()) throw new ibz10eg(601, "You must set TransferredRequest to On first.");
        if (A_0.c()) return ibz10cn.b(pm);
        return ibz10a3.hk;
      }
      if (A_0.a("FullRequest")) {
        if (!b6()) throw new ibz10eg(601, "You must set TransferredRequest to On first.");
        if (A_0.c()) return ibz10cn.b(pm) + ibz10cn.b(pn.e());
        return ibz10a3.hk;
      }
      if (A_0.a("FullResponse")) {
        if (A_0.c()) {
          string[] parts = new string[5];
          parts[0] = bh();
          parts[1] = "\r\n";
          parts[2] = b3();
          parts[3] = "\r\n";
          parts[4] = ibz10cn.b(bb());
          return string.Concat(parts);
        }
        return ibz10a3.hk;
      }
      if (A_0.a("URL")) {
        if (A_0.c()) return string.Concat("", url.b());
        url.h(A_0.g());
        return ibz10a3.hk;
      }
      if (A_0.a("DebugTrace")) {
        if (A_0.c()) return debugTrace ? "True" : "False";
        debugTrace = A_0.e();
        return ibz10a3.hk;
      }
      if (A_0.a("ETag")) {
        if (A_0.c()) return etag.b();
        etag.h(A_0.g());
        return ibz10a3.hk;
      }
      if (A_0.a("LastModified")) {
        if (A_0.c()) return lastModified.b();
        return ibz10a3.hk;
      }
      if (A_0.a("AzureTimeout")) {
        if (A_0.c()) return string.Concat("", timeout);
        timeout = A_0.b();
        return ibz10a3.hk;
      }
      if (A_0.a("DateFormat")) {
        if (A_0.c()) return dateFormat.b();
        dateFormat.h(A_0.g());
        return ibz10a3.hk;
      }
      return base.c5(A_0);
    }
  }
}
