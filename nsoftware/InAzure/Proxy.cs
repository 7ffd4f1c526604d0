/*
 * Wraps an ibz10bs instance as a public proxy-settings type whose properties each forward one read
 * or write to it, converting ibz10eg thrown by setters into InAzureException. ProxyList presents a
 * non-generic list of ibz10bs values as a list of Proxy. It unwraps on write and builds a new
 * Proxy around each stored value on read. ProxyEnumerator does the same wrapping on each Current
 * read. Copies come from Clone: Proxy.Clone clones the wrapped instance, and ProxyList.AddRange
 * and ProxyList.Clone clone each element.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;

using nsoftware.core;
using nsoftware.core.j2cs;

namespace nsoftware.InAzure {
/// <summary>
/// ExpandableObjectConverter lets a property grid show this object's properties as nested, editable
/// entries.
/// </summary>
[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
public class Proxy : System.ICloneable, System.IDisposable, ibz10ai {
  private ibz10bs obj = null;

  /// <summary>
  /// None of the constructors catch ibz10eg; only the property setters translate it into
  /// InAzureException.
  /// </summary>
  public Proxy() {
    obj = new ibz10bs();
  }

  public Proxy(string server, int port) {
    obj = new ibz10bs(server, port);
  }

  public Proxy(string server, int port, string user, string password) {
    obj = new ibz10bs(server, port, user, password);
  }

  /// <summary>
  /// Shares obj with the caller instead of copying it; ProxyList builds wrappers this way on every
  /// read.
  /// </summary>
  internal Proxy(ibz10bs obj) {
    this.obj = obj;
  }

  internal ibz10bs Unwrap() {
    return obj;
  }
  /// <summary>
  /// The DefaultValue attributes tell designers and serializers which values count as unchanged.
  /// The getter casts the raw int from obj.d() with no range check.
  /// </summary>
  [DefaultValue(ProxyAuthSchemes.authBasic)]
  public ProxyAuthSchemes AuthScheme {
    get { return (ProxyAuthSchemes)obj.d(); }
    set { 
      try { obj.a((int)value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue(false)]
  public bool AutoDetect {
    get { return obj.f(); }
    set { 
      try { obj.a(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue("")]
  public string Password {
    get { return obj.j(); }
    set { 
      try { obj.b(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  /// <summary>
  /// The attribute does not set the port; the value a new Proxy reports comes from obj.g().
  /// </summary>
  [DefaultValue(80)]
  public int Port {
    get { return obj.g(); }
    set { 
      try { obj.c(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue("")]
  public string Server {
    get { return obj.e(); }
    set { 
      try { obj.c(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue(ProxySSLTypes.psAutomatic)]
  public ProxySSLTypes SSL {
    get { return (ProxySSLTypes)obj.h(); }
    set { 
      try { obj.b((int)value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue("")]
  public string User {
    get { return obj.k(); }
    set { 
      try { obj.a(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  /// <summary>
  /// Disposes obj only when its type implements IDisposable, then clears it. A second call skips
  /// the dispose, but members that dereference obj throw afterwards.
  /// </summary>
  public void Dispose() {
    if (obj != null && obj is IDisposable) {
      ((IDisposable)obj).Dispose();
    }
    obj = null;
  }

  /// <summary>
  /// The copy wraps what obj.Clone() returns rather than obj.
  /// </summary>
  public object Clone() {
    return new Proxy((ibz10bs)obj.Clone());
  }

  /// <summary>
  /// After Dispose obj is null, so the is test fails and this returns an empty array rather than
  /// throwing.
  /// </summary>
  [EditorBrowsable(EditorBrowsableState.Never)]
  public string[] GetDescriptiveProps() {
    if (obj is ibz10ai) return ((ibz10ai)obj).GetDescriptiveProps();
    else return new string[0];
  }

  [EditorBrowsable(EditorBrowsableState.Never)]
  public bool GetShouldSerialize() {
    if (obj is ibz10ai) return ((ibz10ai)obj).GetShouldSerialize();
    else return false;
  }
}



/// <summary>
/// Stored elements are ibz10bs instances or null, and each Proxy handed back is a new wrapper.
/// Contains and IndexOf therefore match on the stored instance, not on wrapper identity.
/// </summary>
public sealed class ProxyList : System.ICloneable, System.Collections.Generic.IList<Proxy>, System.Collections.IList {
  // IList Methods

  private System.Collections.IList m_List = null;

  internal ProxyList(System.Collections.IList list, bool readOnly){
    m_List = list;
    this.readOnly = readOnly;
  }

  public void Add(Proxy value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Add(UnwrapHelper(value));
  }

  public bool Contains(Proxy value) {
    return m_List.Contains(UnwrapHelper(value));
  }

  public int IndexOf(Proxy value) {
    return m_List.IndexOf(UnwrapHelper(value));
  }

  public void Insert(int index, Proxy value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Insert(index, UnwrapHelper(value));
  }

  public bool Remove(Proxy value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    // Presence is checked first so the method can report whether anything was removed.
    bool containsValue = m_List.Contains(UnwrapHelper(value));
    m_List.Remove(UnwrapHelper(value));
    return containsValue;
  }

  public void CopyTo(Proxy[] array, int index) {
    System.Collections.IEnumerator list = GetEnumerator();
    // Stops when the array is full instead of throwing: 4 proxies copied into an array of length 3
    // at index 0 copy only the first three.
    while(list.MoveNext() && index < array.Length)
      array.SetValue(WrapHelper(list.Current), index++);
  }

  public System.Collections.Generic.IEnumerator<Proxy> GetEnumerator() {
    return new ProxyEnumerator(m_List.GetEnumerator(), new ibz10ge(Wrap));
  }
  // IList Members

  public int Add(object value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    return m_List.Add(UnwrapHelper(value));
  }

  public bool Contains(object value) {
    return m_List.Contains(UnwrapHelper(value));
  }

  public int IndexOf(object value) {
    return m_List.IndexOf(UnwrapHelper(value));
  }

  public void Insert(int index, object value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Insert(index, UnwrapHelper(value));
  }

  object System.Collections.IList.this[int index] {
    get { return WrapHelper(m_List[index]); }
    set {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List[index] = UnwrapHelper(value); }
  }
  public void Remove(object value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Remove(UnwrapHelper(value));
  }
  // ICollection Members

  public void CopyTo(System.Array array, int index) {
    System.Collections.IEnumerator list = m_List.GetEnumerator();
    while(list.MoveNext() && index < array.Length)
      array.SetValue(WrapHelper(list.Current), index++);
  }

  private static object Wrap(object o){
    if (o is Proxy) return o;
    else return new Proxy((ibz10bs)o);
  }
  private static object Unwrap(object o){
    // A non-null value that is neither ibz10bs nor Proxy throws InvalidCastException.
    if (o is ibz10bs) return o;
    else return ((Proxy)o).Unwrap();
  }

  private object WrapHelper(object o){
    return (o == null) ? null : Wrap(o);
  }
  private object UnwrapHelper(object o){
    return (o == null) ? null : Unwrap(o);
  }

  public int Count {
    get { return m_List.Count; }
  }
  public bool IsSynchronized {
    get { return m_List.IsSynchronized; }
  }

  public object SyncRoot {
    get { return m_List.SyncRoot; }
  }
  public void AddRange(ProxyList coll){
    // Stores what each item's Clone returns rather than the item. On a read-only list the first
    // Add throws.
    foreach (Proxy item in coll){
      this.Add((Proxy)item.Clone());
    }
  }
  public void Clear() {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Clear();
  }

  public bool IsFixedSize {
    get { return m_List.IsFixedSize; }
  }

  public bool IsReadOnly {
    get { return readOnly; }
  }

  public void RemoveAt(int index) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.RemoveAt(index);
  }

  public Proxy this[int index] {
    get { return (Proxy)WrapHelper(m_List[index]); }
    set {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List[index] = UnwrapHelper(value); }
  }
  //IEnumerable methods

  System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator(){
    return new ibz10er(m_List.GetEnumerator(), new ibz10ge(Wrap));
  }

  public Object Clone() {
    // Element-wise copy into a new ibz10i: non-null entries are cloned, nulls are kept, and the
    // read-only flag is preserved.
    System.Collections.IList coll = new ibz10i();
    for (int i = 0; i < Count; i++) {
      coll.Add(UnwrapHelper(this[i] == null ? null : this[i].Clone()));
    }
    return new ProxyList(coll, this.readOnly);
  }
  private bool readOnly = false;
}
/// <summary>
/// MoveNext and Reset forward to the inner enumerator, and each Current read passes the raw element
/// through the delegate, giving a new Proxy per read.
/// </summary>
public class ProxyEnumerator : System.Collections.Generic.IEnumerator<Proxy> {
  private System.Collections.IEnumerator m_Enumerator = null;
  private ibz10ge Wrap;

  internal ProxyEnumerator(System.Collections.IEnumerator enumerator, ibz10ge wrap){
    m_Enumerator = enumerator;
    Wrap = wrap;
  }

  protected object WrapHelper(object o){
    return (o == null) ? null : Wrap(o);
  }

  public Proxy Current {
    get { return (Proxy)WrapHelper(m_Enumerator.Current); }
  }

  object System.Collections.IEnumerator.Current {
    get { return WrapHelper(m_Enumerator.Current); }
  }

  public bool MoveNext() { return m_Enumerator.MoveNext(); }

  public void Reset() { m_Enumerator.Reset(); }
  
  /// <summary>
  /// Only clears the reference without disposing the inner enumerator; later calls throw
  /// NullReferenceException.
  /// </summary>
  public void Dispose() { m_Enumerator = null; }
}
}
