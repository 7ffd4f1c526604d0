using nsoftware.core;
using nsoftware.core.j2cs;
using System;
namespace nsoftware.InAzure {
	/// <summary>
	/// Typed list view over internal message records. Each read builds a new AzureMessage wrapper,
	/// while Contains and IndexOf match by the stored record.
	/// </summary>
	public sealed class AzureMessageList: ICloneable, System.Collections.Generic.IList<AzureMessage>, System.Collections.IList
	{
		private System.Collections.IList m_List = null;
		private bool readOnly = false;

		/// <summary>
		/// Shares the given list by reference.
		/// </summary>
		internal AzureMessageList(System.Collections.IList list, bool readOnly)
		{
			m_List = list;
			this.readOnly = readOnly;
		}

		/// <summary>
		/// Adds an AzureMessage item to the collection.
		/// </summary>
		public void Add(AzureMessage value)
		{
			// The wrapper's read-only flag is checked before any mutation.
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Add(UnwrapHelper(value));
		}

		/// <summary>
		/// Checks collection for item and returns true if found.
		/// </summary>
		public bool Contains(AzureMessage value)
		{
			// Matches by the unwrapped record.
			return m_List.Contains(UnwrapHelper(value));
		}

		/// <summary>
		/// Returns index of item in the collection.
		/// </summary>
		public int IndexOf(AzureMessage value)
		{
			return m_List.IndexOf(UnwrapHelper(value));
		}

		/// <summary>
		/// Inserts an AzureMessage item into the collection at the specified index.
		/// </summary>
		public void Insert(int index, AzureMessage value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}
		
		/// <summary>
		/// Removes the first instance of a specific item from the collection.
		/// </summary>
		public bool Remove(AzureMessage value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			// Membership is read first because IList.Remove does not return whether anything was
			// removed.
			bool contained = m_List.Contains(UnwrapHelper(value));
			m_List.Remove(UnwrapHelper(value));
			return contained;
		}

		/// <summary>
		/// Copies all items in the collection to an array starting at the specified array index.
		/// </summary>
		public void CopyTo(AzureMessage[] array, int index)
		{
			// Silently stops at the end of the array. For example, 6 items at index 4 into an
			// array of length 5 copy 1 item.
			System.Collections.IEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Returns an AzureMessageEnumerator type for iterating over objects in the AzureMessageList.
		/// </summary>
		public System.Collections.Generic.IEnumerator<AzureMessage> GetEnumerator()
		{
			// Elements are wrapped lazily through the Wrap delegate.
			return new AzureMessageEnumerator(m_List.GetEnumerator(), new ibz10ge(Wrap));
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
			// Wraps raw elements while copying.
			System.Collections.IEnumerator enumerator = m_List.GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Already wrapped messages pass through unchanged.
		/// </summary>
		private static object Wrap(object o)
		{
			if (o is AzureMessage)
				return o;
			return new AzureMessage((ibz10f6)o);
		}

		/// <summary>
		/// Raw records pass through; any other type throws on the cast.
		/// </summary>
		private static object Unwrap(object o)
		{
			if (o is ibz10f6)
				return o;
			return (object)((AzureMessage)o).Unwrap();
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
		/// Returns the number of AzureMessage records in the AzureMessageList.
		/// </summary>
		public int Count { get { return m_List.Count; } }

		/// <summary>
		/// Gets a value indicating whether access to the AzureMessageList is synchronized (thread safe).
		/// </summary>
		public bool IsSynchronized { get { return m_List.IsSynchronized; } }

		/// <summary>
		/// Gets an object that can be used to synchronize access to the collection.
		/// </summary>
		public object SyncRoot { get { return m_List.SyncRoot; } }

		/// <summary>
		/// Adds all AzureMessage items in the specified coll to the end of the collection.
		/// </summary>
		public void AddRange(AzureMessageList coll)
		{
			// Clones each message so the two lists do not share records. A read-only target throws
			// on the first item.
			using (System.Collections.Generic.IEnumerator<AzureMessage> temp = coll.GetEnumerator()) {
				while (temp.MoveNext()) {
					AzureMessage item = temp.Current;
					this.Add((AzureMessage)item.Clone());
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
		public AzureMessage this[int index]
		{
			get
			{
				return (AzureMessage)WrapHelper(m_List[index]);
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
		/// Returns an IEnumerator type for iterating over objects in the AzureMessageList.
		/// </summary>
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return new ibz10er(m_List.GetEnumerator(), new ibz10ge(Wrap));
		}

		/// <summary>
		/// Returns a deep copy of the AzureMessageList.
		/// </summary>
		public object Clone()
		{
			// Deep copy of every record; the read-only flag is preserved.
			ibz10i coll = new ibz10i();
			for (int i = 0; i < Count; i++)
			{
				coll.Add(UnwrapHelper(this[i] == null ? null : this[i].Clone()));
			}
			return new AzureMessageList(coll, readOnly);
		}
	}
	
	/// <summary>
	/// Allows for simple iteration of a AzureMessageList.
	/// </summary>
	public class AzureMessageEnumerator : System.Collections.Generic.IEnumerator<AzureMessage>
	{
		/// <summary>
		/// Adapter that wraps each raw element when Current is read.
		/// </summary>
		private System.Collections.IEnumerator m_Enumerator = null;
		private ibz10ge Wrap;

		internal AzureMessageEnumerator(System.Collections.IEnumerator enumerator, ibz10ge wrap)
		{
			m_Enumerator = enumerator;
			Wrap = wrap;
		}

		/// <summary>
		/// Nulls bypass the wrap delegate.
		/// </summary>
		protected object WrapHelper(object o)
		{
			return o == null ? null : Wrap.Invoke(o);
		}

		/// <summary>
		/// Returns the current AzureMessage.
		/// </summary>
		public AzureMessage Current { get { return (AzureMessage)WrapHelper(m_Enumerator.Current); } }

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
		/// Drops the reference only. Later calls throw NullReferenceException.
		/// </summary>
		public void Dispose() {
		    m_Enumerator = null;
		}
	}
}
