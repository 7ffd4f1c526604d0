using nsoftware.core;
using nsoftware.core.j2cs;
using System;

namespace nsoftware.InAzure {
    using nsoftware.core;

    using System.Collections;
    using System.Collections.Generic;
    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
    public class AzureQueue : ICloneable, IDisposable, IDescriptiveObject {
        /// <summary>
        /// The wrapped info object holds all state. Every property reads through it, so nothing may
        /// be used after Dispose sets it to null.
        /// </summary>
        private QueueInfo obj = null;
        public AzureQueue() {
            obj = new QueueInfo();
        }
        public AzureQueue(string name, string URL) {
            obj = new QueueInfo(name, URL);
        }
        /// <summary>
        /// Wraps an existing info object without copying it, so the list view and this wrapper
        /// share one instance.
        /// </summary>
        internal AzureQueue(QueueInfo obj) {
            this.obj = obj;
        }
        internal QueueInfo Unwrap() {
            return obj;
        }
        [System.ComponentModel.DefaultValue("")]
        public string Name {
            get {
                return obj.GetName();
            }
        }
        [System.ComponentModel.DefaultValue("")]
        public string URL {
            get {
                return obj.GetURL();
            }
        }
        /// <summary>
        /// Disposal goes one way only. After it, Name, URL and Clone dereference a null field and
        /// throw NullReferenceException.
        /// </summary>
        public void Dispose() {
            if (obj != null && obj is IDisposable) {
                ((IDisposable)obj).Dispose();
            }
            obj = null;
        }
        /// <summary>
        /// Deep copy: the clone wraps a new info object, so changing one never affects the other.
        /// </summary>
        public object Clone() {
            return new AzureQueue((QueueInfo)obj.Clone());
        }
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public string[] GetDescriptiveProps() {
            // The info object may not provide descriptive metadata. Then there are no descriptive
            // props and nothing to serialize.
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetDescriptiveProps();
            }
            return new string[0];
        }
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public bool GetShouldSerialize() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetShouldSerialize();
            }
            return false;
        }
    }

    /// <summary>
    /// A typed view over an untyped list of QueueInfo. Items are stored unwrapped and wrapped again
    /// on each read. So two reads of the same index give different AzureQueue objects that share
    /// one QueueInfo.
    /// </summary>
    public sealed class AzureQueueList : ICloneable, IList<AzureQueue>, IList {
        
        private IList m_List = null;

        private bool readOnly = false;

        /// <summary>
        /// The caller owns the list passed in, and it is not copied. Changes made here show in that
        /// list, and the other way round.
        /// </summary>
        internal AzureQueueList(IList list, bool readOnly) {
            m_List = list;
            this.readOnly = readOnly;
        }

        public void Add(AzureQueue value) {
            // Every mutator checks readOnly before touching m_List, so a read-only view is never
            // partly changed.
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");            
            m_List.Add(UnwrapHelper(value));
        }

        public bool Contains(AzureQueue value) {
            // The lookup compares the unwrapped QueueInfo, so a fresh wrapper around the same info
            // object still matches.
            return m_List.Contains(UnwrapHelper(value));
        }

        public int IndexOf(AzureQueue value) {
            return m_List.IndexOf(UnwrapHelper(value));
        }

        public void Insert(int index, AzureQueue value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Insert(index, UnwrapHelper(value));
        }

        public bool Remove(AzureQueue value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            // IList.Remove returns nothing, so presence is checked first to give the bool that
            // ICollection<T> expects. A missing item returns false and throws nothing.
            bool found = m_List.Contains(UnwrapHelper(value));
            m_List.Remove(UnwrapHelper(value));
            return found;
        }

        public void CopyTo(AzureQueue[] array, int index) {
            System.Collections.IEnumerator e = GetEnumerator();
            // The copy stops quietly at the end of the array instead of throwing. Example: with 5
            // items, a length-4 array and index 2, only items 0 and 1 are copied, into slots 2 and
            // 3.
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }
        public IEnumerator<AzureQueue> GetEnumerator() {
            return new AzureQueueEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }        

        public int Add(Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            return m_List.Add(UnwrapHelper(value));
        }

        public bool Contains(Object value) {
            return m_List.Contains(UnwrapHelper(value));
        }

        public int IndexOf(Object value) {
            return m_List.IndexOf(UnwrapHelper(value));
        }

        public void Insert(int index, Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Insert(index, UnwrapHelper(value));
        }

        Object IList.this[int index] {
            get {
                return WrapHelper(m_List[index]);
            } set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        public void Remove(Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Remove(UnwrapHelper(value));
        }

        /// <summary>
        /// Same truncating copy for the untyped interface. Each element is wrapped, so the array
        /// gets AzureQueue objects, not QueueInfo.
        /// </summary>
        public void CopyTo(System.Array array, int index) {
            System.Collections.IEnumerator e = m_List.GetEnumerator();
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }

        /// <summary>
        /// Raw entries are wrapped, and entries that are already wrappers pass through unchanged.
        /// Any other type makes the cast throw InvalidCastException.
        /// </summary>
        private static Object Wrap(Object o) {
            if (o is AzureQueue) return o;
            return new AzureQueue((QueueInfo)o);
        }

        /// <summary>
        /// Accepts either a raw QueueInfo or a wrapper. Callers can pass both forms through IList.
        /// </summary>
        private static Object Unwrap(Object o) {
            if (o is QueueInfo) return o;
            return ((AzureQueue)o).Unwrap();
        }
        /// <summary>
        /// Null entries stay null in both directions and are never wrapped.
        /// </summary>
        private Object WrapHelper(Object o) {
            return o == null ? null : Wrap(o);
        }

        private Object UnwrapHelper(Object o) {
            return o == null ? null : Unwrap(o);
        }

        public int Count {
            get {
                return m_List.Count;
            }
        }

        public bool IsSynchronized {
            get {
                return m_List.IsSynchronized;
            }
        }

        public object SyncRoot {
            get {
                return m_List.SyncRoot;
            }
        }

        /// <summary>
        /// Each item is cloned before it is added, so the two lists never share info objects. On a
        /// read-only target, the first Add throws.
        /// </summary>
        public void AddRange(AzureQueueList coll) {
            foreach (AzureQueue obj in coll) 
                Add((AzureQueue)obj.Clone());
        }        

        public void Clear() {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Clear();
        }

        public bool IsFixedSize {
            get {
                return m_List.IsFixedSize;
            }
        }
        /// <summary>
        /// Reports only this view's flag. IsFixedSize and IsSynchronized come from the underlying
        /// list.
        /// </summary>
        public bool IsReadOnly {
            get {
                return readOnly;
            }
        }

        public void RemoveAt(int index) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.RemoveAt(index);
        }

        public AzureQueue this[int index] {
            get {
                return (AzureQueue)WrapHelper(m_List[index]);
            }
            set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            // The non-generic enumerator is built the same way, so both foreach styles yield
            // wrappers.
            return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }

        /// <summary>
        /// A deep copy that keeps the read-only flag. Each element is cloned into a new ObjectList,
        /// so the copy shares nothing with m_List.
        /// </summary>
        public Object Clone() {
            ObjectList clone = new ObjectList();

            for (int i = 0; i < Count; i++) {
                clone.Add(this[i].Clone());
            }
            return new AzureQueueList(clone, readOnly);
        }        
    }

    /// <summary>
    /// Wraps elements lazily on each read of Current. Reading Current twice gives two wrappers over
    /// the same QueueInfo.
    /// </summary>
    public class AzureQueueEnumerator : IEnumerator<AzureQueue> {
        
        private WrapFunction Wrap;
        private IEnumerator m_Enumerator = null;
        internal AzureQueueEnumerator(IEnumerator enumerator, WrapFunction wrap) {
            m_Enumerator = enumerator;
            Wrap = wrap;
        }

        protected Object WrapHelper(Object o) {
            return o == null ? null : Wrap(o);
        }
        public AzureQueue Current {
            get {
                return (AzureQueue)WrapHelper(m_Enumerator.Current);
            }
        }        

        Object IEnumerator.Current {
            get {
                return WrapHelper(m_Enumerator.Current);
            }
        }

        public Boolean MoveNext() {
            return m_Enumerator.MoveNext();
        }

        public void Reset() {
            m_Enumerator.Reset();
        }

        /// <summary>
        /// After Dispose, MoveNext, Reset and Current all throw NullReferenceException, because the
        /// inner enumerator is gone.
        /// </summary>
        public void Dispose() {
            m_Enumerator = null;
        }
    }
}
namespace nsoftware.InAzure {
    using nsoftware.core;

