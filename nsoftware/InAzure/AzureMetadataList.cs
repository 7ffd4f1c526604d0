using nsoftware.core;
using nsoftware.core.j2cs;
using System;
namespace nsoftware.InAzure {
	/// <summary>
	/// Typed list view over internal metadata records. Wrappers are created on each read, so
	/// identity differs between reads while Contains and IndexOf still match by the underlying
	/// record.
	/// </summary>
	public sealed class AzureMetadataList: ICloneable, System.Collections.Generic.IList<AzureMetadata>, System.Collections.IList
	{
		private System.Collections.IList m_List = null;
		private bool readOnly = false;

		/// <summary>
		/// The caller's list is used directly, not copied.
		/// </summary>
		internal AzureMetadataList(System.Collections.IList list, bool readOnly)
		{
			m_List = list;
			this.readOnly = readOnly;
		}

		/// <summary>
		/// Adds an AzureMetadata item to the collection.
		/// </summary>
		public void Add(AzureMetadata value)
		{
			// Read-only is enforced by this wrapper before any change to m_List.
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Add(UnwrapHelper(value));
		}

		/// <summary>
		/// Checks collection for item and returns true if found.
		/// </summary>
		public bool Contains(AzureMetadata value)
		{
			// Looks up the unwrapped record.
			return m_List.Contains(UnwrapHelper(value));
		}

		/// <summary>
		/// Returns index of item in the collection.
		/// </summary>
		public int IndexOf(AzureMetadata value)
		{
			return m_List.IndexOf(UnwrapHelper(value));
		}

		/// <summary>
		/// Inserts an AzureMetadata item into the collection at the specified index.
		/// </summary>
		public void Insert(int index, AzureMetadata value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}
		
		/// <summary>
		/// Removes the first instance of a specific item from the collection.
		/// </summary>
		public bool Remove(AzureMetadata value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			// Membership is captured before removal to produce the return value, since
			// IList.Remove returns void.
			bool contained = m_List.Contains(UnwrapHelper(value));
			m_List.Remove(UnwrapHelper(value));
			return contained;
		}

