/*
 * Parses JSON one character at a time through a state machine and turns the input into
 * start-element, end-element, text and whitespace events for an optional listener. Text arrives
 * through l(string) or f(char). Each character may be copied into a content cache, and each one is
 * counted; that count is the position stamped on tree nodes. While parsing, tj follows the node
 * being built; afterwards e, g, h and i move the selection tk over the tree. ContainerStack
 * records whether each open container is an object (2) or an array (3), so each closing bracket
 * can be matched to its opener.
 */
namespace nsoftware.core {
using System;
using nsoftware.core.j2cs;
using nsoftware.core;

/// <summary>
/// States used by ProcessChar: 0/1 before the root, 4 after '{' or an object comma, 5 awaiting a
/// value, 6 inside a key, 7 inside a string value, 8 inside a number, 9 inside a bare word, 10
/// awaiting ':', 11 after a value, 13 after the root has closed.
/// </summary>
internal class JsonParser : ibz10c7 {
  /// <summary>
  /// Characters fed since Reset; used as the position recorded when nodes are opened and closed.
  /// </summary>
  private int charCount = 0;
  private int state = 0;
  /// <summary>
  /// Pushed on each '{' or '[' and popped on the matching close; a depth of zero moves the parser
  /// to state 13.
  /// </summary>
  private ContainerStack containerStack = new ContainerStack();
  /// <summary>
  /// Only used when buildDom is off: StartElement records names here so EndElement can report the
  /// matching one.
  /// </summary>
  private ibz10i elementStack = new ibz10i();
  protected internal ibz10bh tj = null;
  protected internal ibz10bh tk = null;
  private ibz10c content = null;
  private ibz10c token = null;
  private bool buildDom = false;
  private bool useNodePath = true;
  /// <summary>
  /// Characters IsWhitespace accepts in addition to space, tab, CR, LF and form feed.
  /// </summary>
  private string extraWhitespace = "";
  private string xPath = "";
  /// <summary>
  /// Set at the end of ProcessChar, but the whitespace branches of states 1, 4, 5, 10 and 11 return
  /// before that, so in "{ }" this still holds '{' when the '}' arrives; that is how empty objects
  /// and arrays are detected.
  /// </summary>
  private char lastChar = '\0';
  private bool inParentheses = false;
  private int escapeRemaining = 0;
  /// <summary>
  /// When false, Unescape returns its input unchanged, so string values keep their surrounding
  /// quotes and escape sequences.
  /// </summary>
  private bool unescapeStrings = false;
  private ibz10a4 listener = null;
  public JsonParser(object owner, object config) :
    base(config) {
    // Events are forwarded only when owner implements ibz10a4; otherwise every event method does
    // nothing.
    if (owner is ibz10a4)
    {
      listener = ( ibz10a4 )owner;
    }
    Reset();
  }
  /// <summary>
  /// Returns all parse state to the start so a new document can be fed. The tree and selection are
  /// discarded. content is recreated even if caching had been switched off, so caching is on after
  /// a reset until a(false) is called.
  /// </summary>
  private void Reset() {
    lastChar = '\0';
    escapeRemaining = 0;
    charCount = 0;
    state = 0;
    inParentheses = false;
    containerStack.b();
    elementStack.Clear();
    content = new ibz10c();
    token = new ibz10c();
    tj = null;
    tk = null;
    az("utf-8");
  }
  /// <summary>
  /// Public reset that also clears the selected path and sends the listener a whitespace event
  /// carrying null.
  /// </summary>
  public void m() {
    Reset();
    xPath = "";
    d(null);
  }
  /// <summary>
  /// Handles the CacheContent setting and defers every other setting to the base. When setting.c()
  /// is true it returns ibz10a3.hk followed by j(); otherwise it applies a(setting.e()) and returns
  /// ibz10a3.hk.
  /// </summary>
  protected internal override string c5(ibz10c5 setting) {
    if ( setting.a("CacheContent") )
    {
      if ( setting.c() )
      {
        return ( ibz10a3.hk + j() );
      }
      a(setting.e());
    }
    else
    {
      return base.c5(setting);
    }
    return ibz10a3.hk;
  }
  public bool d() {
    return buildDom;
  }
  public void b(bool value) {
    buildDom = value;
  }
  public void a(bool value) {
    // false drops the cache, after which f(char) stops copying and l() returns "".
    content = value ? new ibz10c(65536) : null;
  }
  public bool j() {
    return ! (content == null);
  }
  public ibz10i f() {
    // With nothing selected, a new empty ibz10i is returned rather than null.
    if ( tk == null )
    {
      return new ibz10i();
    }
    return tk.c();
  }
  public string k() {
    if ( tk == null )
    {
      return "";
    }
    return tk.f();
  }
  public string i() {
    if ( tk == null || tk.e() == null )
    {
      return "";
    }
    return tk.e().f();
  }
  /// <summary>
  /// Tests whether a path resolves without changing the selection; null, "", "." or a missing tree
  /// give false rather than an error.
  /// </summary>
  public bool g(string path) {
    if ( path == null || path.Equals("") || path.Equals(".") )
    {
      return false;
    }
    if ( tj == null )
    {
      return false;
    }
    return ! (e(path) == null);
  }
  public string h() {
    return xPath;
  }
  /// <summary>
  /// Selects the node at path and throws 10233 when it does not resolve; null, "" and "." are
  /// accepted and leave the selection unchanged.
  /// </summary>
  public void i(string path) {
    if ( path == null || path.Equals("") || path.Equals(".") )
    {
      return;
    }
    if ( ! h(path) )
    {
      throw new ibz10eg(10233, "Invalid XPath.");
    }
  }
  /// <summary>
  /// Unlike g, a missing tree throws 10234. On a match the node becomes tk, and xPath records
  /// node.b() when useNodePath is set or the path as passed otherwise; on no match, tk and xPath
  /// keep their old values.
  /// </summary>
  public bool h(string path) {
    if ( path == null || path.Equals("") || path.Equals(".") )
    {
      return false;
    }
    if ( tj == null )
    {
      throw new ibz10eg(10234, "DOM tree unavailable (set BuildDOM to true and reparse).");
    }
    ibz10bh node = e(path);
    if ( node != null )
    {
      tk = node;
      if ( useNodePath )
      {
        xPath = node.b();
      }
      else
      {
        xPath = path;
      }
    }
    return ! (node == null);
  }
  /// <summary>
  /// A path starting with "/", or one given while nothing is selected, is resolved from tj;
  /// otherwise it is relative to tk. The start node is returned as is unless tokenizer.c() is true
  /// and a start node exists. path must not be null; g and h check that before calling.
  /// </summary>
  public ibz10bh e(string path) {
    ibz10b tokenizer = new ibz10b(path, "/");
    bool absolute = path.StartsWith("/") || tk == null;
    ibz10bh node = tk;
    if ( absolute )
    {
      node = tj;
    }
    if ( tokenizer.c() && node != null )
    {
      node = node.a(tokenizer, absolute);
    }
    return node;
  }
  public string l() {
    // The slice runs between the selected node's g and h positions, which are charCount values, so
    // it needs the content cache.
    if ( tk == null || content == null )
    {
      return "";
    }
    return a(tk.g, tk.h);
  }
  public string a(int start, int end) {
    return ibz10cn.a(content, start, end);
  }
  public string c() {
    if ( tk == null )
    {
      return "";
    }
    return tk.te.a();
  }
  public void l(string text) {
    // Each call resumes from the current state, so a document can arrive split over several calls.
    for ( int length = text.Length, index = 0; index < length; index++ )
    {
      f(text[index]);
    }
  }
  protected internal virtual void f(char ch) {
    if ( content != null )
    {
      content.a(ch);
    }
    // The count is raised before processing, so a node opened by the first '{' is stamped with 1,
    // not 0.
    charCount++;
    ProcessChar(ch);
  }
  /// <summary>
  /// Runs once per character. It also runs recursively when a number, bare word or empty container
  /// ends, so that state 11 handles the terminating character. Runs of whitespace are buffered and
  /// flushed as one whitespace event before the next token.
  /// </summary>
  private void ProcessChar(char ch) {
    int containerType;
    string literal;
    switch (state)
    {
      case 0:
      case 1:
        // Only the very first character may be '('; leading whitespace moves to state 1 first, so
        // a '(' after it is rejected.
        if ( state == 0 )
        {
          state = 1;
          if ( ch == '(' )
          {
            inParentheses = true;
            break;
          }
        }
        if ( IsWhitespace(ch) )
        {
          AppendToBuffer(ch);
          return;
        }
        // Whitespace and tokens share the token buffer, so pending whitespace must be flushed
        // before token characters are added.
        FlushBuffer(1);
        switch (ch)
        {
          case '{': 
            OpenContainer(true, 2);
            break;
          case '[': 
            OpenContainer(true, 3);
            break;
          default: 
            throw new ibz10eg(10232, "Invalid JSON markup.");
        }
        break;
      case 4:
        // Cleared so a string that starts here has no escape pending.
        escapeRemaining = 0;
        if ( IsWhitespace(ch) )
        {
          AppendToBuffer(ch);
          return;
        }
        FlushBuffer(1);
        // The '}' is reprocessed in state 11, which pops the object. For "{}" that step opens no
        // value element, so the CloseElement after it ends the element that holds the object.
        if ( ch == '}' )
        {
          state = 11;
          ProcessChar(ch);
          CloseElement();
        }
        else if ( ch == '"' )
        {
          // The opening quote is not buffered, so the key collects without quotes.
          state = 6;
        }
        else
        {
          throw new ibz10eg(10232, "Invalid JSON markup.");
        }
        break;
      case 5:
        escapeRemaining = 0;
        if ( IsWhitespace(ch) )
        {
          AppendToBuffer(ch);
          return;
        }
        FlushBuffer(1);
        // A string value keeps its opening quote in the buffer. A number character starts a
        // number, '{' or '[' nests a container, and ']' closes an array. Any other character
        // starts a bare word that state 9 checks.
        if ( ch == '"' )
        {
          AppendToBuffer(ch);
          state = 7;
        }
        else if ( IsNumberChar(ch) )
        {
          AppendToBuffer(ch);
          state = 8;
        }
        else if ( ch == '{' )
        {
          OpenContainer(true, 2);
        }
        else if ( ch == '[' )
        {
          OpenContainer(true, 3);
        }
        else if ( ch == ']' )
        {
          state = 11;
          ProcessChar(ch);
        }
        else
        {
          AppendToBuffer(ch);
          state = 9;
        }
        break;
      case 6: 
        if ( escapeRemaining == 0 )
        {
          if ( ch == '\\' )
          {
            AppendToBuffer(ch);
            escapeRemaining = 1;
          }
          else if ( ch == '"' )
          {
            // An unescaped quote ends the key, which goes to tj.c when a node exists and is then
            // emitted by FlushBuffer(2) as an element start.
            if ( tj != null )
            {
              tj.c(Unescape(token.a()));
            }
            FlushBuffer(2);
            state = 10;
          }
          else
          {
            AppendToBuffer(ch);
          }
        }
        else
        {
          AppendToBuffer(ch);
          escapeRemaining--;
          if ( ch == 'u' )
          {
            escapeRemaining = 4;
          }
        }
        break;
      case 7: 
        // Unlike keys, every character goes into the buffer, including both quotes; the closing
        // quote flushes the buffer as text and ends the element opened for the value.
        AppendToBuffer(ch);
        if ( escapeRemaining == 0 )
        {
          if ( ch == '\\' )
          {
            escapeRemaining = 1;
          }
          else if ( ch == '"' )
          {
            FlushBuffer(0);
            CloseElement();
            state = 11;
          }
        }
        else
        {
          escapeRemaining--;
          if ( ch == 'u' )
          {
            escapeRemaining = 4;
          }
        }
        break;
      case 8: 
        // For "12," the text "12" is flushed, its element is closed, and ',' is then handled again
        // in state 11.
        if ( IsWhitespace(ch) || IsValueTerminator(ch) )
        {
          FlushBuffer(0);
          CloseElement();
          state = 11;
          ProcessChar(ch);
        }
        else if ( IsNumberChar(ch) )
        {
          AppendToBuffer(ch);
        }
        else
        {
          throw new ibz10eg(10232, "Invalid JSON markup.");
        }
        break;
      case 9: 
        // At a terminator the word must match true, false or null through ibz10cn.c before it is
        // flushed as text.
        if ( IsWhitespace(ch) || IsValueTerminator(ch) )
        {
          literal = token.a();
          if ( ! (ibz10cn.c(literal, "true") || ibz10cn.c(literal, "false") || ibz10cn.c(literal, "null")) )
          {
            throw new ibz10eg(10232, "Invalid JSON markup.");
          }
          FlushBuffer(0);
          CloseElement();
          state = 11;
          ProcessChar(ch);
        }
        else if ( token.b() < 5 )
        {
          AppendToBuffer(ch);
        }
        else
        {
          throw new ibz10eg(10232, "Invalid JSON markup.");
        }
        break;
      case 10:
        if ( IsWhitespace(ch) )
        {
          AppendToBuffer(ch);
          return;
        }
        FlushBuffer(1);
        if ( ch == ':' )
        {
          state = 5;
        }
        else
        {
          throw new ibz10eg(10232, "Invalid JSON markup.");
        }
        break;
      case 11:
        if ( IsWhitespace(ch) )
        {
          AppendToBuffer(ch);
          return;
        }
        FlushBuffer(1);
        switch (ch)
        {
          case ',': 
            // A comma continues the container on top of the stack without pushing it again: an
            // object returns to state 4, and an array opens a new unnamed element and returns to
            // state 5.
            OpenContainer(false, containerStack.d());
            break;
          case '}': 
            containerType = containerStack.a();
            // The popped type must match the bracket, so "[1}" throws here.
            if ( containerType != 2 )
            {
              throw new ibz10eg(10232, "Invalid JSON markup.");
            }
            // Only an empty object gets here with lastChar '{'; with buildDom, tj moves to tj.e()
            // without the tj.e().b(tj) step that CloseElement performs.
            if ( lastChar == '{' )
            {
              if ( buildDom )
                tj = tj.e();
            }
            else
            {
              CloseElement();
            }
            // A depth of zero means the root has closed; after it only whitespace and a closing
            // ')' are allowed.
            if ( containerStack.c() == 0 )
            {
              state = 13;
            }
            break;
          case ']': 
            containerType = containerStack.a();
            if ( containerType != 3 )
            {
              throw new ibz10eg(10232, "Invalid JSON markup.");
            }
            // For "[]" the unnamed element opened by '[' is ended with ibz10a3.hk as its name
            // before the array's own CloseElement runs.
            if ( lastChar == '[' )
            {
              EndElement(ibz10a3.hk);
              if ( buildDom )
                tj = tj.e();
            }
            CloseElement();
            if ( containerStack.c() == 0 )
            {
              state = 13;
            }
            break;
          default: 
            throw new ibz10eg(10232, "Invalid JSON markup.");
        }
        break;
      case 13:
        // inParentheses is cleared after one ')', so a second ')' or any second value throws.
        if ( inParentheses && ch == ')' )
        {
          inParentheses = false;
        }
        else if ( ! IsWhitespace(ch) )
        {
          throw new ibz10eg(10232, "Invalid JSON markup.");
        }
        break;
    }
    lastChar = ch;
  }
  private string Unescape(string text) {
    if ( text == null || text.Length == 0 || ! unescapeStrings )
      return text;
    ibz10c result = new ibz10c();
    for ( int index = 0; index < text.Length; index++ )
    {
      char ch = text[index];
      if ( ch == '\\' && index < text.Length - 1 )
      {
        index++;
        ch = text[index];
        switch (ch)
        {
          case '"': 
          case '/': 
          case '\\': 
            result.a(ch);
            break;
          case 'b': 
            result.a(( char )0x0008);
            break;
          case 'f': 
            result.a(( char )0x000C);
            break;
          case 'n': 
            result.a(( char )0x000A);
            break;
          case 'r': 
            result.a(( char )0x000D);
            break;
          case 't': 
            result.a(( char )0x0009);
            break;
          case 'u':
            if ( index < text.Length - 4 )
            {
              byte[] bytes;
              bytes = new byte[2];
              bytes[0] = ( byte )(int.Parse(ibz10cn.a(text, index + 1, index + 3), System.Globalization.NumberStyles.HexNumber) & 0xFF);
              bytes[1] = ( byte )(int.Parse(ibz10cn.a(text, index + 3, index + 5), System.Globalization.NumberStyles.HexNumber) & 0xFF);
              result.a(( char )(((bytes[0] & 0xFF) << 8) | (bytes[1] & 0xFF)));
              index += 4;
              break;
            }
            result.a('\\');
            result.a(ch);
            break;
          default: 
            result.a('\\');
            result.a(ch);
            break;
        }
      }
      else if ( ! (ch == '"' && (index == 0 || index == text.Length - 1)) )
      {
        result.a(ch);
      }
    }
    return result.a();
  }
  /// <summary>
  /// push is false when a comma continues the current container. The first container also creates
  /// the root node "json" and its start event, even with buildDom off, so tj is set after parsing
  /// either way.
  /// </summary>
  private void OpenContainer(bool push, int containerType) {
    if ( push )
    {
      containerStack.a(containerType);
    }
    if ( tj == null )
    {
      tj = new ibz10bh(tj, "json", charCount);
      StartElement("json");
    }
    if ( containerType == 2 )
    {
      if ( buildDom )
      {
        tj = new ibz10bh(tj, charCount);
      }
      // Objects emit no start event of their own; their keys start elements in state 6.
      state = 4;
    }
    else
    {
      if ( buildDom )
      {
        tj = new ibz10bh(tj, "", charCount);
      }
      // Arrays open an unnamed element for their first item here, and commas open one for each
      // later item.
      StartElement("");
      state = 5;
    }
  }
  /// <summary>
  /// With buildDom, CloseElement stamps the end position into tj.h, then calls tj.e().b(tj) and
  /// moves tj to tj.e() unless tj.e() is null.
  /// </summary>
  private void CloseElement() {
    EndElement(tj == null ? ibz10a3.hk : tj.f());
    if ( buildDom )
    {
      tj.h = charCount;
      if ( tj.e() != null )
      {
        tj.e().b(tj);
        tj = tj.e();
      }
    }
  }
  private void AppendToBuffer(char ch) {
    token.a(ch);
  }
  /// <summary>
  /// kind 0 emits value text after Unescape and passes it to tj.te.a; kind 1 emits a whitespace
  /// event; kind 2 starts an element. An empty buffer emits nothing, so adjacent tokens produce no
  /// empty whitespace events.
  /// </summary>
  private void FlushBuffer(int kind) {
    string text;
    if ( token.b() == 0 )
    {
      return ;
    }
    switch (kind)
    {
      case 0:
        if ( token.b() > 0 )
        {
          text = Unescape(token.a());
          f(text);
          if ( tj != null )
          {
            tj.te.a(text);
          }
        }
        break;
      case 1: 
        if ( token.b() > 0 )
        {
          d(token.a());
        }
        break;
      case 2: 
        if ( token.b() > 0 )
        {
          StartElement(token.a());
        }
        break;
    }
    token.a(0);
  }
  private bool IsWhitespace(char ch) {
    switch (ch)
    {
      case ' ':
      case '\t':
      case '\n':
      case '\r':
      case '\f':
        return true;
    }
    return ( extraWhitespace.IndexOf(ch) != -1 );
  }
  private bool IsNumberChar(char ch) {
    switch (ch)
    {
      case '0':
      case '1':
      case '2':
      case '3':
      case '4':
      case '5':
      case '6':
      case '7':
      case '8':
      case '9':
      case '-':
      case '+':
      case '.':
      case 'e':
      case 'E':
        return true;
    }
    return false;
  }
  private bool IsValueTerminator(char ch) {
    switch (ch)
    {
      case ',':
      case '}':
      case ']':
        return true;
    }
    return false;
  }
  private void StartElement(string name) {
    if ( ! buildDom )
      elementStack.Add(name);
    j(name);
  }
  /// <summary>
  /// Without buildDom, and when a name has been recorded, the last recorded name replaces the
  /// argument and is removed; otherwise the argument is used as given.
  /// </summary>
  private void EndElement(string name) {
    if ( ! (buildDom || elementStack.a() <= 0) )
    {
      name = ( string )elementStack.b(elementStack.a() - 1);
      elementStack.c(elementStack.a() - 1);
    }
    k(name);
  }
  public virtual void f(string text) {
    if ( listener != null )
    {
      // Value text passes through ibz10cn.f before it reaches listener.al.
      listener.al(ibz10cn.f(text));
    }
  }
  public virtual void k(string name) {
    if ( listener != null )
    {
      listener.ao(name);
    }
  }
  public override void c1(int level, string message) {
    if ( listener != null )
    {
      listener.c1(level, message);
    }
  }
  public virtual void d(string text) {
    if ( listener != null )
    {
      listener.ar(text);
    }
  }
  public virtual void j(string name) {
    if ( listener != null )
    {
      listener.aw(name);
    }
  }
}


/// <summary>
/// Stack of container codes (2 object, 3 array). a(int) pushes a code, a() returns the top and
/// removes it, d() reads the top without removing it, c() gives the depth, and b() empties the
/// stack.
/// </summary>
internal class ContainerStack {
  private ibz10i items = null;
  public ContainerStack() {
    items = new ibz10i();
  }
  public void b() {
    items.Clear();
  }
  public void a(int value) {
    items.Add(( ValueType )value);
  }
  public int a() {
    int top = d();
    items.c(items.a() - 1);
    return top;
  }
  public int d() {
    return ( int )items.c();
  }
  public int c() {
    return items.a();
  }
}
}
