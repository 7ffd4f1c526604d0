/*
 * Wraps FirewallData so its settings can be read and set as properties, and presents a non-generic
 * IList of data objects as a typed FirewallList. Getters read straight through; each setter
 * forwards to the data object and turns a CoreException into an InAzureException built from it.
 * The list unwraps items on the way in and wraps them on the way out, so the underlying list only
 * receives data objects or null through these members. A read of a stored data object builds a new
 * wrapper each time. A read-only flag set at construction blocks every mutating member with
 * NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using nsoftware.core;
namespace nsoftware.InAzure {
  /// <summary>
  /// ExpandableObjectConverter lets a property grid show the firewall settings as expandable child
  /// properties.
  /// </summary>
  [System.ComponentModel.TypeConverter(typeof(ExpandableObjectConverter))]
  public class Firewall:ICloneable, IDisposable, IPropertyDescriber {

    [DefaultValue(false)]
    public bool AutoDetect {
      get { return obj.GetAutoDetect(); }
      // Only setters translate errors: a CoreException becomes an InAzureException built from it,
      // while other exceptions and any exception from the getter pass through unchanged.
      set { 
        try {
          obj.SetAutoDetect(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    /// <summary>
    /// Data object behind every property; Dispose sets it to null, and any later property access
    /// throws NullReferenceException.
    /// </summary>
    private FirewallData obj;
    /// <summary>
    /// Stored as Int32 in the data object; the casts map by numeric value, so an integer with no
    /// matching FirewallTypes member still comes back as that raw enum value.
    /// </summary>
    [DefaultValue(FirewallTypes.fwNone)]
    public FirewallTypes FirewallType {
      get { return (FirewallTypes)obj.GetFirewallType(); }
      set { 
        try {
          obj.SetFirewallType((Int32)value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    [DefaultValue("")]
    public string Host {
      get { return obj.GetHost(); }
      set { 
        try {
          obj.SetHost(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    [DefaultValue("")]
    public string Password {
      get { return obj.GetPassword(); }
      set { 
        try {
          obj.SetPassword(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    /// <summary>
    /// No range check here; any check belongs to SetPort, and its CoreException surfaces as
    /// InAzureException.
    /// </summary>
    [DefaultValue(0)]
    public int Port {
      get { return obj.GetPort(); }
      set { 
        try {
          obj.SetPort(value);
        } catch(CoreException ex) {
          throw new InAzureException(ex);
        }
      }
    }

    [DefaultValue("")]
    public string User {
      get { return obj.GetUser(); }
      set { 
        try {
          obj.SetUser(value);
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

    /// <summary>
    /// Lets FirewallList store the data object rather than the wrapper.
    /// </summary>
    internal FirewallData Unwrap () {
      return obj;
    }

    public Firewall() {
      obj = new FirewallData();
    }

    /// <summary>
    /// Keeps the given reference without copying, so the list and this wrapper share one data
    /// object.
    /// </summary>
    internal Firewall(FirewallData obj) {
      this.obj = obj;
    }

    /// <summary>
    /// Clones the data object and wraps the copy, so changes to the clone don't reach this
    /// instance.
    /// </summary>
    public object Clone() {
      return new Firewall((FirewallData)obj.Clone());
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

    /// <summary>
    /// False when the data object isn't a describer.
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]		public bool GetShouldSerialize() {
      if (obj is IPropertyDescriber) {
        return ((IPropertyDescriber)obj).GetShouldSerialize();
      }
      return false;
    }

  }

  public sealed class FirewallList:ICloneable, IList<Firewall>, IList {
    /// <summary>
    /// The caller's list, held by reference, so changes made through either side are visible to
    /// both.
    /// </summary>
    private IList m_List = null;

	/// <summary>
	/// Fixed at construction and checked by each mutating member.
	/// </summary>
	private bool readOnly = false;
    internal FirewallList(IList list, bool readOnly) {
      m_List = list;
	  this.readOnly = readOnly;
    }

    public void Add(Firewall value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Add(UnwrapHelper(value));
    }

    public bool Contains(Firewall value) {
      return m_List.Contains(UnwrapHelper(value));
    }

    public int IndexOf(Firewall value) {
      return m_List.IndexOf(UnwrapHelper(value));
    }

    public void Insert(int index, Firewall value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Insert(index, UnwrapHelper(value));
    }

    /// <summary>
    /// Contains is checked before Remove because IList.Remove gives no result, so the return value
    /// means the item was present.
    /// </summary>
    public bool Remove(Firewall value) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      bool result = m_List.Contains(UnwrapHelper(value));
      m_List.Remove(UnwrapHelper(value));
      return result;
    }

    /// <summary>
    /// Stops at the array's end instead of throwing: with 4 items, length 2 and index 0, only items
    /// 0 and 1 are copied.
    /// </summary>
    public void CopyTo(Firewall[] array, int index) {
      IEnumerator enumerator = GetEnumerator();
      while (enumerator.MoveNext() && index < array.Length)
        array.SetValue(WrapHelper(enumerator.Current), index++);
    }

    public IEnumerator<Firewall> GetEnumerator() {
      return new FirewallEnumerator(
        m_List.GetEnumerator(),
        FirewallList.Wrap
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

    /// <summary>
    /// Explicit IList indexer; writes unwrap the value and reads wrap it.
    /// </summary>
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
    /// Existing wrappers pass through; any other non-null item must be a FirewallData or the cast
    /// throws InvalidCastException.
    /// </summary>
    private static object Wrap(object o) {
      if (o is Firewall) return o;
      return new Firewall((FirewallData)o);
    }

    /// <summary>
    /// Data objects pass through; anything else must be a Firewall.
    /// </summary>
    private static object Unwrap(object o) {
      if (o is FirewallData) return o;
      return ((Firewall)o).Unwrap();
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
    /// Adds clones so this list shares no data objects with coll; an empty coll adds nothing and
    /// never reaches the read-only check.
    /// </summary>
    public void AddRange(FirewallList coll) {
      foreach (Firewall o in coll) {
        Add((Firewall)o.Clone());
      }
    }

    public void Clear() {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.Clear();
    }

    public bool IsFixedSize {
      get { return m_List.IsFixedSize; }
    }

    /// <summary>
    /// Reports only this wrapper's flag, not the underlying list's own IsReadOnly.
    /// </summary>
    public bool IsReadOnly {
      get { return readOnly; }
    }

    public void RemoveAt(int index) {
      if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
      m_List.RemoveAt(index);
    }

    public Firewall this[int index] {
      get { return (Firewall)WrapHelper(m_List[index]); }
      set {
		if (readOnly) throw new System.NotSupportedException("Operation prohibited: list is read-only.");
        m_List[index] = UnwrapHelper(value);
      }
    }

    IEnumerator IEnumerable.GetEnumerator() {
      return new WrappingEnumerator(
        m_List.GetEnumerator(),
        FirewallList.Wrap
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
      return new FirewallList(list,readOnly);
    }
  }

}  