    using System.Collections;
    using System.Collections.Generic;
    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
    public class AzureEntityProperty : ICloneable, IDisposable, IDescriptiveObject {
        private EntityPropertyInfo obj = null;
        public AzureEntityProperty() {
            obj = new EntityPropertyInfo();
        }
        public AzureEntityProperty(string name, int type, string value) {
            obj = new EntityPropertyInfo(name, type, value);
        }
        /// <summary>
        /// The byte array is cloned, so later changes to the caller's array do not reach the stored
        /// property.
        /// </summary>
        public AzureEntityProperty(string name, int type, byte[] value) {
            obj = new EntityPropertyInfo(name, type, (value != null ? (byte[])value.Clone() : null));
        }
        internal AzureEntityProperty(EntityPropertyInfo obj) {
            this.obj = obj;
        }
        internal EntityPropertyInfo Unwrap() {
            return obj;
        }
        [System.ComponentModel.DefaultValue("")]
        public string Name {
            get {
                return obj.GetName();
            }
            // Validation failures from the core layer come back as InAzureException. Callers never
            // see CoreException.
            set {
                try {
                    obj.SetName(value);
                }
                catch (CoreException ex) {
                    throw new InAzureException(ex);
                }
            }
        }
        /// <summary>
        /// The enum is stored as an int. Its numeric values must match what the core layer expects,
        /// and the default is etString (7).
        /// </summary>
        [System.ComponentModel.DefaultValue(TEntityTypes.etString)]
        public TEntityTypes Type {
            get {
                // An int with no enum member still casts without error and gives an unnamed
                // TEntityTypes value.
                return (TEntityTypes) obj.GetEntityType();
            }
            set {
                try {
                    obj.SetEntityType((int) value);
                }
                catch (CoreException ex) {
                    throw new InAzureException(ex);
                }
            }
        }
        /// <summary>
        /// Binary and text views share one stored value. Setting either one replaces what the other
        /// reads.
        /// </summary>
        public byte[] ValueB {
            get {
                return obj.GetValue();
            }
            set {
                try {
                    // A copy is stored, so the caller may reuse its array after setting.
                    obj.SetValue((value != null ? (byte[])value.Clone() : null));
                }
                catch (CoreException ex) {
                    throw new InAzureException(ex);
                }
            }
        }
        public string Value {
            get {
                // Text form of the same bytes. The conversion goes through ByteText in both
                // directions.
                return ByteText.ToText(obj.GetValue());
            }
            set {
                try {
                    obj.SetValue(ByteText.ToBytes(value));
                }
                catch (CoreException ex) {
                    throw new InAzureException(ex);
                }
            }
        }

