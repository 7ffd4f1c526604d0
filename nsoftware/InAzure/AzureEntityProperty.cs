/*
 * Exposes entity properties as public wrapper objects around an inner EntityPropertyInfo, and
 * lists of them as typed views over an untyped IList. AzureEntityProperty forwards each property
 * to its inner object and rethrows CoreException as InAzureException. It clones byte arrays that
 * are handed in before storing them. AzureEntityPropertyList unwraps values on the way in and
 * wraps stored items on the way out, so items added through it are stored as EntityPropertyInfo
 * objects while callers see AzureEntityProperty. Wrappers made on reads share the stored inner
 * object, so editing one changes the list's item. AzureEntityPropertyEnumerator applies the same
 * wrapping during generic iteration.
 */
using nsoftware.core;
using nsoftware.core.j2cs;
using System;

namespace nsoftware.InAzure {
    using nsoftware.core;

    using System.Collections;
    using System.Collections.Generic;
    /// <summary>
    /// ExpandableObjectConverter lets a property grid show this object's properties as an
    /// expandable node.
    /// </summary>
    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
    public class AzureEntityProperty : ICloneable, IDisposable, IDescriptiveObject {
        /// <summary>
        /// Inner object that the members read and write; Dispose sets it to null, after which any
        /// member that uses it fails.
        /// </summary>
        private EntityPropertyInfo obj = null;
        public AzureEntityProperty() {
            obj = new EntityPropertyInfo();
        }
        public AzureEntityProperty(string name, int type, string value) {
            obj = new EntityPropertyInfo(name, type, value);
        }
        /// <summary>
        /// The array is cloned before it is stored, so later edits to the caller's array don't
        /// reach this property; a null array stays null.
        /// </summary>
        public AzureEntityProperty(string name, int type, byte[] value) {
            obj = new EntityPropertyInfo(name, type, (value != null ? (byte[])value.Clone() : null));
        }
        /// <summary>
        /// Wraps an existing inner object without copying it, so this wrapper and whoever else
        /// holds obj see the same data; the list uses this to present stored items.
        /// </summary>
        internal AzureEntityProperty(EntityPropertyInfo obj) {
            this.obj = obj;
        }
        /// <summary>
        /// Returns the inner object itself, so list membership and lookups work on inner objects
        /// rather than on wrappers.
        /// </summary>
        internal EntityPropertyInfo Unwrap() {
            return obj;
        }
        [System.ComponentModel.DefaultValue("")]
        public string Name {
            get {
                return obj.GetName();
            }
            set {
                // Failures from the inner setter arrive as CoreException and are rethrown as
                // InAzureException carrying the original; the getter does no such translation.
                try {
                    obj.SetName(value);
                }
                catch (CoreException ex) {
                    throw new InAzureException(ex);
                }
            }
        }
        /// <summary>
        /// The enum and the inner int are converted by plain casts, so each TEntityTypes member
        /// maps to its numeric value and an int with no named member still round-trips.
        /// </summary>
        [System.ComponentModel.DefaultValue(TEntityTypes.etString)]
        public TEntityTypes Type {
            get {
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
        /// Raw bytes of the value; the setter clones its argument, while the getter returns
        /// whatever GetValue returns.
        /// </summary>
        public byte[] ValueB {
            get {
                return obj.GetValue();
            }
            set {
                try {
                    obj.SetValue((value != null ? (byte[])value.Clone() : null));
                }
                catch (CoreException ex) {
                    throw new InAzureException(ex);
                }
            }
        }
        /// <summary>
        /// Text form of the same stored bytes as ValueB, converted through ByteText in both
        /// directions, so setting either one replaces what the other returns.
        /// </summary>
        public string Value {
            get {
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
        /// Passes the caller's array and range straight to the inner object without cloning here;
        /// checking offset and length is left to it.
        /// </summary>
        public void SetValue(byte[] value, int offset, int length) {
            try {
                obj.SetValue(value, offset, length);
            }
            catch (CoreException ex) {
                throw new InAzureException(ex);
            }
        }
        /// <summary>
        /// The inner object is disposed only when it implements IDisposable; since list reads wrap
        /// the stored inner object, disposing such a wrapper also reaches that list item.
        /// </summary>
        public void Dispose() {
            if (obj != null && obj is IDisposable) {
                ((IDisposable)obj).Dispose();
            }
            obj = null;
        }
        /// <summary>
        /// Wraps whatever obj.Clone returns in a new wrapper.
        /// </summary>
        public object Clone() {
            return new AzureEntityProperty((EntityPropertyInfo)obj.Clone());
        }
        /// <summary>
        /// Hidden from editor completion; delegates when the inner object implements
        /// IDescriptiveObject and otherwise returns an empty array.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public string[] GetDescriptiveProps() {
            if (obj is IDescriptiveObject) {
                return ((IDescriptiveObject)obj).GetDescriptiveProps();
            }
            return new string[0];
        }
        /// <summary>
        /// Same delegation as GetDescriptiveProps, falling back to false.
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
    /// Writes unwrap AzureEntityProperty to EntityPropertyInfo and reads wrap stored items back;
    /// null passes through both ways, and any other type given to the object-typed members fails
    /// the cast in Unwrap.
    /// </summary>
    public sealed class AzureEntityPropertyList : ICloneable, IList<AzureEntityProperty>, IList {
        
        /// <summary>
        /// Kept by reference, not copied, so changes made here and by the holder of the original
        /// list are seen by both.
        /// </summary>
        private IList m_List = null;

        /// <summary>
        /// Blocks only mutations made through this wrapper; Contains, IndexOf, Count and the
        /// getters ignore it.
        /// </summary>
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

        /// <summary>
        /// IList.Remove returns nothing, so presence is checked first and the result tells whether
        /// the item was there before removal.
        /// </summary>
        public bool Remove(AzureEntityProperty value) {
            if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
            bool found = m_List.Contains(UnwrapHelper(value));
            m_List.Remove(UnwrapHelper(value));
            return found;
        }

        /// <summary>
        /// The generic enumerator already yields wrappers, and Wrap passes wrappers through
        /// unchanged; copying stops once the array is full, so extra items are dropped without an
        /// exception.
        /// </summary>
        public void CopyTo(AzureEntityProperty[] array, int index) {
            System.Collections.IEnumerator e = GetEnumerator();
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }
        /// <summary>
        /// Each Current call builds a wrapper around the stored item, sharing it rather than
        /// copying it.
        /// </summary>
        public IEnumerator<AzureEntityProperty> GetEnumerator() {
            return new AzureEntityPropertyEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }        

        /// <summary>
        /// Returns the index the inner list reports for the new item.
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

        /// <summary>
        /// Same bounded copy as the typed overload, but it reads the inner list directly and wraps
        /// each item.
        /// </summary>
        public void CopyTo(System.Array array, int index) {
            System.Collections.IEnumerator e = m_List.GetEnumerator();
            while (e.MoveNext() && index < array.Length)
                array.SetValue(WrapHelper(e.Current), index++);
        }

        /// <summary>
        /// Accepts items that are already wrappers, which is what Clone stores in its new list, and
        /// otherwise casts to EntityPropertyInfo and wraps it.
        /// </summary>
        private static Object Wrap(Object o) {
            if (o is AzureEntityProperty) return o;
            return new AzureEntityProperty((EntityPropertyInfo)o);
        }

        /// <summary>
        /// Mirror of Wrap for values going in: inner objects pass unchanged, and anything else must
        /// be an AzureEntityProperty.
        /// </summary>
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
        /// Each item is cloned before adding, so this list does not receive the wrappers coll hands
        /// out; on a read-only list the first item throws, and an empty coll changes nothing.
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
        /// <summary>
        /// Reports the flag given at construction, not the inner list's own IsReadOnly.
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
        /// Items stored as EntityPropertyInfo come back in a new wrapper on each get, so two gets
        /// of one index are different references that still edit the same stored item.
        /// </summary>
        public AzureEntityProperty this[int index] {
            get {
                return (AzureEntityProperty)WrapHelper(m_List[index]);
            }
            set {
                if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
                m_List[index] = UnwrapHelper(value);
            }
        }

        /// <summary>
        /// Non-generic enumeration goes through WrappingEnumerator with the same Wrap delegate.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
        }

        /// <summary>
        /// Fills a new ObjectList with clones of each item's wrapper, so the copy stores wrappers
        /// rather than EntityPropertyInfo objects, and it keeps this list's read-only flag.
        /// </summary>
        public Object Clone() {
            ObjectList clone = new ObjectList();

            for (int i = 0; i < Count; i++) {
                clone.Add(this[i].Clone());
            }
            return new AzureEntityPropertyList(clone, readOnly);
        }        
    }

    /// <summary>
    /// Adapts an untyped enumerator to IEnumerator&lt;AzureEntityProperty&gt;, applying the list's
    /// wrap delegate to each element read.
    /// </summary>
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

        /// <summary>
        /// Drops the reference to the inner enumerator without disposing it; no other member may be
        /// called afterwards.
        /// </summary>
        public void Dispose() {
            m_Enumerator = null;
        }
    }
}
