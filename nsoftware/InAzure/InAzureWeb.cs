namespace nsoftware.InAzure {
 using System;
 using System.ComponentModel;
 using System.Collections;
 using System.Collections.Generic;
 using nsoftware.core;
 using nsoftware.core.j2cs;
 [TypeConverter(typeof(ExpandableObjectConverter))]
 	public class XMLAttribute : ICloneable, IDisposable, core.IDescriptiveObject {
		/// <summary>
		/// The core data object this wrapper exposes; every property reads through it, so it is
		/// null only after Dispose, after which any getter throws NullReferenceException.
		/// </summary>
		private core.XMLAttributeData obj = null;
		public XMLAttribute() {
			obj = new core.XMLAttributeData();
		}
		/// <summary>
		/// Wraps an existing core object without copying it, so the wrapper and the list that
		/// handed it out share state.
		/// </summary>
		internal XMLAttribute(core.XMLAttributeData obj) {
			this.obj = obj;
		}
		/// <summary>
		/// Hands back the same core instance rather than a copy; the typed lists store these core
		/// objects, not the wrappers.
		/// </summary>
		internal core.XMLAttributeData Unwrap() {
			return obj;
		}


		///<summary>
		///Name is a name.
		///</summary>
		[DefaultValue("")]
		public string Name {
			get { return obj.GetName(); }
		}


		///<summary>
		///Namespace is a namespace.
		///</summary>
		[DefaultValue("")]
		public string Namespace {
			get { return obj.GetNamespace(); }
		}


		///<summary>
		///Prefix is a namespace prefix.
		///</summary>
		[DefaultValue("")]
		public string Prefix {
			get { return obj.GetPrefix(); }
		}


		///<summary>
		///Value is the attribute value.
		///</summary>
		[DefaultValue("")]
		public string Value {
			get { return obj.GetValue(); }
		}

		/// <summary>
		/// After Dispose the wrapper holds null, so any later property access or Clone throws
		/// NullReferenceException; calling Dispose twice is harmless because of the null check.
		/// </summary>
		public void Dispose() {
			// The core data type is cast through object because it may or may not implement
			// IDisposable; only then is it disposed.
			if (!object.ReferenceEquals(obj, null) && (object) obj is IDisposable) {
				((IDisposable) (object) obj).Dispose();
			}
			obj = null;
		}

		/// <summary>
		/// Clones the core data, so the copy shares no state with this wrapper.
		/// </summary>
		public object Clone() {
			return new XMLAttribute((core.XMLAttributeData) obj.Clone());
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string[] GetDescriptiveProps() {
			// The designer asks for property names to show in the grid; a core object that is not
			// descriptive yields an empty array, never null.
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetDescriptiveProps();
			}
			else return new string[0];
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool GetShouldSerialize() {
			// Without a descriptive core object the wrapper reports that nothing needs
			// serializing.
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetShouldSerialize();
			}
			else return false;
		}
	
	}

 	/// <summary>
 	/// Typed view over an untyped IList of core data objects: items are unwrapped on the way in and
 	/// wrapped in a fresh XMLAttribute on the way out.
 	/// </summary>
 	public sealed class XMLAttributeList : ICloneable, IList<XMLAttribute>, IList {
		private IList m_List = null;
		private bool readOnly = false;

		/// <summary>
		/// The list is stored by reference, so changes made through this view reach the owner's
		/// list, and changes the owner makes show up here.
		/// </summary>
		internal XMLAttributeList(IList list, bool readOnly) {
			m_List = list;
			this.readOnly = readOnly;
		}


		///<summary>
		///Adds an object to the end of this list.
		///
		///@param value The object to be added to this collection.
		///</summary>
		public void Add(XMLAttribute value) {
			// Every mutating member repeats this check; reads and searches are allowed on a
			// read-only list.
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Add(UnwrapHelper(value));
		}


		///<summary>
		///Gets a value indicating if the object specified is a member of this list.
		///
		///@param value The object that will be searched for.
		///
		///@return True if this object belongs to this list, False otherwise.
		///</summary>
		public bool Contains(XMLAttribute value) {
			// Searches by the unwrapped core object, so a match depends on the core type's Equals;
			// by default this is reference identity.
			return m_List.Contains(UnwrapHelper(value));
		}


		///<summary>
		///Returns the index of the first instance of the specified object in this list.
		///
		///@param value The object that will be searched for.
		///
		///@return The index of the first instance of this object or -1 if not found.
		///</summary>
		public int IndexOf(XMLAttribute value) {
			// A null value is passed through as null, so IndexOf(null) finds a stored null entry
			// if there is one.
			return m_List.IndexOf(UnwrapHelper(value));
		}


		///<summary>
		///Inserts an object at the position given by index.
		///
		///@param index The position at which the object is to be inserted.
		///@param value The object to be inserted.
		///</summary>
		public void Insert(int index, XMLAttribute value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}


		///<summary>
		///Removes the first occurrence of an object from this list.
		///
		///@param value The value to be removed.
		///
		///@return True if the object was a member of this list, False otherwise.
		///</summary>
		public bool Remove(XMLAttribute value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			// The result comes from a Contains check before Remove because IList.Remove returns
			// nothing.
			bool tmp = m_List.Contains(UnwrapHelper(value));
			// Only the first matching entry is removed, even if the list holds duplicates.
			m_List.Remove(UnwrapHelper(value));
			return tmp;
		}


		///<summary>
		///Copies the complete list into an array.
		///
		///@param array The target array.
		///@param index The index of the target array where the copy is to begin.
		///</summary>
		public void CopyTo(XMLAttribute[] array, int index) {
			// Copying stops quietly when the target array is full, so a short array gets a
			// truncated copy instead of an ArgumentException; a negative index still throws.
			IEnumerator en = GetEnumerator();
			while (en.MoveNext() && index < array.Length) array.SetValue(WrapHelper(en.Current), index++);
		}

		public IEnumerator<XMLAttribute> GetEnumerator() {
			// The enumerator wraps each item as it is read, so every pass yields new wrapper
			// objects around the same core data.
			return new XMLAttributeEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
		}

		/// <summary>
		/// An object may be either a wrapper or a core object; any other type fails with
		/// InvalidCastException inside Unwrap.
		/// </summary>
		public int Add(object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			return m_List.Add(UnwrapHelper(value));
		}

		public bool Contains(object value) {
			return m_List.Contains(UnwrapHelper(value));
		}

		public int IndexOf(object value) {
			return m_List.IndexOf(UnwrapHelper(value));
		}

		public void Insert(int index, object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}

		/// <summary>
		/// The non-generic indexer applies the same conversions as the typed one below.
		/// </summary>
		object IList.this[int index] {
			get { return WrapHelper(m_List[index]); }
			set {
				if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
				// Storing the core object means that reading the same index later returns a new
				// wrapper, not the instance that was set.
				m_List[index] = UnwrapHelper(value);
			}
		}

		public void Remove(object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Remove(UnwrapHelper(value));
		}

		/// <summary>
		/// This overload reads the raw list and wraps each item itself, with the same truncation
		/// rule as the typed CopyTo.
		/// </summary>
		public void CopyTo(Array array, int index) {
			IEnumerator en = m_List.GetEnumerator();
			while (en.MoveNext() && index < array.Length) array.SetValue(WrapHelper(en.Current), index++);
		}

		/// <summary>
		/// Items that are already wrappers are returned as they are; any other non-null item must
		/// be an XMLAttributeData, or the cast throws.
		/// </summary>
		private static object Wrap(object o) {
			if (o is XMLAttribute) return o;
			else return new XMLAttribute((core.XMLAttributeData) o);
		}

		/// <summary>
		/// The reverse of Wrap: core objects pass through unchanged, and wrappers give up their
		/// inner core object.
		/// </summary>
		private static object Unwrap(object o) {
			if (o is core.XMLAttributeData) return o;
			else return ((XMLAttribute) o).Unwrap();
		}

		/// <summary>
		/// Null entries stay null and are never wrapped.
		/// </summary>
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


		///<summary>
		///Appends a list of objects to the current list.
		///
		///@param coll The list containing the elements to be added.
		///</summary>
		public void AddRange(XMLAttributeList coll) {
			// Each entry is cloned before it is added, so the two lists share no core objects;
			// adding a list to itself keeps growing while it is enumerated.
			foreach(XMLAttribute entry in coll) {
				// Add checks readOnly on each item, so a read-only target throws on the first
				// entry, while an empty source adds nothing and does not throw.
				Add((XMLAttribute) entry.Clone());
			}
		}

		///<summary>
		///Removes all objects from this list.
		///</summary>
		public void Clear() {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Clear();
		}


		///<summary>
		///True if the collection has a fixed size (may not be supported by all repositories)
		///</summary>
		public bool IsFixedSize {
			// Reports the underlying list's setting, which is separate from the readOnly flag.
			get { return m_List.IsFixedSize; }
		}


		///<summary>
		///True if the collection is read-only
		///</summary>
		public bool IsReadOnly {
			// Comes from the flag given at construction, not from the underlying list.
			get { return readOnly; }
		}


		///<summary>
		///Removes an object at the given index.
		///
		///@param index The index of the object to be removed.
		///</summary>
		public void RemoveAt(int index) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.RemoveAt(index);
		}


		///<summary>
		///The value at a given list index.
		///
		///@param index The target index.
		///
		///@return The value at the target index.
		///</summary>
		public XMLAttribute this[int index] {
			get { return (XMLAttribute) WrapHelper(m_List[index]); }
			set {
				if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
				m_List[index] = UnwrapHelper(value);
			}
		}
		IEnumerator IEnumerable.GetEnumerator() {
			return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
		}
		/// <summary>
		/// A deep copy: each element is cloned into a new ObjectVector, and the copy keeps the
		/// read-only flag, so a clone of a read-only list is read-only too.
		/// </summary>
		public object Clone() {
			ObjectVector tmp = new ObjectVector();
			for (int i = 0; i < Count; i++) {
				// A null entry would make this call throw NullReferenceException.
				tmp.Add(this[i].Clone());
			}
			return new XMLAttributeList(tmp, readOnly);
		}
 	}

 	/// <summary>
 	/// Enumerator that wraps each core item through the given delegate; Current makes a new wrapper
 	/// on every read.
 	/// </summary>
 	public class XMLAttributeEnumerator : IEnumerator<XMLAttribute> {
		private WrapFunction Wrap;
		private IEnumerator m_Enumerator = null;

		internal XMLAttributeEnumerator(IEnumerator enumerator, WrapFunction wrap) {
			m_Enumerator = enumerator;
			Wrap = wrap;
		}

		protected object WrapHelper(object o) {
			return o == null ? null : Wrap(o);
		}
		public XMLAttribute Current {
			get { return (XMLAttribute) WrapHelper(m_Enumerator.Current); }
		}

		object IEnumerator.Current {
			get { return WrapHelper(m_Enumerator.Current); }
		}

		///<summary>
		///Advances the enumerator to the next object in this enumeration.
		///</summary>

		public bool MoveNext() {
			return m_Enumerator.MoveNext();
		}

		public void Reset() {
			m_Enumerator.Reset();
		}
		/// <summary>
		/// Dispose only drops the reference, so any later MoveNext or Current throws
		/// NullReferenceException.
		/// </summary>
		public void Dispose() { m_Enumerator = null; }
	}
 	/// <summary>
 	/// The same wrapper pattern as XMLAttribute, over XMLElementData; all properties are read-only.
 	/// </summary>
 	[TypeConverter(typeof(ExpandableObjectConverter))]
 	public class XMLElement : ICloneable, IDisposable, core.IDescriptiveObject {
		private core.XMLElementData obj = null;
		public XMLElement() {
			obj = new core.XMLElementData();
		}
		/// <summary>
		/// Shares the given core object and does not copy it.
		/// </summary>
		internal XMLElement(core.XMLElementData obj) {
			this.obj = obj;
		}
		internal core.XMLElementData Unwrap() {
			return obj;
		}


		///<summary>
		///Name is the element name.
		///</summary>
		[DefaultValue("")]
		public string Name {
			get { return obj.GetName(); }
		}


		///<summary>
		///Namespace is the element namespace.
		///</summary>
		[DefaultValue("")]
		public string Namespace {
			get { return obj.GetNamespace(); }
		}


		///<summary>
		///Prefix is the element namespace prefix.
		///</summary>
		[DefaultValue("")]
		public string Prefix {
			get { return obj.GetPrefix(); }
		}


		///<summary>
		///XText is the text content of the element.
		///</summary>
		[DefaultValue("")]
		public string XText {
			get { return obj.GetXText(); }
		}

		/// <summary>
		/// Afterwards the wrapper is unusable; a second call does nothing.
		/// </summary>
		public void Dispose() {
			if (!object.ReferenceEquals(obj, null) && (object) obj is IDisposable) {
				((IDisposable) (object) obj).Dispose();
			}
			obj = null;
		}

		/// <summary>
		/// Clones the core data so the copy is independent.
		/// </summary>
		public object Clone() {
			return new XMLElement((core.XMLElementData) obj.Clone());
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string[] GetDescriptiveProps() {
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetDescriptiveProps();
			}
			else return new string[0];
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool GetShouldSerialize() {
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetShouldSerialize();
			}
			else return false;
		}
	
	}

 	/// <summary>
 	/// Typed list of XMLElement with the same wrap and unwrap rules as XMLAttributeList.
 	/// </summary>
 	public sealed class XMLElementList : ICloneable, IList<XMLElement>, IList {
		private IList m_List = null;
		private bool readOnly = false;

		/// <summary>
		/// Keeps a reference to the owner's list; read-only is enforced only by this wrapper.
		/// </summary>
		internal XMLElementList(IList list, bool readOnly) {
			m_List = list;
			this.readOnly = readOnly;
		}


		///<summary>
		///Adds an object to the end of this list.
		///
		///@param value The object to be added to this collection.
		///</summary>
		public void Add(XMLElement value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Add(UnwrapHelper(value));
		}


		///<summary>
		///Gets a value indicating if the object specified is a member of this list.
		///
		///@param value The object that will be searched for.
		///
		///@return True if this object belongs to this list, False otherwise.
		///</summary>
		public bool Contains(XMLElement value) {
			return m_List.Contains(UnwrapHelper(value));
		}


		///<summary>
		///Returns the index of the first instance of the specified object in this list.
		///
		///@param value The object that will be searched for.
		///
		///@return The index of the first instance of this object or -1 if not found.
		///</summary>
		public int IndexOf(XMLElement value) {
			return m_List.IndexOf(UnwrapHelper(value));
		}


		///<summary>
		///Inserts an object at the position given by index.
		///
		///@param index The position at which the object is to be inserted.
		///@param value The object to be inserted.
		///</summary>
		public void Insert(int index, XMLElement value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}


		///<summary>
		///Removes the first occurrence of an object from this list.
		///
		///@param value The value to be removed.
		///
		///@return True if the object was a member of this list, False otherwise.
		///</summary>
		public bool Remove(XMLElement value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			// Checks membership before removing because IList.Remove does not report the result.
			bool tmp = m_List.Contains(UnwrapHelper(value));
			m_List.Remove(UnwrapHelper(value));
			return tmp;
		}


		///<summary>
		///Copies the complete list into an array.
		///
		///@param array The target array.
		///@param index The index of the target array where the copy is to begin.
		///</summary>
		public void CopyTo(XMLElement[] array, int index) {
			// Stops at the end of the target array without throwing.
			IEnumerator en = GetEnumerator();
			while (en.MoveNext() && index < array.Length) array.SetValue(WrapHelper(en.Current), index++);
		}

		public IEnumerator<XMLElement> GetEnumerator() {
			return new XMLElementEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
		}

		public int Add(object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			return m_List.Add(UnwrapHelper(value));
		}

		public bool Contains(object value) {
			return m_List.Contains(UnwrapHelper(value));
		}

		public int IndexOf(object value) {
			return m_List.IndexOf(UnwrapHelper(value));
		}

		public void Insert(int index, object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}

		object IList.this[int index] {
			get { return WrapHelper(m_List[index]); }
			set {
				if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
				m_List[index] = UnwrapHelper(value);
			}
		}

		public void Remove(object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Remove(UnwrapHelper(value));
		}

		public void CopyTo(Array array, int index) {
			IEnumerator en = m_List.GetEnumerator();
			while (en.MoveNext() && index < array.Length) array.SetValue(WrapHelper(en.Current), index++);
		}

		/// <summary>
		/// Any non-wrapper item that is not an XMLElementData throws InvalidCastException.
		/// </summary>
		private static object Wrap(object o) {
			if (o is XMLElement) return o;
			else return new XMLElement((core.XMLElementData) o);
		}

		private static object Unwrap(object o) {
			if (o is core.XMLElementData) return o;
			else return ((XMLElement) o).Unwrap();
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


		///<summary>
		///Appends a list of objects to the current list.
		///
		///@param coll The list containing the elements to be added.
		///</summary>
		public void AddRange(XMLElementList coll) {
			// Entries are cloned, so the target holds independent copies.
			foreach(XMLElement entry in coll) {
				Add((XMLElement) entry.Clone());
			}
		}

		///<summary>
		///Removes all objects from this list.
		///</summary>
		public void Clear() {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Clear();
		}


		///<summary>
		///True if the collection has a fixed size (may not be supported by all repositories)
		///</summary>
		public bool IsFixedSize {
			get { return m_List.IsFixedSize; }
		}


		///<summary>
		///True if the collection is read-only
		///</summary>
		public bool IsReadOnly {
			get { return readOnly; }
		}


		///<summary>
		///Removes an object at the given index.
		///
		///@param index The index of the object to be removed.
		///</summary>
		public void RemoveAt(int index) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.RemoveAt(index);
		}


		///<summary>
		///The value at a given list index.
		///
		///@param index The index of the list.
		///
		///@return The value at the index location.
		///</summary>
		public XMLElement this[int index] {
			get { return (XMLElement) WrapHelper(m_List[index]); }
			set {
				if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
				m_List[index] = UnwrapHelper(value);
			}
		}
		IEnumerator IEnumerable.GetEnumerator() {
			return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
		}
		/// <summary>
		/// A deep copy that keeps the read-only flag.
		/// </summary>
		public object Clone() {
			ObjectVector tmp = new ObjectVector();
			for (int i = 0; i < Count; i++) {
				tmp.Add(this[i].Clone());
			}
			return new XMLElementList(tmp, readOnly);
		}
 	}

 	/// <summary>
 	/// Each read of Current yields a new XMLElement around the same core item.
 	/// </summary>
 	public class XMLElementEnumerator : IEnumerator<XMLElement> {
		private WrapFunction Wrap;
		private IEnumerator m_Enumerator = null;

		internal XMLElementEnumerator(IEnumerator enumerator, WrapFunction wrap) {
			m_Enumerator = enumerator;
			Wrap = wrap;
		}

		protected object WrapHelper(object o) {
			return o == null ? null : Wrap(o);
		}
		public XMLElement Current {
			get { return (XMLElement) WrapHelper(m_Enumerator.Current); }
		}

		object IEnumerator.Current {
			get { return WrapHelper(m_Enumerator.Current); }
		}

		///<summary>
		///Advances the enumerator to the next object in this enumeration.
		///</summary>

		public bool MoveNext() {
			return m_Enumerator.MoveNext();
		}

		public void Reset() {
			m_Enumerator.Reset();
		}
		public void Dispose() { m_Enumerator = null; }
	}
 	/// <summary>
 	/// Read-only view of a stored blob's metadata; the values can be set only through the
 	/// constructor.
 	/// </summary>
 	[TypeConverter(typeof(ExpandableObjectConverter))]
 	public class AzureBlob : ICloneable, IDisposable, core.IDescriptiveObject {
		private core.AzureBlobData obj = null;
		public AzureBlob() {
			obj = new core.AzureBlobData();
		}

		/// <summary>
		/// The constructor arguments are passed to the core object unchanged, in the same order.
		/// </summary>
		public AzureBlob(string name, string blobType, string ETag, string URL, string leaseStatus, string snapshot, long contentLength, string contentType, string contentEncoding, string contentLanguage, string cacheControl, string lastModified) {
			obj = new core.AzureBlobData(name, blobType, ETag, URL, leaseStatus, snapshot, contentLength, contentType, contentEncoding, contentLanguage, cacheControl, lastModified);
		}
		internal AzureBlob(core.AzureBlobData obj) {
			this.obj = obj;
		}
		internal core.AzureBlobData Unwrap() {
			return obj;
		}


		///<summary>
		///BlobType is the type of this blob.
		///
		///@default ""
		///</summary>

		[DefaultValue("")]
		public string BlobType {
			get {
				return obj.GetBlobType();
			}
		}


		///<summary>
		///CacheControl is the value of the Cache-Control HTTP header for this blob.
		///</summary>

		[DefaultValue("")]
		public string CacheControl {
			get {
				return obj.GetCacheControl();
			}
		}


		///<summary>
		///ContentEncoding is the value of the Content-Encoding HTTP header for this blob.
		///</summary>

		[DefaultValue("")]
		public string ContentEncoding {
			get {
				return obj.GetContentEncoding();
			}
		}


		///<summary>
		///ContentLanguage is the value of the Content-Language HTTP header for this blob.
		///</summary>

		[DefaultValue("")]
		public string ContentLanguage {
			get {
				return obj.GetContentLanguage();
			}
		}


		///<summary>
		///ContentLength is the size of this blob in bytes.
		///
		///@default 0
		///</summary>

		[DefaultValue(0)]
		public long ContentLength {
			get {
				return obj.GetContentLength();
			}
		}


		///<summary>
		///ContentType is the value of the Content-Type HTTP header for this blob.
		///</summary>

		[DefaultValue("")]
		public string ContentType {
			get {
				return obj.GetContentType();
			}
		}


		///<summary>
		///ETag is the ETag associated with this blob.
		///
		///@default ""
		///</summary>

		[DefaultValue("")]
		public string ETag {
			get {
				return obj.GetETag();
			}
		}


		///<summary>
		///LastModified is the date that this blob was last modified.
		///</summary>

		[DefaultValue("")]
		public string LastModified {
			get {
				return obj.GetLastModified();
			}
		}


		///<summary>
		///LeaseStatus is the lease status for this blob.
		///</summary>

		[DefaultValue("")]
		public string LeaseStatus {
			get {
				return obj.GetLeaseStatus();
			}
		}


		///<summary>
		///Name is the name of this blob.
		///
		///@default ""
		///</summary>

		[DefaultValue("")]
		public string Name {
			get {
				return obj.GetName();
			}
		}


		///<summary>
		///Snapshot is the snapshot time for this Blob.
		///
		///@default ""
		///</summary>

		[DefaultValue("")]
		public string Snapshot {
			get {
				return obj.GetSnapshot();
			}
		}


		///<summary>
		///The URL of the blob.
		///</summary>

		[DefaultValue("")]
		public string URL {
			get {
				return obj.GetURL();
			}
		}

		public void Dispose() {
			if (!object.ReferenceEquals(obj, null) && (object) obj is IDisposable) {
				((IDisposable) (object) obj).Dispose();
			}
			obj = null;
		}

		/// <summary>
		/// Clone uses Copy on the core data where the other wrappers use Clone; either way the
		/// result is a separate wrapper.
		/// </summary>
		public object Clone() {
			return new AzureBlob((core.AzureBlobData) obj.Copy());
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string[] GetDescriptiveProps() {
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetDescriptiveProps();
			}
			else return new string[0];
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool GetShouldSerialize() {
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetShouldSerialize();
			}
			else return false;
		}
	
	}

 	/// <summary>
 	/// Typed list of AzureBlob using the same wrapping scheme as the XML lists.
 	/// </summary>
 	public sealed class AzureBlobList : ICloneable, IList<AzureBlob>, IList {
		private IList m_List = null;
		private bool readOnly = false;

		internal AzureBlobList(IList list, bool readOnly) {
			m_List = list;
			this.readOnly = readOnly;
		}


		///<summary>
		///Adds an object to the end of this list.
		///
		///@param value The blob to be added.
		///</summary>
		public void Add(AzureBlob value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Add(UnwrapHelper(value));
		}


		///<summary>
		///Gets a value indicating if the object specified is a member of this list.
		///
		///@param value The value to be searched for.
		///
		///@return True if the specified value is found in this list, False otherwise.
		///</summary>
		public bool Contains(AzureBlob value) {
			return m_List.Contains(UnwrapHelper(value));
		}


		///<summary>
		///Returns the index of the first instance of the specified object in this list.
		///
		///@param value The value to be searched for.
		///
		///@return The location of the value or -1 if not found.
		///</summary>
		public int IndexOf(AzureBlob value) {
			return m_List.IndexOf(UnwrapHelper(value));
		}


		///<summary>
		///Inserts an object at the position given by index.
		///
		///@param index The position where the blob is to be inserted.
		///@param value The blob to be inserted.
		///</summary>
		public void Insert(int index, AzureBlob value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}


		///<summary>
		///Removes the first occurrence of an object from this list.
		///
		///@param value The value to be removed.
		///
		///@return True if the object was a member of this list, False otherwise.
		///</summary>
		public bool Remove(AzureBlob value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			// The membership result is taken before removal so it can be returned.
			bool tmp = m_List.Contains(UnwrapHelper(value));
			m_List.Remove(UnwrapHelper(value));
			return tmp;
		}


		///<summary>
		///Copies the complete list into an array.
		///
		///@param array The target array.
		///@param index The index of the target array where the copy is to begin
		///</summary>
		public void CopyTo(AzureBlob[] array, int index) {
			IEnumerator en = GetEnumerator();
			while (en.MoveNext() && index < array.Length) array.SetValue(WrapHelper(en.Current), index++);
		}

		public IEnumerator<AzureBlob> GetEnumerator() {
			return new AzureBlobEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
		}

		public int Add(object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			return m_List.Add(UnwrapHelper(value));
		}

		public bool Contains(object value) {
			return m_List.Contains(UnwrapHelper(value));
		}

		public int IndexOf(object value) {
			return m_List.IndexOf(UnwrapHelper(value));
		}

		public void Insert(int index, object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}

		object IList.this[int index] {
			get { return WrapHelper(m_List[index]); }
			set {
				if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
				m_List[index] = UnwrapHelper(value);
			}
		}

		public void Remove(object value) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Remove(UnwrapHelper(value));
		}

		public void CopyTo(Array array, int index) {
			IEnumerator en = m_List.GetEnumerator();
			while (en.MoveNext() && index < array.Length) array.SetValue(WrapHelper(en.Current), index++);
		}

		/// <summary>
		/// Non-wrapper items must be AzureBlobData, or the cast throws.
		/// </summary>
		private static object Wrap(object o) {
			if (o is AzureBlob) return o;
			else return new AzureBlob((core.AzureBlobData) o);
		}

		private static object Unwrap(object o) {
			if (o is core.AzureBlobData) return o;
			else return ((AzureBlob) o).Unwrap();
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


		///<summary>
		///Appends a list of objects to the current list
		///
		///@param coll The list containing the elements to be added.
		///</summary>
		public void AddRange(AzureBlobList coll) {
			// Adds clones of each entry; a read-only target throws only if the source has at least
			// one entry.
			foreach(AzureBlob entry in coll) {
				Add((AzureBlob) entry.Clone());
			}
		}

		///<summary>
		///Removes all objects from this list.
		///</summary>
		public void Clear() {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Clear();
		}


		///<summary>
		///True if the collection has a fixed size (may not be supported by all repositories)
		///</summary>
		public bool IsFixedSize {
			get { return m_List.IsFixedSize; }
		}


		///<summary>
		///True if the collection is read-only
		///</summary>
		public bool IsReadOnly {
			get { return readOnly; }
		}


		///<summary>
		///Removes an object at the given index.
		///
		///@param index The index of the object to be removed.
		///</summary>
		public void RemoveAt(int index) {
			if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
			m_List.RemoveAt(index);
		}


		///<summary>
		///The value at a given list index.
		///
		///@param index The target index.
		///
		///@return The value at the target index.
		///</summary>
		public AzureBlob this[int index] {
			get { return (AzureBlob) WrapHelper(m_List[index]); }
			set {
				if (readOnly) throw new NotSupportedException("Operation prohibited: list is read-only.");
				m_List[index] = UnwrapHelper(value);
			}
		}
		IEnumerator IEnumerable.GetEnumerator() {
			return new WrappingEnumerator(m_List.GetEnumerator(), new WrapFunction(Wrap));
		}
		/// <summary>
		/// A deep copy that keeps the read-only flag.
		/// </summary>
		public object Clone() {
			ObjectVector tmp = new ObjectVector();
			for (int i = 0; i < Count; i++) {
				tmp.Add(this[i].Clone());
			}
			return new AzureBlobList(tmp, readOnly);
		}
 	}

 	/// <summary>
 	/// Wraps each blob lazily, once per read of Current.
 	/// </summary>
 	public class AzureBlobEnumerator : IEnumerator<AzureBlob> {
		private WrapFunction Wrap;
		private IEnumerator m_Enumerator = null;

		internal AzureBlobEnumerator(IEnumerator enumerator, WrapFunction wrap) {
			m_Enumerator = enumerator;
			Wrap = wrap;
		}

		protected object WrapHelper(object o) {
			return o == null ? null : Wrap(o);
		}
		public AzureBlob Current {
			get { return (AzureBlob) WrapHelper(m_Enumerator.Current); }
		}

		object IEnumerator.Current {
			get { return WrapHelper(m_Enumerator.Current); }
		}

		///<summary>
		///Advances the enumerator to the next object in this enumeration.
		///</summary>

		public bool MoveNext() {
			return m_Enumerator.MoveNext();
		}

		public void Reset() {
			m_Enumerator.Reset();
		}
		public void Dispose() { m_Enumerator = null; }
	}
 	/// <summary>
 	/// An editable upload block; unlike the other wrappers, its setters write through to the core
 	/// object.
 	/// </summary>
 	[TypeConverter(typeof(ExpandableObjectConverter))]
 	public class AzureBlock : ICloneable, IDisposable, core.IDescriptiveObject {
		private core.AzureBlockData obj = null;
		public AzureBlock() {
			obj = new core.AzureBlockData();
		}

		/// <summary>
		/// blockType is the integer form of TBlockTypes.
		/// </summary>
		public AzureBlock(string id, int blockType, int size) {
			obj = new core.AzureBlockData(id, blockType, size);
		}
		internal AzureBlock(core.AzureBlockData obj) {
			this.obj = obj;
		}
		internal core.AzureBlockData Unwrap() {
			return obj;
		}


		///<summary>
		///BlockType is the type of block to add.
		///
		///@default btUncommitted
		///</summary>

		[DefaultValue(TBlockTypes.btUncommitted)]
		public TBlockTypes BlockType {
			get {
				// The stored integer is cast back to the enum without any check, so an
				// out-of-range value comes back as an undefined TBlockTypes value.
				return (TBlockTypes) obj.GetBlockType();
			}
			set {
				try {
					// Validation happens in the core object; its CoreException is rethrown as
					// InAzureException so callers see only the component's own exception type.
					obj.SetBlockType((int) value);
				} catch (CoreException ex) {
					throw new InAzureException(ex);
				}
			}
		}


		///<summary>
		///Id is the identifier for an uploaded block.
		///
		///@default ""
		///</summary>

		[DefaultValue("")]
		public string Id {
			get {
				return obj.GetId();
			}
			set {
				try {
					// A rejected id comes back as InAzureException, with the core exception passed
					// into it.
					obj.SetId(value);
				} catch (CoreException ex) {
					throw new InAzureException(ex);
				}
			}
		}


		///<summary>
		///Size is the size of this block in bytes.
		///
		///@default 0
		///</summary>

		[DefaultValue(0)]
		public int Size {
			get {
				return obj.GetSize();
			}
			set {
				try {
					// Rejected sizes are reported the same way as the other setters.
					obj.SetSize(value);
				} catch (CoreException ex) {
					throw new InAzureException(ex);
				}
			}
		}

		public void Dispose() {
			if (!object.ReferenceEquals(obj, null) && (object) obj is IDisposable) {
				((IDisposable) (object) obj).Dispose();
			}
			obj = null;
		}

		public object Clone() {
			return new AzureBlock((core.AzureBlockData) obj.Clone());
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string[] GetDescriptiveProps() {
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetDescriptiveProps();
			}
			else return new string[0];
		}
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool GetShouldSerialize() {
			if ((object) obj is core.IDescriptiveObject) {
				return ((core.IDescriptiveObject) (object) obj).GetShouldSerialize();
			}
			else return false;
		}
	
	}

}
