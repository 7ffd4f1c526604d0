/*
 * Presents a non-generic list of ibz10gl values as a list of Header. Writes pass each Header
 * through its Unwrap() and store the result. Indexer reads, CopyTo and both enumerators wrap each
 * stored ibz10gl in a new Header, so each read returns a fresh wrapper around the shared stored
 * instance. Mutating members check the readOnly flag first and throw NotSupportedException, while
 * lookups, counts and enumeration stay available. HeaderEnumerator applies the wrapping delegate
 * on every Current read.
 */
using System;
using System.Windows.Forms;
using System.Resources;

using nsoftware.core;
using nsoftware.core.j2cs;

namespace nsoftware.InAzure {
public sealed class HeaderList : System.ICloneable, System.Collections.Generic.IList<Header>, System.Collections.IList {
  // IList Methods

  private System.Collections.IList m_List = null;

  /// <summary>
  /// Adopts list without copying. readOnly is assigned only here, so it stays fixed for this
  /// wrapper's lifetime.
  /// </summary>
  internal HeaderList(System.Collections.IList list, bool readOnly){
    m_List = list;
    this.readOnly = readOnly;
  }

  public void Add(Header value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Add(UnwrapHelper(value));
  }

  public bool Contains(Header value) {
    return m_List.Contains(UnwrapHelper(value));
  }

  public int IndexOf(Header value) {
    return m_List.IndexOf(UnwrapHelper(value));
  }

  public void Insert(int index, Header value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Insert(index, UnwrapHelper(value));
  }

  public bool Remove(Header value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    // Contains runs first because IList.Remove gives no result, and that check decides the
    // returned bool.
    bool containsValue = m_List.Contains(UnwrapHelper(value));
    m_List.Remove(UnwrapHelper(value));
    return containsValue;
  }

  public void CopyTo(Header[] array, int index) {
    System.Collections.IEnumerator list = GetEnumerator();
    // Copies until either the list or the array runs out, never throwing for a short array: 3
    // headers copied into an array of length 2 at index 1 fill only slot 1.
    while(list.MoveNext() && index < array.Length)
      array.SetValue(WrapHelper(list.Current), index++);
  }

  public System.Collections.Generic.IEnumerator<Header> GetEnumerator() {
    return new HeaderEnumerator(m_List.GetEnumerator(), new ibz10ge(Wrap));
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
    if (o is Header) return o;
    else return new Header((ibz10gl)o);
  }
  private static object Unwrap(object o){
    // A non-null value that is neither ibz10gl nor Header throws InvalidCastException here.
    if (o is ibz10gl) return o;
    else return ((Header)o).Unwrap();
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
  public void AddRange(HeaderList coll){
    // Each item is cloned before Add, so this list stores the clone's ibz10gl, not the source's; a
    // read-only target throws on the first item.
    foreach (Header item in coll){
      this.Add((Header)item.Clone());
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

  public Header this[int index] {
    get { return (Header)WrapHelper(m_List[index]); }
    set {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List[index] = UnwrapHelper(value); }
  }
  //IEnumerable methods

  System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator(){
    return new ibz10er(m_List.GetEnumerator(), new ibz10ge(Wrap));
  }

  public Object Clone() {
    // Element-wise clone into a new ibz10i that keeps null entries in place and carries over the
    // read-only flag.
    System.Collections.IList coll = new ibz10i();
    for (int i = 0; i < Count; i++) {
      coll.Add(UnwrapHelper(this[i] == null ? null : this[i].Clone()));
    }
    return new HeaderList(coll, this.readOnly);
  }
  private bool readOnly = false;
}
public class HeaderEnumerator : System.Collections.Generic.IEnumerator<Header> {
  private System.Collections.IEnumerator m_Enumerator = null;
  private ibz10ge Wrap;

  internal HeaderEnumerator(System.Collections.IEnumerator enumerator, ibz10ge wrap){
    m_Enumerator = enumerator;
    Wrap = wrap;
  }

  protected object WrapHelper(object o){
    return (o == null) ? null : Wrap(o);
  }

  public Header Current {
    get { return (Header)WrapHelper(m_Enumerator.Current); }
  }

  object System.Collections.IEnumerator.Current {
    get { return WrapHelper(m_Enumerator.Current); }
  }

  public bool MoveNext() { return m_Enumerator.MoveNext(); }

  public void Reset() { m_Enumerator.Reset(); }
  
  /// <summary>
  /// Releases only the reference; the inner enumerator is not disposed, and later calls throw
  /// NullReferenceException.
  /// </summary>
  public void Dispose() { m_Enumerator = null; }
}
}
