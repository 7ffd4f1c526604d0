/*
 * Presents table entries, each held as a TableInfo, as read-only AzureTable wrappers, and presents
 * a caller's untyped IList of those entries as a typed list. AzureTableList unwraps wrappers to
 * their TableInfo before storing, searching or removing them. On each read, through the indexers,
 * CopyTo or enumeration, it builds a new wrapper with Wrap. AzureTableEnumerator receives Wrap as
 * a WrapFunction delegate from the list and applies it lazily to each Current. Every list mutator
 * checks readOnly before touching the shared list, and a disposed AzureTable keeps a null
 * TableInfo.
 */
using nsoftware.core;
using nsoftware.core.j2cs;
using System;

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
        /// <summary>
        /// This field holds all of the wrapper's state. After Dispose sets it to null,
        /// LastModified, Name, URL and Clone throw NullReferenceException.
        /// </summary>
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
        /// <summary>
        /// The given TableInfo is not copied. Wrappers built by the list share the object stored in
        /// the list.
        /// </summary>
        internal AzureTable(TableInfo obj) {
            this.obj = obj;
        }
        /// <summary>
        /// The list's Unwrap calls this, so the list stores the raw TableInfo rather than the
        /// wrapper.
        /// </summary>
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
        /// <summary>
        /// The null check makes a second Dispose do nothing. Disposing a wrapper read from a list
        /// nulls only this wrapper's field, and the list keeps its entry.
        /// </summary>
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
            // This test is false both when the info lacks descriptive metadata and after Dispose,
            // so these two methods return an empty array and false rather than throwing.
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
        
        /// <summary>
        /// This is the caller's list, kept by reference. Changes made through this view show in it,
        /// and changes made to it show here.
        /// </summary>
        private IList m_List = null;

        /// <summary>
        /// The flag is set once in the constructor and never changes. Every mutator checks it
        /// before touching m_List, so a blocked call leaves the list unchanged.
        /// </summary>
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
            // Lookup compares the unwrapped TableInfo, so a new wrapper around a stored info still
            // matches. A null value is passed on as null.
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
            // This enumerator already wraps each item. WrapHelper then sees an AzureTable, and
            // Wrap returns it unchanged.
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
            // The returned index is whatever the underlying list reports for the added item.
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
                // A null value is stored as null. A wrapper is stored as its TableInfo.
                m_List[index] = UnwrapHelper(value);
            }
        }

        public void Remove(Object value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Remove(UnwrapHelper(value));
        }

        public void CopyTo(System.Array array, int index) {
            // This walks m_List directly and wraps each raw entry once. Example: 3 items, an array
            // of length 3 and index 1 put items 0 and 1 into slots 1 and 2.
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

        /// <summary>
        /// A raw TableInfo is accepted as it is, so IList callers may pass either form. Anything
        /// else must cast to AzureTable or the call throws InvalidCastException.
        /// </summary>
        private static Object Unwrap(Object o) {
            if (o is TableInfo) return o;
            return ((AzureTable)o).Unwrap();
        }
        /// <summary>
        /// Null entries stay null in both directions and never reach Wrap or Unwrap.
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
        /// Each item is cloned before it is added, so the two lists do not share TableInfo objects.
        /// On a read-only target, the first Add throws.
        /// </summary>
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
        /// <summary>
        /// This reports only this view's flag. IsFixedSize and IsSynchronized come from the
        /// underlying list.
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

        public AzureTable this[int index] {
            get {
                // Each read builds a new wrapper. Two reads of one index give different AzureTable
                // objects that share a single TableInfo, so reference comparison between them
                // fails.
                return (AzureTable)WrapHelper(m_List[index]);
            }
            set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            // The non-generic enumerator uses the same Wrap, so both foreach styles yield
            // AzureTable objects.
            return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }

        /// <summary>
        /// Deep copy that keeps the read-only flag of this view.
        /// </summary>
        public Object Clone() {
            ObjectList clone = new ObjectList();

            // Each element goes through the indexer, so it is wrapped and then cloned. An element
            // that reads back as null makes this[i].Clone() throw NullReferenceException.
            for (int i = 0; i < Count; i++) {
                clone.Add(this[i].Clone());
            }
            return new AzureTableList(clone, readOnly);
        }        
    }

    public class AzureTableEnumerator : IEnumerator<AzureTable> {
        
        private WrapFunction Wrap;
        private IEnumerator m_Enumerator = null;
        /// <summary>
        /// The list supplies both the inner enumerator over raw entries and the wrap delegate.
        /// </summary>
        internal AzureTableEnumerator(IEnumerator enumerator, WrapFunction wrap) {
            m_Enumerator = enumerator;
            Wrap = wrap;
        }

        protected Object WrapHelper(Object o) {
            return o == null ? null : Wrap(o);
        }
        public AzureTable Current {
            get {
                // Wrapping happens on every read of Current, so reading it twice gives two
                // wrappers over one TableInfo.
                return (AzureTable)WrapHelper(m_Enumerator.Current);
            }
        }        

        Object IEnumerator.Current {
            get {
                return WrapHelper(m_Enumerator.Current);
            }
        }

        public Boolean MoveNext() {
            // MoveNext and Reset are forwarded unchanged, so their behaviour comes from the
            // underlying list's enumerator.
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