        /// <summary>
        /// Stores only the given slice. Range checking is left to the core layer, whose errors come
        /// back as InAzureException.
        /// </summary>
        public void SetValue(byte[] value, int offset, int length) {
            try {
                obj.SetValue(value, offset, length);
            }
            catch (CoreException ex) {
                throw new InAzureException(ex);
            }
        }
        public void Dispose() {
            if (obj != null && obj is IDisposable) {
                ((IDisposable)obj).Dispose();
            }
            obj = null;
        }
        /// <summary>
        /// Deep copy through EntityPropertyInfo.Clone, so name, type and value are not shared with
        /// the original.
        /// </summary>
        public object Clone() {
            return new AzureEntityProperty((EntityPropertyInfo)obj.Clone());
        }
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public string[] GetDescriptiveProps() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetDescriptiveProps();
            }
            return new string[0];
        }
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public bool GetShouldSerialize() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetShouldSerialize();
            }
            return false;
        }
    }

    /// <summary>
    /// Same wrap-on-read view as AzureQueueList, over EntityPropertyInfo entries. The readOnly flag
    /// blocks every mutator.
    /// </summary>
    public sealed class AzureEntityPropertyList : ICloneable, IList<AzureEntityProperty>, IList {
        
        private IList m_List = null;

        private bool readOnly = false;

        internal AzureEntityPropertyList(IList list, bool readOnly) {
            m_List = list;
            this.readOnly = readOnly;
        }

        public void Add(AzureEntityProperty value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");            
            m_List.Add(UnwrapHelper(value));
        }

        public bool Contains(AzureEntityProperty value) {
            return m_List.Contains(UnwrapHelper(value));
        }

        public int IndexOf(AzureEntityProperty value) {
            return m_List.IndexOf(UnwrapHelper(value));
        }

        public void Insert(int index, AzureEntityProperty value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Insert(index, UnwrapHelper(value));
        }

        public bool Remove(AzureEntityProperty value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            // Presence is checked before removal so the bool result is right. IList.Remove gives
            // no signal of its own.
            bool found = m_List.Contains(UnwrapHelper(value));
            m_List.Remove(UnwrapHelper(value));
            return found;
        }

        public void CopyTo(AzureEntityProperty[] array, int index) {
            System.Collections.IEnumerator e = GetEnumerator();
            // The copy stops at the end of the array without an exception, so some items may not
            // be copied.
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }
        public IEnumerator<AzureEntityProperty> GetEnumerator() {
            return new AzureEntityPropertyEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }        

        public int Add(Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            return m_List.Add(UnwrapHelper(value));
        }

        public bool Contains(Object value) {
            return m_List.Contains(UnwrapHelper(value));
        }

        public int IndexOf(Object value) {
            return m_List.IndexOf(UnwrapHelper(value));
        }

        public void Insert(int index, Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Insert(index, UnwrapHelper(value));
        }

        Object IList.this[int index] {
            get {
                return WrapHelper(m_List[index]);
            } set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        public void Remove(Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Remove(UnwrapHelper(value));
        }

        public void CopyTo(System.Array array, int index) {
            System.Collections.IEnumerator e = m_List.GetEnumerator();
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }

        /// <summary>
        /// Wrappers pass through and raw infos get a new wrapper. Other element types throw
        /// InvalidCastException.
        /// </summary>
        private static Object Wrap(Object o) {
            if (o is AzureEntityProperty) return o;
            return new AzureEntityProperty((EntityPropertyInfo)o);
        }

        private static Object Unwrap(Object o) {
            if (o is EntityPropertyInfo) return o;
            return ((AzureEntityProperty)o).Unwrap();
        }
        private Object WrapHelper(Object o) {
            return o == null ? null : Wrap(o);
        }

        private Object UnwrapHelper(Object o) {
            return o == null ? null : Unwrap(o);
        }

        public int Count {
            get {
                return m_List.Count;
            }
        }

        public bool IsSynchronized {
            get {
                return m_List.IsSynchronized;
            }
        }

        public object SyncRoot {
            get {
                return m_List.SyncRoot;
            }
        }

        /// <summary>
        /// Adds clones, so the source and target lists do not share property objects.
        /// </summary>
        public void AddRange(AzureEntityPropertyList coll) {
            foreach (AzureEntityProperty obj in coll) 
                Add((AzureEntityProperty)obj.Clone());
        }        

        public void Clear() {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Clear();
        }

        public bool IsFixedSize {
            get {
                return m_List.IsFixedSize;
            }
        }
        public bool IsReadOnly {
            get {
                return readOnly;
            }
        }

        public void RemoveAt(int index) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.RemoveAt(index);
        }

        public AzureEntityProperty this[int index] {
            get {
                return (AzureEntityProperty)WrapHelper(m_List[index]);
            }
            set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }

        /// <summary>
        /// The clone keeps the read-only state and holds deep copies of every property.
        /// </summary>
        public Object Clone() {
            ObjectList clone = new ObjectList();

            for (int i = 0; i < Count; i++) {
                clone.Add(this[i].Clone());
            }
            return new AzureEntityPropertyList(clone, readOnly);
        }        
    }

    public class AzureEntityPropertyEnumerator : IEnumerator<AzureEntityProperty> {
        
        private WrapFunction Wrap;
        private IEnumerator m_Enumerator = null;
        internal AzureEntityPropertyEnumerator(IEnumerator enumerator, WrapFunction wrap) {
            m_Enumerator = enumerator;
            Wrap = wrap;
        }

        protected Object WrapHelper(Object o) {
            return o == null ? null : Wrap(o);
        }
        public AzureEntityProperty Current {
            get {
                return (AzureEntityProperty)WrapHelper(m_Enumerator.Current);
            }
        }        

        Object IEnumerator.Current {
            get {
                return WrapHelper(m_Enumerator.Current);
            }
        }

        public Boolean MoveNext() {
            return m_Enumerator.MoveNext();
        }

        public void Reset() {
            m_Enumerator.Reset();
        }

        public void Dispose() {
            m_Enumerator = null;
        }
    }
}
namespace nsoftware.InAzure {
    using nsoftware.core;

