/*
 * Wraps AzureParamData objects for public use and presents a non-generic IList of them as a typed
 * list. AzureParam reads Name and Value straight from its data object. AzureParamList unwraps each
 * element on the way in and wraps it on the way out, so its own members only put data objects or
 * null into the underlying list. Each read of a stored data object builds a new wrapper. Contains,
 * IndexOf and Remove compare the unwrapped data objects, and a read-only flag fixed at
 * construction makes each mutating member throw NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using nsoftware.core;
namespace nsoftware.InAzure {
  /// <summary>
  /// ExpandableObjectConverter lets a property grid expand an instance into its properties.
  /// </summary>
  [System.ComponentModel.TypeConverter(typeof(ExpandableObjectConverter))]
  public class AzureParam:ICloneable, IDisposable, IPropertyDescriber {

    [DefaultValue("")]
    public string Name {
      get { return obj.GetName(); }
    }

    [DefaultValue("")]
    public string Value {
      get { return obj.GetValue(); }
    }

    /// <summary>
    /// Data object behind every member; Dispose sets it to null, after which property reads and
    /// Clone throw NullReferenceException.
    /// </summary>
    private AzureParamData obj;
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

    internal AzureParamData Unwrap () {
      return obj;
    }

    public AzureParam() {
      obj = new AzureParamData();
    }

    /// <summary>
    /// Keeps the given reference without copying, so this wrapper and whoever passed it share one
    /// data object.
    /// </summary>
    internal AzureParam(AzureParamData obj) {
      this.obj = obj;
    }

    /// <summary>
    /// Clones the data object and wraps the copy, so the result shares no data object with this
    /// instance.
    /// </summary>
    public object Clone() {
      return new AzureParam((AzureParamData)obj.Clone());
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

  public sealed class AzureParamList:ICloneable, IList<AzureParam>, IList {
    /// <summary>
    /// The caller's list, held by reference, so changes made here show up there and the reverse.
    /// </summary>
    private IList m_List = null;

	/// <summary>
	/// Checked by every mutating member; IsReadOnly reports this flag, not the underlying list's
	/// own setting.
	/// </summary>
	private bool readOnly = false;
    internal AzureParamList(IList list, bool readOnly) {
      m_List = list;
	  this.readOnly = readOnly;
    }

    public void Add(AzureParam value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Add(UnwrapHelper(value));
    }

    public bool Contains(AzureParam value) {
      return m_List.Contains(UnwrapHelper(value));
    }

    public int IndexOf(AzureParam value) {
      return m_List.IndexOf(UnwrapHelper(value));
    }

    public void Insert(int index, AzureParam value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Insert(index, UnwrapHelper(value));
    }

    /// <summary>
    /// IList.Remove returns nothing, so Contains runs first to report whether the item was present
    /// before removal.
    /// </summary>
    public bool Remove(AzureParam value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      bool result = m_List.Contains(UnwrapHelper(value));
      m_List.Remove(UnwrapHelper(value));
      return result;
    }

    /// <summary>
    /// Stops at the array's end instead of throwing: with 5 items, array length 3 and index 1,
    /// items 0 and 1 land at positions 1 and 2 and the rest are skipped.
    /// </summary>
    public void CopyTo(AzureParam[] array, int index) {
      IEnumerator enumerator = GetEnumerator();
      while (enumerator.MoveNext() && index < array.Length)
        array.SetValue(WrapHelper(enumerator.Current), index++);
    }

    public IEnumerator<AzureParam> GetEnumerator() {
      return new AzureParamEnumerator(
        m_List.GetEnumerator(),
        AzureParamList.Wrap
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

    public void CopyTo(Array array, int index) {
      IEnumerator enumerator = m_List.GetEnumerator();
      while (enumerator.MoveNext() && index < array.Length)
        array.SetValue(WrapHelper(enumerator.Current), index++);
    }

    /// <summary>
    /// Leaves existing wrappers as they are; any other non-null item must be an AzureParamData or
    /// the cast throws InvalidCastException.
    /// </summary>
    private static object Wrap(object o) {
      if (o is AzureParam) return o;
      return new AzureParam((AzureParamData)o);
    }

    /// <summary>
    /// Inverse of Wrap: data objects pass through, and anything else must be an AzureParam.
    /// </summary>
    private static object Unwrap(object o) {
      if (o is AzureParamData) return o;
      return ((AzureParam)o).Unwrap();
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
    /// Adds clones so the two lists share no data objects; an empty coll adds nothing and so never
    /// reaches the read-only check.
    /// </summary>
    public void AddRange(AzureParamList coll) {
      foreach (AzureParam o in coll) {
        Add((AzureParam)o.Clone());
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

    public AzureParam this[int index] {
      get { return (AzureParam)WrapHelper(m_List[index]); }
      set {
		if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
        m_List[index] = UnwrapHelper(value);
      }
    }

    IEnumerator IEnumerable.GetEnumerator() {
      return new WrappingEnumerator(
        m_List.GetEnumerator(),
        AzureParamList.Wrap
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
      return new AzureParamList(list,readOnly);
    }
  }

}  
