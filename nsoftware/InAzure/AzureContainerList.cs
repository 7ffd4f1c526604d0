using nsoftware.core;
using nsoftware.core.j2cs;
using System;
namespace nsoftware.InAzure {
	/// <summary>
	/// Typed list view over internal container records. Items are wrapped on each read and
	/// unwrapped on each write, so repeated reads return new AzureContainer instances over the same
	/// record.
	/// </summary>
	public sealed class AzureContainerList: ICloneable, System.Collections.Generic.IList<AzureContainer>, System.Collections.IList
	{
		private System.Collections.IList m_List = null;
		private bool readOnly = false;

		/// <summary>
		/// Holds the caller's list by reference, so changes are shared with it.
		/// </summary>
		internal AzureContainerList(System.Collections.IList list, bool readOnly)
		{
			m_List = list;
			this.readOnly = readOnly;
		}

		/// <summary>
		/// Adds an AzureContainer item to the collection.
		/// </summary>
		public void Add(AzureContainer value)
		{
			// The read-only flag is this wrapper's own and is checked before any change to m_List.
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Add(UnwrapHelper(value));
		}

		/// <summary>
		/// Checks collection for item and returns true if found.
		/// </summary>
		public bool Contains(AzureContainer value)
		{
			// Compares the unwrapped record, so any wrapper over a stored record is found.
			return m_List.Contains(UnwrapHelper(value));
		}

		/// <summary>
		/// Returns index of item in the collection.
		/// </summary>
		public int IndexOf(AzureContainer value)
		{
			return m_List.IndexOf(UnwrapHelper(value));
		}

		/// <summary>
		/// Inserts an AzureContainer item into the collection at the specified index.
		/// </summary>
		public void Insert(int index, AzureContainer value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}
		
		/// <summary>
		/// Removes the first instance of a specific item from the collection.
		/// </summary>
		public bool Remove(AzureContainer value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			// Membership is read before removal because IList.Remove does not report success.
			bool contained = m_List.Contains(UnwrapHelper(value));
			m_List.Remove(UnwrapHelper(value));
			return contained;
		}

		/// <summary>
		/// Copies all items in the collection to an array starting at the specified array index.
		/// </summary>
		public void CopyTo(AzureContainer[] array, int index)
		{
			// Stops at the end of the array without throwing. For example, 3 items into an array
			// of length 3 at index 1 copy 2 items and drop the last.
			System.Collections.IEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Returns an AzureContainerEnumerator type for iterating over objects in the AzureContainerList.
		/// </summary>
		public System.Collections.Generic.IEnumerator<AzureContainer> GetEnumerator()
		{
			// Elements are wrapped lazily by the enumerator through the Wrap delegate.
			return new AzureContainerEnumerator(m_List.GetEnumerator(), new ibz10ge(Wrap));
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
			// Raw elements are wrapped before storing, so the array receives AzureContainer
			// objects.
			System.Collections.IEnumerator enumerator = m_List.GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Returns wrappers unchanged, so wrapping an already wrapped item is harmless.
		/// </summary>
		private static object Wrap(object o)
		{
			if (o is AzureContainer)
				return o;
			return new AzureContainer((ibz10e0)o);
		}

		/// <summary>
		/// Accepts raw records as well as wrappers. Any other type throws InvalidCastException.
		/// </summary>
		private static object Unwrap(object o)
		{
			if (o is ibz10e0)
				return o;
			return (object)((AzureContainer)o).Unwrap();
		}
		/// <summary>
		/// Null is passed through untouched in both directions.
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
		/// Returns the number of AzureContainer records in the AzureContainerList.
		/// </summary>
		public int Count { get { return m_List.Count; } }

		/// <summary>
		/// Gets a value indicating whether access to the AzureContainerList is synchronized (thread safe).
		/// </summary>
		public bool IsSynchronized { get { return m_List.IsSynchronized; } }

		/// <summary>
		/// Gets an object that can be used to synchronize access to the collection.
		/// </summary>
		public object SyncRoot { get { return m_List.SyncRoot; } }

		/// <summary>
		/// Adds all AzureContainer items in the specified coll to the end of the collection.
		/// </summary>
		public void AddRange(AzureContainerList coll)
		{
			// Clones each item so the source and this list do not share records. A read-only
			// target throws on the first item only, so an empty source succeeds.
			using (System.Collections.Generic.IEnumerator<AzureContainer> temp = coll.GetEnumerator()) {
				while (temp.MoveNext()) {
					AzureContainer item = temp.Current;
					this.Add((AzureContainer)item.Clone());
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
		public AzureContainer this[int index]
		{
			get
			{
				return (AzureContainer)WrapHelper(m_List[index]);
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
		/// Returns an IEnumerator type for iterating over objects in the AzureContainerList.
		/// </summary>
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return new ibz10er(m_List.GetEnumerator(), new ibz10ge(Wrap));
		}

		/// <summary>
		/// Returns a deep copy of the AzureContainerList.
		/// </summary>
		public object Clone()
		{
			// Builds a fresh internal list of cloned records and keeps the same read-only flag.
			ibz10i coll = new ibz10i();
			for (int i = 0; i < Count; i++)
			{
				coll.Add(UnwrapHelper(this[i] == null ? null : this[i].Clone()));
			}
			return new AzureContainerList(coll, readOnly);
		}
	}
	
	/// <summary>
	/// Allows for simple iteration of a AzureContainerList.
	/// </summary>
	public class AzureContainerEnumerator : System.Collections.Generic.IEnumerator<AzureContainer>
	{
		/// <summary>
		/// Adapter that wraps each raw element when Current is read.
		/// </summary>
		private System.Collections.IEnumerator m_Enumerator = null;
		private ibz10ge Wrap;

		internal AzureContainerEnumerator(System.Collections.IEnumerator enumerator, ibz10ge wrap)
		{
			m_Enumerator = enumerator;
			Wrap = wrap;
		}

		/// <summary>
		/// Null elements skip the wrap delegate.
		/// </summary>
		protected object WrapHelper(object o)
		{
			return o == null ? null : Wrap.Invoke(o);
		}

		/// <summary>
		/// Returns the current AzureContainer.
		/// </summary>
		public AzureContainer Current { get { return (AzureContainer)WrapHelper(m_Enumerator.Current); } }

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
		/// Clears the reference only. Later calls throw NullReferenceException.
		/// </summary>
		public void Dispose() {
		    m_Enumerator = null;
		}
	}
}