    using System.Collections;
    using System.Collections.Generic;
    /// <summary>
    /// Read-only snapshot of a table listing. LastModified is kept as the string it was given, not
    /// parsed.
    /// </summary>
    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
    public class AzureTable : ICloneable, IDisposable, IDescriptiveObject {
        private TableInfo obj = null;
        public AzureTable() {
            obj = new TableInfo();
        }
        /// <summary>
        /// All three values are fixed at construction. No public setters exist.
        /// </summary>
        public AzureTable(string name, string URL, string lastModified) {
            obj = new TableInfo(name, URL, lastModified);
        }
        internal AzureTable(TableInfo obj) {
            this.obj = obj;
        }
        internal TableInfo Unwrap() {
            return obj;
        }
        [System.ComponentModel.DefaultValue("")]
        public string LastModified {
            get {
                return obj.GetLastModified();
            }
        }
        [System.ComponentModel.DefaultValue("")]
        public string Name {
            get {
                return obj.GetName();
            }
        }
        [System.ComponentModel.DefaultValue("")]
        public string URL {
            get {
                return obj.GetURL();
            }
        }
        public void Dispose() {
            if (obj != null && obj is IDisposable) {
                ((IDisposable)obj).Dispose();
            }
            obj = null;
        }
        public object Clone() {
            return new AzureTable((TableInfo)obj.Clone());
        }
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public string[] GetDescriptiveProps() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetDescriptiveProps();
            }
            return new string[0];
        }
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public bool GetShouldSerialize() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetShouldSerialize();
            }
            return false;
        }
    }

    /// <summary>
    /// Same wrap-on-read view as AzureQueueList, over TableInfo entries.
    /// </summary>
    public sealed class AzureTableList : ICloneable, IList<AzureTable>, IList {
        
        private IList m_List = null;

        private bool readOnly = false;

        internal AzureTableList(IList list, bool readOnly) {
            m_List = list;
            this.readOnly = readOnly;
        }

        public void Add(AzureTable value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");            
            m_List.Add(UnwrapHelper(value));
        }

        public bool Contains(AzureTable value) {
            return m_List.Contains(UnwrapHelper(value));
        }

        public int IndexOf(AzureTable value) {
            return m_List.IndexOf(UnwrapHelper(value));
        }

        public void Insert(int index, AzureTable value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Insert(index, UnwrapHelper(value));
        }

        public bool Remove(AzureTable value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            // Contains runs before Remove because IList.Remove cannot report whether anything was
            // removed.
            bool found = m_List.Contains(UnwrapHelper(value));
            m_List.Remove(UnwrapHelper(value));
            return found;
        }

        public void CopyTo(AzureTable[] array, int index) {
            System.Collections.IEnumerator e = GetEnumerator();
            // The copy stops at the end of the array without an exception, so some items may not
            // be copied.
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }
        public IEnumerator<AzureTable> GetEnumerator() {
            return new AzureTableEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }        

        public int Add(Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            return m_List.Add(UnwrapHelper(value));
        }

        public bool Contains(Object value) {
            return m_List.Contains(UnwrapHelper(value));
        }

        public int IndexOf(Object value) {
            return m_List.IndexOf(UnwrapHelper(value));
        }

        public void Insert(int index, Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Insert(index, UnwrapHelper(value));
        }

        Object IList.this[int index] {
            get {
                return WrapHelper(m_List[index]);
            } set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        public void Remove(Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Remove(UnwrapHelper(value));
        }

        public void CopyTo(System.Array array, int index) {
            System.Collections.IEnumerator e = m_List.GetEnumerator();
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }

        /// <summary>
        /// Wrappers pass through and TableInfo entries get a new wrapper. Any other type fails the
        /// cast.
        /// </summary>
        private static Object Wrap(Object o) {
            if (o is AzureTable) return o;
            return new AzureTable((TableInfo)o);
        }

        private static Object Unwrap(Object o) {
            if (o is TableInfo) return o;
            return ((AzureTable)o).Unwrap();
        }
        private Object WrapHelper(Object o) {
            return o == null ? null : Wrap(o);
        }

        private Object UnwrapHelper(Object o) {
            return o == null ? null : Unwrap(o);
        }

        public int Count {
            get {
                return m_List.Count;
            }
        }

        public bool IsSynchronized {
            get {
                return m_List.IsSynchronized;
            }
        }

        public object SyncRoot {
            get {
                return m_List.SyncRoot;
            }
        }

        public void AddRange(AzureTableList coll) {
            foreach (AzureTable obj in coll) 
                Add((AzureTable)obj.Clone());
        }        

        public void Clear() {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Clear();
        }

        public bool IsFixedSize {
            get {
                return m_List.IsFixedSize;
            }
        }
        public bool IsReadOnly {
            get {
                return readOnly;
            }
        }

        public void RemoveAt(int index) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.RemoveAt(index);
        }

        public AzureTable this[int index] {
            get {
                return (AzureTable)WrapHelper(m_List[index]);
            }
            set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }

        /// <summary>
        /// Deep copy that keeps the read-only flag of this view.
        /// </summary>
        public Object Clone() {
            ObjectList clone = new ObjectList();

            for (int i = 0; i < Count; i++) {
                clone.Add(this[i].Clone());
            }
            return new AzureTableList(clone, readOnly);
        }        
    }

    public class AzureTableEnumerator : IEnumerator<AzureTable> {
        
        private WrapFunction Wrap;
        private IEnumerator m_Enumerator = null;
        internal AzureTableEnumerator(IEnumerator enumerator, WrapFunction wrap) {
            m_Enumerator = enumerator;
            Wrap = wrap;
        }

        protected Object WrapHelper(Object o) {
            return o == null ? null : Wrap(o);
        }
        public AzureTable Current {
            get {
                return (AzureTable)WrapHelper(m_Enumerator.Current);
            }
        }        

        Object IEnumerator.Current {
            get {
                return WrapHelper(m_Enumerator.Current);
            }
        }

        public Boolean MoveNext() {
            return m_Enumerator.MoveNext();
        }

        public void Reset() {
            m_Enumerator.Reset();
        }

        /// <summary>
        /// The enumerator cannot be used after disposal.
        /// </summary>
        public void Dispose() {
            m_Enumerator = null;
        }
    }
}