		/// <summary>
		/// Copies all items in the collection to an array starting at the specified array index.
		/// </summary>
		public void CopyTo(AzureMetadata[] array, int index)
		{
			// Copies until either the items or the array run out, without throwing. For example, 4
			// items at index 0 into an array of length 2 copy 2.
			System.Collections.IEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Returns an AzureMetadataEnumerator type for iterating over objects in the AzureMetadataList.
		/// </summary>
		public System.Collections.Generic.IEnumerator<AzureMetadata> GetEnumerator()
		{
			// The enumerator wraps each element lazily via the delegate.
			return new AzureMetadataEnumerator(m_List.GetEnumerator(), new ibz10ge(Wrap));
		}

		// [System.Collections.IList] type insertion methods.

		/// <summary>
		/// Adds an object item to the collection.
		/// </summary>
		public int Add(object value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			return m_List.Add(UnwrapHelper(value));
		}

		/// <summary>
		/// Checks collection for object and returns true if found.
		/// </summary>
		public bool Contains(object value)
		{
			return m_List.Contains(UnwrapHelper(value));
		}

		/// <summary>
		/// Returns index of object in the collection.
		/// </summary>
		public int IndexOf(object value)
		{
			return m_List.IndexOf(UnwrapHelper(value));
		}

		/// <summary>
		/// Inserts an item into the collection at the specified index.
		/// </summary>
		public void Insert(int index, object value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		object System.Collections.IList.this[int index]
		{
			get
			{
				return WrapHelper(m_List[index]);
			}
			set
			{
				if (readOnly)
					throw new System.NotSupportedException("Operation prohibited: list is read-only.");
				m_List[index] = UnwrapHelper(value);
			}
		}

		/// <summary>
		/// Removes the first instance of a specific item from the collection.
		/// </summary>
		public void Remove(object value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Remove(UnwrapHelper(value));
		}

		/// <summary>
		/// Copies all items in the collection to an array starting at the specified array index.
		/// </summary>
		public void CopyTo(System.Array array, int index)
		{
			// Raw elements are wrapped as they are copied.
			System.Collections.IEnumerator enumerator = m_List.GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Already wrapped values pass through unchanged.
		/// </summary>
		private static object Wrap(object o)
		{
			if (o is AzureMetadata)
				return o;
			return new AzureMetadata((ibz10dd)o);
		}

		/// <summary>
		/// Raw records pass through; other types fail the cast.
		/// </summary>
		private static object Unwrap(object o)
		{
			if (o is ibz10dd)
				return o;
			return (object)((AzureMetadata)o).Unwrap();
		}
		/// <summary>
		/// Null stays null in both directions.
		/// </summary>
		private object WrapHelper(object o)
		{
			return o == null ? null : Wrap(o);
		}
		private object UnwrapHelper(object o)
		{
			return o == null ? null : Unwrap(o);
		}

		/// <summary>
		/// Returns the number of AzureMetadata records in the AzureMetadataList.
		/// </summary>
		public int Count { get { return m_List.Count; } }

		/// <summary>
		/// Gets a value indicating whether access to the AzureMetadataList is synchronized (thread safe).
		/// </summary>
		public bool IsSynchronized { get { return m_List.IsSynchronized; } }

		/// <summary>
		/// Gets an object that can be used to synchronize access to the collection.
		/// </summary>
		public object SyncRoot { get { return m_List.SyncRoot; } }

		/// <summary>
		/// Adds all AzureMetadata items in the specified coll to the end of the collection.
		/// </summary>
		public void AddRange(AzureMetadataList coll)
		{
			// Adds clones so that later Name or Value edits in one list do not affect the other. A
			// read-only target throws on the first item.
			using (System.Collections.Generic.IEnumerator<AzureMetadata> temp = coll.GetEnumerator()) {
				while (temp.MoveNext()) {
					AzureMetadata item = temp.Current;
					this.Add((AzureMetadata)item.Clone());
				}
			}
		}

		/// <summary>
		/// Removes all items from the collection.
		/// </summary>
		public void Clear()
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Clear();
		}

		/// <summary>
		/// Returns true if the collection has a fixed size.
		/// </summary>
		public bool IsFixedSize { get { return m_List.IsFixedSize; } }

		/// <summary>
		/// Returns true if the collection is read-only.
		/// </summary>
		public bool IsReadOnly { get { return readOnly; } }

		/// <summary>
		/// Removes the item at the specified index.
		/// </summary>
		public void RemoveAt(int index)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.RemoveAt(index);
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		public AzureMetadata this[int index]
		{
			get
			{
				return (AzureMetadata)WrapHelper(m_List[index]);
			}
			set
			{
				if (readOnly)
					throw new System.NotSupportedException("Operation prohibited: list is read-only.");
				m_List[index] = UnwrapHelper(value);
			}
		}
		
		// [System.Collections.IEnumerable] type enumerator methods.

		/// <summary>
		/// Returns an IEnumerator type for iterating over objects in the AzureMetadataList.
		/// </summary>
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return new ibz10er(m_List.GetEnumerator(), new ibz10ge(Wrap));
		}

		/// <summary>
		/// Returns a deep copy of the AzureMetadataList.
		/// </summary>
		public object Clone()
		{
			// Deep copy into a new internal list, keeping the same read-only flag.
			ibz10i coll = new ibz10i();
			for (int i = 0; i < Count; i++)
			{
				coll.Add(UnwrapHelper(this[i] == null ? null : this[i].Clone()));
			}
			return new AzureMetadataList(coll, readOnly);
		}
	}
	
	/// <summary>
	/// Allows for simple iteration of a AzureMetadataList.
	/// </summary>
	public class AzureMetadataEnumerator : System.Collections.Generic.IEnumerator<AzureMetadata>
	{
		/// <summary>
		/// Wraps each raw element on access to Current.
		/// </summary>
		private System.Collections.IEnumerator m_Enumerator = null;
		private ibz10ge Wrap;

		internal AzureMetadataEnumerator(System.Collections.IEnumerator enumerator, ibz10ge wrap)
		{
			m_Enumerator = enumerator;
			Wrap = wrap;
		}

		/// <summary>
		/// Null elements are returned as null without calling the delegate.
		/// </summary>
		protected object WrapHelper(object o)
		{
			return o == null ? null : Wrap.Invoke(o);
		}

		/// <summary>
		/// Returns the current AzureMetadata.
		/// </summary>
		public AzureMetadata Current { get { return (AzureMetadata)WrapHelper(m_Enumerator.Current); } }

		/// <summary>
		/// Returns current IEnumerator.
		/// </summary>
		object System.Collections.IEnumerator.Current
		{
			get
			{
				return WrapHelper(m_Enumerator.Current);
			}
		}

		/// <summary>
		/// Advances to the next element of the collection.
		/// </summary>
		public bool MoveNext()
		{
			return m_Enumerator.MoveNext();
		}

		/// <summary>
		/// Sets the enumerator to its initial position, which is before the first element in the collection.
		/// </summary>
		public void Reset()
		{
			m_Enumerator.Reset();
		}

		/// <summary>
		/// Only releases the reference. Later use throws NullReferenceException.
		/// </summary>
		public void Dispose() {
		    m_Enumerator = null;
		}
	}
}
