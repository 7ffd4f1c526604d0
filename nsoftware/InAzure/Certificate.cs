/*
 * Wraps an ibz10a6 instance behind a public certificate type whose properties each forward one
 * read or write to it, and turns ibz10eg thrown by setters and by the argument-taking constructors
 * into InAzureException. Byte arrays passed to constructors and whole-array setters are cloned
 * first, so later changes to the caller's array do not reach the wrapped object. CertificateList
 * presents a non-generic list of ibz10a6 values as a list of Certificate. Writes unwrap each
 * Certificate to its ibz10a6, and reads build a new Certificate around the stored value.
 * CertificateEnumerator does that wrapping each time Current is read.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;

using nsoftware.core;
using nsoftware.core.j2cs;

namespace nsoftware.InAzure {
/// <summary>
/// The design-time converter and serializer are named by assembly-qualified strings, so they are
/// resolved from the nsoftware.InAzure.Design assembly only when a designer asks for them.
/// </summary>
[TypeConverter("nsoftware.InAzure.ObjectInstanceConverter, nsoftware.InAzure.Design, Version=1.0.0.0, Culture=neutral, PublicKeyToken=cdc168f89cffe9cf")]
[System.ComponentModel.Design.Serialization.DesignerSerializer("nsoftware.InAzure.ObjectInstanceSerializer, nsoftware.InAzure.Design, Version=1.0.0.0, Culture=neutral, PublicKeyToken=cdc168f89cffe9cf", "System.ComponentModel.Design.Serialization.CodeDomSerializer, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
public class Certificate : System.ICloneable, System.IDisposable, ibz10ai {
  /// <summary>
  /// The only state of a Certificate. Dispose sets it back to null, after which the property
  /// accessors and Clone throw NullReferenceException because they dereference it.
  /// </summary>
  private ibz10a6 obj = null;

  /// <summary>
  /// Unlike the other public constructors, this one has no ibz10eg handler, so nothing is
  /// translated into InAzureException here.
  /// </summary>
  public Certificate() {
    obj = new ibz10a6();
  }

  public Certificate(string certificateFile) {
    try {
      obj = new ibz10a6(certificateFile);
    }
    catch (ibz10eg e) {
      throw new InAzureException(e);
    }
  }

  public Certificate(byte[] certificateData) {
    try {
      // The array is cloned so the caller can reuse or change certificateData afterwards; null is
      // passed on as null rather than cloned.
      obj = new ibz10a6((certificateData != null) ? (byte[])certificateData.Clone() : null);
    }
    catch (ibz10eg e) {
      throw new InAzureException(e);
    }
  }

  public Certificate(CertStoreTypes certStoreType, string store, string storePassword, string subject) {
    try {
      // The enum reaches ibz10a6 only as its numeric value.
      obj = new ibz10a6((int)certStoreType, store, storePassword, subject);
    }
    catch (ibz10eg e) {
      throw new InAzureException(e);
    }
  }

  public Certificate(CertStoreTypes certStoreType, string store, string storePassword, byte[] encoded) {
    try {
      obj = new ibz10a6((int)certStoreType, store, storePassword, (encoded != null) ? (byte[])encoded.Clone() : null);
    }
    catch (ibz10eg e) {
      throw new InAzureException(e);
    }
  }

  public Certificate(CertStoreTypes certStoreType, byte[] storeBlob, string storePassword, string subject) {
    try {
      obj = new ibz10a6((int)certStoreType, (storeBlob != null) ? (byte[])storeBlob.Clone() : null, storePassword, subject);
    }
    catch (ibz10eg e) {
      throw new InAzureException(e);
    }
  }

  public Certificate(CertStoreTypes certStoreType, byte[] storeBlob, string storePassword, byte[] encoded) {
    try {
      // Each array is cloned separately, each with its own null check, so either may be null while
      // the other is not.
      obj = new ibz10a6((int)certStoreType, (storeBlob != null) ? (byte[])storeBlob.Clone() : null, storePassword, (encoded != null) ? (byte[])encoded.Clone() : null);
    }
    catch (ibz10eg e) {
      throw new InAzureException(e);
    }
  }

  /// <summary>
  /// Adopts the given instance without copying it, so this wrapper and any other holder of the same
  /// ibz10a6 see each other's changes; CertificateList and Clone build wrappers this way.
  /// </summary>
  internal Certificate(ibz10a6 obj) {
    this.obj = obj;
  }

  /// <summary>
  /// Returns the live wrapped instance; CertificateList stores this value rather than the
  /// Certificate itself.
  /// </summary>
  internal ibz10a6 Unwrap() {
    return obj;
  }
  [DefaultValue("")]
  public string EffectiveDate {
    get { return obj.p(); }
  }

  /// <summary>
  /// EncodedB and Encoded are two views of one value: both read through obj.b() and write through
  /// obj.b(...), and the string form passes through ibz10a.a in each direction. The setter clones
  /// the incoming array, while the getter hands back whatever obj.b() returns.
  /// </summary>
  public byte[] EncodedB {
    get { return obj.b(); }
    set { 
      try { obj.b((value != null) ? (byte[])value.Clone() : null); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }
  public string Encoded {
    get { return ibz10a.a(obj.b()); }
    set { 
      try { obj.b(ibz10a.a(value)); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  /// <summary>
  /// Passes the caller's array, offset and length straight through with no clone at this layer,
  /// unlike the EncodedB setter.
  /// </summary>
  public void SetEncoded(byte[] encoded, int offset, int length) {
    try { obj.b(encoded, offset, length); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
  }

  [DefaultValue("")]
  public string ExpirationDate {
    get { return obj.ae(); }
  }

  [DefaultValue("")]
  public string ExtendedKeyUsage {
    get { return obj.y(); }
    set { 
      try { obj.d(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue("")]
  public string Issuer {
    get { return obj.d(); }
  }

  [DefaultValue("")]
  public string PrivateKey {
    get { return obj.a(); }
  }

  [DefaultValue(false)]
  public bool PrivateKeyAvailable {
    get { return obj.g(); }
  }

  [DefaultValue("")]
  public string PrivateKeyContainer {
    get { return obj.u(); }
  }

  [DefaultValue("")]
  public string PublicKey {
    get { return obj.f(); }
  }

  [DefaultValue("")]
  public string PublicKeyAlgorithm {
    get { return obj.e(); }
    set { 
      try { obj.e(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue(0)]
  public int PublicKeyLength {
    get { return obj.w(); }
  }

  [DefaultValue("")]
  public string SerialNumber {
    get { return obj.x(); }
  }

  [DefaultValue("")]
  public string SignatureAlgorithm {
    get { return obj.ac(); }
  }

  /// <summary>
  /// Same two-view pattern as EncodedB and Encoded: StoreB and Store both read obj.aa() and both
  /// write through obj.a(...), with the string form going through ibz10a.a.
  /// </summary>
  public byte[] StoreB {
    get { return obj.aa(); }
    set { 
      try { obj.a((value != null) ? (byte[])value.Clone() : null); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }
  public string Store {
    get { return ibz10a.a(obj.aa()); }
    set { 
      try { obj.a(ibz10a.a(value)); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  /// <summary>
  /// Slice counterpart of StoreB, passed through without a clone.
  /// </summary>
  public void SetStore(byte[] store, int offset, int length) {
    try { obj.a(store, offset, length); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
  }

  [DefaultValue("")]
  public string StorePassword {
    get { return obj.af(); }
    set { 
      try { obj.a(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue(CertStoreTypes.cstUser)]
  public CertStoreTypes StoreType {
    // The raw int from obj.ad() is cast with no range check, so an unknown number comes back as an
    // undefined CertStoreTypes value rather than an error.
    get { return (CertStoreTypes)obj.ad(); }
    set { 
      try { obj.a((int)value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue("")]
  public string Subject {
    get { return obj.q(); }
    set { 
      try { obj.f(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue("")]
  public string SubjectAltNames {
    get { return obj.o(); }
  }

  [DefaultValue("")]
  public string ThumbprintMD5 {
    get { return obj.s(); }
  }

  [DefaultValue("")]
  public string ThumbprintSHA1 {
    get { return obj.ag(); }
  }

  [DefaultValue("")]
  public string Usage {
    get { return obj.i(); }
    set { 
      try { obj.c(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue(0)]
  public int UsageFlags {
    get { return obj.c(); }
    set { 
      try { obj.b(value); }
      catch (ibz10eg e) {
        throw new InAzureException(e);
      }
    }
  }

  [DefaultValue("")]
  public string Version {
    get { return obj.ab(); }
  }

  /// <summary>
  /// Disposes the wrapped instance only if its type implements IDisposable, then drops it. A second
  /// call does nothing, because the null check skips it.
  /// </summary>
  public void Dispose() {
    if (obj != null && obj is IDisposable) {
      ((IDisposable)obj).Dispose();
    }
    obj = null;
  }

  public object Clone() {
    // The copy wraps the object returned by obj.Clone(), not obj itself.
    return new Certificate((ibz10a6)obj.Clone());
  }

  /// <summary>
  /// Forwards to obj when it implements ibz10ai, otherwise reports no properties. After Dispose the
  /// is test is false for null, so this returns an empty array instead of throwing.
  /// </summary>
  [EditorBrowsable(EditorBrowsableState.Never)]
  public string[] GetDescriptiveProps() {
    if (obj is ibz10ai) return ((ibz10ai)obj).GetDescriptiveProps();
    else return new string[0];
  }

  /// <summary>
  /// Same forwarding rule. With no ibz10ai to ask, including after Dispose, the answer is false.
  /// </summary>
  [EditorBrowsable(EditorBrowsableState.Never)]
  public bool GetShouldSerialize() {
    if (obj is ibz10ai) return ((ibz10ai)obj).GetShouldSerialize();
    else return false;
  }
}



/// <summary>
/// Writes store each Certificate's ibz10a6 (or null), so every read returns a fresh wrapper: two
/// reads of this[0] are different objects, but both share the same stored instance.
/// </summary>
public sealed class CertificateList : System.ICloneable, System.Collections.Generic.IList<Certificate>, System.Collections.IList {
  // IList Methods

  private System.Collections.IList m_List = null;

  /// <summary>
  /// The list is adopted, not copied. readOnly blocks the mutating members of this wrapper only,
  /// not changes made to list by another holder.
  /// </summary>
  internal CertificateList(System.Collections.IList list, bool readOnly){
    m_List = list;
    this.readOnly = readOnly;
  }

  public void Add(Certificate value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Add(UnwrapHelper(value));
  }

  public bool Contains(Certificate value) {
    // Comparison runs on the unwrapped instances with the inner list's equality, so a wrapper
    // obtained from an earlier read still matches its stored element.
    return m_List.Contains(UnwrapHelper(value));
  }

  public int IndexOf(Certificate value) {
    return m_List.IndexOf(UnwrapHelper(value));
  }

  public void Insert(int index, Certificate value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    m_List.Insert(index, UnwrapHelper(value));
  }

  public bool Remove(Certificate value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    // IList.Remove returns nothing, so presence is tested first to produce the bool; both
    // UnwrapHelper calls yield the same ibz10a6 reference.
    bool containsValue = m_List.Contains(UnwrapHelper(value));
    m_List.Remove(UnwrapHelper(value));
    return containsValue;
  }

  public void CopyTo(Certificate[] array, int index) {
    System.Collections.IEnumerator list = GetEnumerator();
    // Stops quietly when the array is full instead of throwing. With 5 elements, an array of
    // length 4 and index 2, slots 2 and 3 get the first two elements and the rest are skipped. The
    // enumerator already yields Certificate values, which Wrap returns unchanged.
    while(list.MoveNext() && index < array.Length)
      array.SetValue(WrapHelper(list.Current), index++);
  }

  public System.Collections.Generic.IEnumerator<Certificate> GetEnumerator() {
    // Wrap is handed over as an ibz10ge delegate, so elements are wrapped only when Current is
    // read.
    return new CertificateEnumerator(m_List.GetEnumerator(), new ibz10ge(Wrap));
  }
  // IList Members

  public int Add(object value) {
    if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
    // Unwrap casts any non-ibz10a6 value to Certificate, so an object of another type fails with
    // InvalidCastException before it reaches the inner list.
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
    // Unlike the typed overload, this walks the inner list directly and wraps each raw element;
    // the same stop-when-full rule applies.
    System.Collections.IEnumerator list = m_List.GetEnumerator();
    while(list.MoveNext() && index < array.Length)
      array.SetValue(WrapHelper(list.Current), index++);
  }

  /// <summary>
  /// Values that are already Certificate pass through unchanged; anything else must be an ibz10a6,
  /// or the cast throws.
  /// </summary>
  private static object Wrap(object o){
    if (o is Certificate) return o;
    else return new Certificate((ibz10a6)o);
  }
  private static object Unwrap(object o){
    if (o is ibz10a6) return o;
    else return ((Certificate)o).Unwrap();
  }

  /// <summary>
  /// Null maps to null in both directions, so the list can hold null entries.
  /// </summary>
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
  /// <summary>
  /// Adds the object returned by each item's Clone rather than the item itself. On a read-only list
  /// the first Add throws, and an empty source does nothing.
  /// </summary>
  public void AddRange(CertificateList coll){
    foreach (Certificate item in coll){
      this.Add((Certificate)item.Clone());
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

  public Certificate this[int index] {
    get { return (Certificate)WrapHelper(m_List[index]); }
    set {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List[index] = UnwrapHelper(value); }
  }
  //IEnumerable methods

  System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator(){
    return new ibz10er(m_List.GetEnumerator(), new ibz10ge(Wrap));
  }

  public Object Clone() {
    // Builds a fresh ibz10i holding the Clone result of every non-null element, with nulls kept in
    // place and the read-only flag copied.
    System.Collections.IList coll = new ibz10i();
    for (int i = 0; i < Count; i++) {
      coll.Add(UnwrapHelper(this[i] == null ? null : this[i].Clone()));
    }
    return new CertificateList(coll, this.readOnly);
  }
  private bool readOnly = false;
}
/// <summary>
/// Holds no elements of its own. MoveNext and Reset go to the inner enumerator, and each Current
/// read builds a new wrapper through the supplied delegate.
/// </summary>
public class CertificateEnumerator : System.Collections.Generic.IEnumerator<Certificate> {
  private System.Collections.IEnumerator m_Enumerator = null;
  private ibz10ge Wrap;

  internal CertificateEnumerator(System.Collections.IEnumerator enumerator, ibz10ge wrap){
    m_Enumerator = enumerator;
    Wrap = wrap;
  }

  protected object WrapHelper(object o){
    return (o == null) ? null : Wrap(o);
  }

  public Certificate Current {
    get { return (Certificate)WrapHelper(m_Enumerator.Current); }
  }

  object System.Collections.IEnumerator.Current {
    get { return WrapHelper(m_Enumerator.Current); }
  }

  public bool MoveNext() { return m_Enumerator.MoveNext(); }

  public void Reset() { m_Enumerator.Reset(); }
  
  /// <summary>
  /// Drops the inner enumerator without disposing it; a later MoveNext, Reset or Current throws
  /// NullReferenceException.
  /// </summary>
  public void Dispose() { m_Enumerator = null; }
}
}