internal class IndexTable
{
    internal static System.Collections.Generic.Dictionary<String, int> Entries;
}

namespace nsoftware.InAzure
{
    /// <summary>
    /// These numeric values are exchanged as ints with the core layer, so renumbering them changes
    /// behavior. The same holds for every enum below.
    /// </summary>
    public enum AzurerequestFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
    public enum AzurerequestStoreTypes
    {
        stBlobQueue = 0,
        stTable = 1
    }
    public enum BlobAccessPolicies
    {
        apFullPublic = 0,
        apBlobsOnly = 1,
        apPrivate = 2
    }
    public enum BlobFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
    public enum CertStoreTypes
    {
        cstUser = 0,
        cstMachine = 1,
        cstPFXFile = 2,
        cstPFXBlob = 3,
        cstJKSFile = 4,
        cstJKSBlob = 5,
        cstPEMKeyFile = 6,
        cstPEMKeyBlob = 7,
        cstPublicKeyFile = 8,
        cstPublicKeyBlob = 9,
        cstSSHPublicKey = 10,
        cstP7BFile = 11,
        cstP7BBlob = 12
    }
    public enum FirewallTypes
    {
        fwNone = 0,
        fwTunnel = 1,
        fwSOCKS4 = 2,
        fwSOCKS5 = 3
    }
    public enum ProxyAuthSchemes
    {
        authBasic = 0,
        authDigest = 1,
        authProprietary = 2,
        authNone = 3,
        authNtlm = 4,
        authNegotiate = 5
    }
    public enum ProxySSLTypes
    {
        psAutomatic = 0,
        psAlways = 1,
        psNever = 2,
        psTunnel = 3
    }
    public enum QueueFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
    public enum TBlockTypes
    {
        btCommitted = 0,
        btUncommitted = 1,
        btLatest = 2
    }
    public enum TEntityTypes
    {
        etBinary = 0,
        etBoolean = 1,
        etDateTime = 2,
        etDouble = 3,
        etGuid = 4,
        etInt32 = 5,
        etInt64 = 6,
        etString = 7
    }
    public enum TableFollowRedirects
    {
        frNever = 0,
        frAlways = 1,
        frSameScheme = 2
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface IConnectionEvents
    {
        void OnDataIn(byte[] data);
        void OnText(String text);
        void OnError(int code, String description);
        void OnStatus(String message);
        void OnLog(String message);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface INativeProvider
    {
        void Initialize(ProviderOptions options);
        ProviderResult Open(String name, byte[] data);
        ProviderEntry[] FindEntries(String filter);
        System.IntPtr GetHandle();
        int GetStatus();
        String GetValue(String name, String defaultValue);
        bool Contains(String name);
        String Lookup(String name);
        ProviderStore OpenStore(String name, String password);
        String Compute(String algorithm, byte[] data);
        ProviderKey CreateKey(String algorithm, byte[] data);
        void Report(int code, byte[] data, String message);
        void Close();
        void SetHandle(System.IntPtr handle);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    /// <summary>
    /// Lets wrappers forward descriptive metadata from their info objects. When an object does not
    /// implement it, the wrappers fall back to no props and no serialization.
    /// </summary>
    internal interface IDescriptiveObject
    {
        String[] GetDescriptiveProps();
        bool GetShouldSerialize();
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface IBlobEvents
    {
        void OnError(int code, String description);
        void OnStatus(int code, String message);
        void OnHeader(String field, String value);
        void OnTransfer(int direction, long bytesTransferred, int percentDone, byte[] text);
        void OnLog(int level, String message);
        void OnStartTransfer(int direction);
        void OnEndTransfer(int direction);
        void OnRedirect(String location, int code, String text);
        void OnBlock(String id, int offset, int length);
        void OnContainer(String name, String url, String lastModified, String etag);
        void OnCookie(String name, String value, String expires);
        void OnMetadata(String name, String value);
        void OnBlob(String name, String url, String lastModified, String etag, String contentType, String contentEncoding, long contentLength, String contentLanguage, String contentHash, String leaseStatus, String blobType, String snapshot);
        void OnSSLStatus(String message);
        /// <summary>
        /// Accept is an array so the handler can write its decision back to the caller.
        /// </summary>
        void OnServerAuthentication(byte[] certEncoded, String subject, String issuer, String status, bool[] accept);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface IQueueEvents
    {
        void OnError(int code, String description);
        void OnStatus(int code, String message);
        void OnHeader(String field, String value);
        void OnTransfer(int direction, long bytesTransferred, int percentDone, byte[] text);
        void OnLog(int level, String message);
        void OnStartTransfer(int direction);
        void OnEndTransfer(int direction);
        void OnRedirect(String location, int code, String text);
        void OnMessage(String id, String text, String insertionTime, String expirationTime);
        void OnCookie(String name, String value, String expires);
        void OnSSLStatus(String message);
        void OnServerAuthentication(byte[] certEncoded, String subject, String issuer, String status, bool[] accept);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface IRequestEvents
    {
        void OnCertificate(byte[] certEncoded, String subject, String issuer, String status, int code, int flags);
        void OnServerAuthentication(byte[] certEncoded, String subject, String issuer, String status, bool[] accept);
        void OnError(int code, String description);
        void OnStatus(String message);
    }
}
namespace nsoftware.core
{

    using nsoftware.InAzure;    

    using System;

    internal interface ITableEvents
    {
        void OnError(int code, String description);
        void OnProperty(String name, int type, String value);
        void OnStatus(int code, String message);
        void OnHeader(String field, String value);
        /// <summary>
        /// Accept is an array so the handler's answer can be written back to the caller.
        /// </summary>
        void OnConfirm(String text, bool[] accept);
        void OnEntity(String partitionKey, String rowKey, String timestamp, String etag, String url, bool more);
        void OnRedirect(String location, int code, String text);
        void OnData(byte[] data);
        void OnSSLStatus(String message);
        void OnTable(String name, String url, String lastModified, bool more);
        void OnBegin(String name);
        void OnLog(int level, String message);
        void OnValues(String name, String[] values);
        void OnEnd(String name);
        void OnCookie(String text);
        void OnNotice(String text);
        void OnMetadata(String name, String value);
        void OnItem(String name, String url, String lastModified, bool more);
        void OnAttribute(String name, String value);
    }
}
