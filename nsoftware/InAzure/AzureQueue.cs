/*
 * Exposes queues as wrappers around an inner QueueInfo that offer a name and URL that can only be
 * read, plus a typed list and an enumerator that convert between wrappers and inner objects.
 * AzureQueueList stores QueueInfo objects for items added through it and builds an AzureQueue
 * around each stored item it returns, so wrappers read from the list share their inner object with
 * it. A read-only flag set at construction makes every mutating list member throw
 * NotSupportedException, while lookups and reads stay open. AzureQueueEnumerator does the wrapping
 * during generic iteration.
 */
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
        /// Inner object that Name and URL only read from; Dispose sets it to null, after which
        /// those getters fail.
        /// </summary>
        private QueueInfo obj = null;
        public AzureQueue() {
            obj = new QueueInfo();
        }
        /// <summary>
        /// Public code can set the name and URL only through this constructor, as the properties
        /// have no setters.
        /// </summary>
        public AzureQueue(string name, string URL) {
            obj = new QueueInfo(name, URL);
        }
        /// <summary>
        /// Wraps the given inner object as it is; the list uses this to hand out stored items.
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
        /// Disposal reaches the inner object only if it implements IDisposable; a wrapper taken
        /// from a list shares that object with the list.
        /// </summary>
        public void Dispose() {
            if (obj != null && obj is IDisposable) {
                ((IDisposable)obj).Dispose();
            }
            obj = null;
        }
        /// <summary>
        /// Copies through QueueInfo.Clone and wraps whatever it returns.
        /// </summary>
        public object Clone() {
            return new AzureQueue((QueueInfo)obj.Clone());
        }
        /// <summary>
        /// Hidden from editor completion; asks the inner object when it implements
        /// IDescriptiveObject, else returns an empty array.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public string[] GetDescriptiveProps() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetDescriptiveProps();
            }
            return new string[0];
        }
        /// <summary>
        /// Falls back to false when the inner object can't answer.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public bool GetShouldSerialize() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetShouldSerialize();
            }
            return false;
        }
    }

    /// <summary>
    /// Typed IList over an untyped inner IList; null values pass through unchanged, and a non-null
    /// value of another type fails the cast in Unwrap.
    /// </summary>
    public sealed class AzureQueueList : ICloneable, IList<AzureQueue>, IList {
        
        /// <summary>
        /// The caller's list itself, kept by reference.
        /// </summary>
        private IList m_List = null;

        private bool readOnly = false;

        internal AzureQueueList(IList list, bool readOnly) {
            m_List = list;
            this.readOnly = readOnly;
        }

        public void Add(AzureQueue value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");            
            m_List.Add(UnwrapHelper(value));
        }

        public bool Contains(AzureQueue value) {
            return m_List.Contains(UnwrapHelper(value));
        }

        public int IndexOf(AzureQueue value) {
            return m_List.IndexOf(UnwrapHelper(value));
        }

        public void Insert(int index, AzureQueue value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            m_List.Insert(index, UnwrapHelper(value));
        }

        /// <summary>
        /// The inner Remove has no result, so the method reports whether the item was found just
        /// before removing it.
        /// </summary>
        public bool Remove(AzureQueue value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            bool found = m_List.Contains(UnwrapHelper(value));
            m_List.Remove(UnwrapHelper(value));
            return found;
        }

        /// <summary>
        /// Stops at the end of the array instead of throwing, leaving later items uncopied;
        /// WrapHelper leaves the enumerator's wrappers as they are.
        /// </summary>
        public void CopyTo(AzureQueue[] array, int index) {
            System.Collections.IEnumerator e = GetEnumerator();
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }
        public IEnumerator<AzureQueue> GetEnumerator() {
            return new AzureQueueEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }        

        /// <summary>
        /// Returns the index from the inner list's Add.
        /// </summary>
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
        /// Already-wrapped items, as stored by Clone, pass through; anything else is cast to
        /// QueueInfo.
        /// </summary>
        private static Object Wrap(Object o) {
            if (o is AzureQueue) return o;
            return new AzureQueue((QueueInfo)o);
        }

        /// <summary>
        /// Converts a value going into the list: a QueueInfo is kept, otherwise the value must be
        /// an AzureQueue.
        /// </summary>
        private static Object Unwrap(Object o) {
            if (o is QueueInfo) return o;
            return ((AzureQueue)o).Unwrap();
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
        /// Adds a clone of each queue in coll, not the wrapper coll hands out; a read-only target
        /// throws on the first item.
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
        /// The wrapper's own flag, independent of the inner list.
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

        /// <summary>
        /// Each get builds a fresh wrapper for a stored QueueInfo; separate wrappers for one index
        /// still share the same queue object.
        /// </summary>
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
            return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }

        /// <summary>
        /// The new ObjectList holds cloned AzureQueue wrappers rather than QueueInfo objects, and
        /// the copy inherits the read-only flag.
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
    /// Wraps each element of an untyped enumerator as it is read, using the delegate passed in by
    /// the list.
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
        /// Forgets the inner enumerator rather than disposing it; MoveNext, Reset and Current can't
        /// be used afterwards.
        /// </summary>
        public void Dispose() {
            m_Enumerator = null;
        }
    }
}
