/*
 * Wraps XMLNamespaceData so its prefix and URI can be read and set as properties, and presents a
 * non-generic IList of data objects as a typed XMLNamespaceList. Each setter forwards to the data
 * object and rethrows a CoreException as an InAzureException built from it. The list unwraps each
 * item on the way in and wraps it on the way out, building a new wrapper on every read of a stored
 * data object. A read-only flag set at construction makes every mutating member throw
 * NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using nsoftware.core;
namespace nsoftware.InAzure {
  /// <summary>
  /// ExpandableObjectConverter lets a property grid expand an instance into Prefix and URI.
  /// </summary>
  [System.ComponentModel.TypeConverter(typeof(ExpandableObjectConverter))]
  public class XMLNamespace:ICloneable, IDisposable, IPropertyDescriber {

    [DefaultValue("")]
    public string Prefix {
      get { return obj.GetPrefix(); }
      // A CoreException from the data object becomes an InAzureException built from it; the getter
      // has no such translation.
      set { 
        try {
          obj.SetPrefix(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    /// <summary>
    /// Data object behind every member; Dispose sets it to null, and later access throws
    /// NullReferenceException.
    /// </summary>
    private XMLNamespaceData obj;
    [DefaultValue("")]
    public string URI {
      get { return obj.GetURI(); }
      set { 
        try {
          obj.SetURI(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    /// <summary>
    /// Disposes the data object only when it implements IDisposable; a second call finds obj null
    /// and does nothing.
    /// </summary>
    public void Dispose() {
      if ((obj != null) && (obj is IDisposable)) {
        ((IDisposable)obj).Dispose();
      }
      obj = null;
    }

    internal XMLNamespaceData Unwrap () {
      return obj;
    }

    public XMLNamespace() {
      obj = new XMLNamespaceData();
    }

    /// <summary>
    /// Passes both arguments to XMLNamespaceData in the order given.
    /// </summary>
    public XMLNamespace(string name,string prefix) {
      obj = new XMLNamespaceData(name,prefix);
    }

    /// <summary>
    /// Keeps the given reference without copying, so the list and this wrapper share one data
    /// object.
    /// </summary>
    internal XMLNamespace(XMLNamespaceData obj) {
      this.obj = obj;
    }

    /// <summary>
    /// Clones the data object and wraps the copy, so the result is independent of this instance.
    /// </summary>
    public object Clone() {
      return new XMLNamespace((XMLNamespaceData)obj.Clone());
    }

    /// <summary>
    /// Delegates to the data object when it implements IPropertyDescriber, otherwise reports an
    /// empty array.
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]		public string[] GetDescriptiveProps() {
      if (obj is IPropertyDescriber) {
        return ((IPropertyDescriber)obj).GetDescriptiveProps();
      }
      return new string[0];
    }

    [EditorBrowsable(EditorBrowsableState.Never)]		public bool GetShouldSerialize() {
      if (obj is IPropertyDescriber) {
        return ((IPropertyDescriber)obj).GetShouldSerialize();
      }
      return false;
    }

  }

  public sealed class XMLNamespaceList:ICloneable, IList<XMLNamespace>, IList {
    /// <summary>
    /// The caller's list, held by reference, so changes made through either side are visible to
    /// both.
    /// </summary>
    private IList m_List = null;

	/// <summary>
	/// Checked by each mutating member; IsReadOnly reports it rather than the underlying list's
	/// setting.
	/// </summary>
	private bool readOnly = false;
    internal XMLNamespaceList(IList list, bool readOnly) {
      m_List = list;
	  this.readOnly = readOnly;
    }

    public void Add(XMLNamespace value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Add(UnwrapHelper(value));
    }

    public bool Contains(XMLNamespace value) {
      return m_List.Contains(UnwrapHelper(value));
    }

    public int IndexOf(XMLNamespace value) {
      return m_List.IndexOf(UnwrapHelper(value));
    }

    public void Insert(int index, XMLNamespace value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Insert(index, UnwrapHelper(value));
    }

    /// <summary>
    /// IList.Remove returns nothing, so Contains runs first to report whether the item was present.
    /// </summary>
    public bool Remove(XMLNamespace value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      bool result = m_List.Contains(UnwrapHelper(value));
      m_List.Remove(UnwrapHelper(value));
      return result;
    }

    /// <summary>
    /// Stops at the array's end instead of throwing: with 3 items, length 4 and index 2, items 0
    /// and 1 fill positions 2 and 3.
    /// </summary>
    public void CopyTo(XMLNamespace[] array, int index) {
      IEnumerator enumerator = GetEnumerator();
      while (enumerator.MoveNext() && index < array.Length)
        array.SetValue(WrapHelper(enumerator.Current), index++);
    }

    public IEnumerator<XMLNamespace> GetEnumerator() {
      return new XMLNamespaceEnumerator(
        m_List.GetEnumerator(),
        XMLNamespaceList.Wrap
      );
    }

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

    object IList.this[int index] {
      get { return WrapHelper(m_List[index]); }
      set {
		if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
        m_List[index] = UnwrapHelper(value);
      }
    }

    public void Remove(object value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Remove(UnwrapHelper(value));
    }

    /// <summary>
    /// Reads raw items from the underlying list and wraps each one, with the same silent stop at
    /// the array's end.
    /// </summary>
    public void CopyTo(Array array, int index) {
      IEnumerator enumerator = m_List.GetEnumerator();
      while (enumerator.MoveNext() && index < array.Length)
        array.SetValue(WrapHelper(enumerator.Current), index++);
    }

    /// <summary>
    /// Existing wrappers pass through; any other non-null item must be an XMLNamespaceData or the
    /// cast throws InvalidCastException.
    /// </summary>
    private static object Wrap(object o) {
      if (o is XMLNamespace) return o;
      return new XMLNamespace((XMLNamespaceData)o);
    }

    /// <summary>
    /// Data objects pass through; anything else must be an XMLNamespace.
    /// </summary>
    private static object Unwrap(object o) {
      if (o is XMLNamespaceData) return o;
      return ((XMLNamespace)o).Unwrap();
    }

    private object WrapHelper(object o) {
      return o == null ? null : Wrap(o);
    }

    private object UnwrapHelper(object o) {
      return o == null ? null : Unwrap(o);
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
    /// Adds clones so the lists share no data objects; an empty coll never reaches the read-only
    /// check in Add.
    /// </summary>
    public void AddRange(XMLNamespaceList coll) {
      foreach (XMLNamespace o in coll) {
        Add((XMLNamespace)o.Clone());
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

    public XMLNamespace this[int index] {
      get { return (XMLNamespace)WrapHelper(m_List[index]); }
      set {
		if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
        m_List[index] = UnwrapHelper(value);
      }
    }

    IEnumerator IEnumerable.GetEnumerator() {
      return new WrappingEnumerator(
        m_List.GetEnumerator(),
        XMLNamespaceList.Wrap
      );
    }
    
    /// <summary>
    /// Clones element by element into a new ObjectList and keeps the read-only flag; each element
    /// must be non-null because Clone is called on this[i].
    /// </summary>
    public object Clone() {
      core.j2cs.ObjectList list = new core.j2cs.ObjectList();
      for(int i = 0;i < Count;i++) {
        list.Add(this[i].Clone());
      }
      return new XMLNamespaceList(list,readOnly);
    }
  }

}  
