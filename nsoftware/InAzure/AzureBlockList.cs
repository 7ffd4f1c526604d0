using nsoftware.core;
using nsoftware.core.j2cs;
using System;
namespace nsoftware.InAzure {
	/// <summary>
	/// Typed list view over an internal list that stores the component's internal block records
	/// rather than AzureBlock objects. Items are wrapped on each read and unwrapped on each write,
	/// so two reads of one slot return different AzureBlock instances over the same record.
	/// </summary>
	public sealed class AzureBlockList: ICloneable, System.Collections.Generic.IList<AzureBlock>, System.Collections.IList
	{
		private System.Collections.IList m_List = null;
		private bool readOnly = false;

		/// <summary>
		/// The list is kept by reference, not copied, so changes made here and through the internal
		/// list are seen by both.
		/// </summary>
		internal AzureBlockList(System.Collections.IList list, bool readOnly)
		{
			m_List = list;
			this.readOnly = readOnly;
		}

		/// <summary>
		/// Adds an AzureBlock item to the collection.
		/// </summary>
		public void Add(AzureBlock value)
		{
			// The read-only flag belongs to this wrapper only. Every mutating member checks it
			// before touching m_List.
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Add(UnwrapHelper(value));
		}

		/// <summary>
		/// Checks collection for item and returns true if found.
		/// </summary>
		public bool Contains(AzureBlock value)
		{
			// The comparison runs on the unwrapped record, so an AzureBlock wrapper is found
			// whenever it wraps a stored record.
			return m_List.Contains(UnwrapHelper(value));
		}

		/// <summary>
		/// Returns index of item in the collection.
		/// </summary>
		public int IndexOf(AzureBlock value)
		{
			return m_List.IndexOf(UnwrapHelper(value));
		}

		/// <summary>
		/// Inserts an AzureBlock item into the collection at the specified index.
		/// </summary>
		public void Insert(int index, AzureBlock value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			m_List.Insert(index, UnwrapHelper(value));
		}
		
		/// <summary>
		/// Removes the first instance of a specific item from the collection.
		/// </summary>
		public bool Remove(AzureBlock value)
		{
			if (readOnly)
				throw new System.NotSupportedException("Operation prohibited: list is read-only.");
			// IList.Remove returns nothing, so membership is checked first to give the bool
			// result.
			bool contained = m_List.Contains(UnwrapHelper(value));
			m_List.Remove(UnwrapHelper(value));
			return contained;
		}

		/// <summary>
		/// Copies all items in the collection to an array starting at the specified array index.
		/// </summary>
		public void CopyTo(AzureBlock[] array, int index)
		{
			// Copying stops silently at the end of the array instead of throwing. For example, 5
			// items into an array of length 4 at index 2 copy only the first 2 items.
			System.Collections.IEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Returns an AzureBlockEnumerator type for iterating over objects in the AzureBlockList.
		/// </summary>
		public System.Collections.Generic.IEnumerator<AzureBlock> GetEnumerator()
		{
			// The Wrap delegate is passed in so the enumerator turns each internal record into an
			// AzureBlock lazily as it is read.
			return new AzureBlockEnumerator(m_List.GetEnumerator(), new ibz10ge(Wrap));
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
			// Iterates the raw list; each element is wrapped before it is stored, so the target
			// array gets AzureBlock objects.
			System.Collections.IEnumerator enumerator = m_List.GetEnumerator();
			while (enumerator.MoveNext() && index < array.Length)
				array.SetValue(WrapHelper(enumerator.Current), index++);
		}

		/// <summary>
		/// Already wrapped items pass through unchanged, which lets Wrap be applied twice safely,
		/// as the typed CopyTo does.
		/// </summary>
		private static object Wrap(object o)
		{
			if (o is AzureBlock)
				return o;
			return new AzureBlock((ibz10e3)o);
		}

		/// <summary>
		/// Raw records pass through, so callers of the untyped members may hand in either form.
		/// </summary>
		private static object Unwrap(object o)
		{
			if (o is ibz10e3)
				return o;
			return (object)((AzureBlock)o).Unwrap();
		}
		/// <summary>
		/// Null maps to null in both directions, so null entries survive a round trip without being
		/// wrapped.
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
		/// Returns the number of AzureBlock records in the AzureBlockList.
		/// </summary>
		public int Count { get { return m_List.Count; } }

		/// <summary>
		/// Gets a value indicating whether access to the AzureBlockList is synchronized (thread safe).
		/// </summary>
		public bool IsSynchronized { get { return m_List.IsSynchronized; } }

		/// <summary>
		/// Gets an object that can be used to synchronize access to the collection.
		/// </summary>
		public object SyncRoot { get { return m_List.SyncRoot; } }

		/// <summary>
		/// Adds all AzureBlock items in the specified coll to the end of the collection.
		/// </summary>
		public void AddRange(AzureBlockList coll)
		{
			// Each item is cloned, so the two lists never share records. Adding goes through Add,
			// so a read-only target throws on the first item, while an empty source never throws.
			using (System.Collections.Generic.IEnumerator<AzureBlock> temp = coll.GetEnumerator()) {
				while (temp.MoveNext()) {
					AzureBlock item = temp.Current;
					this.Add((AzureBlock)item.Clone());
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
		public AzureBlock this[int index]
		{
			get
			{
				return (AzureBlock)WrapHelper(m_List[index]);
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
		/// Returns an IEnumerator type for iterating over objects in the AzureBlockList.
		/// </summary>
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return new ibz10er(m_List.GetEnumerator(), new ibz10ge(Wrap));
		}

		/// <summary>
		/// Returns a deep copy of the AzureBlockList.
		/// </summary>
		public object Clone()
		{
			// Deep copy: every record is cloned into a new internal list, and the read-only flag
			// is carried over. A null entry stays null.
			ibz10i coll = new ibz10i();
			for (int i = 0; i < Count; i++)
			{
				coll.Add(UnwrapHelper(this[i] == null ? null : this[i].Clone()));
			}
			return new AzureBlockList(coll, readOnly);
		}
	}
	
	/// <summary>
	/// Allows for simple iteration of a AzureBlockList.
	/// </summary>
	public class AzureBlockEnumerator : System.Collections.Generic.IEnumerator<AzureBlock>
	{
		/// <summary>
		/// Forward-only adapter that wraps each raw element on access. Current does not advance or
		/// cache anything.
		/// </summary>
		private System.Collections.IEnumerator m_Enumerator = null;
		private ibz10ge Wrap;

		internal AzureBlockEnumerator(System.Collections.IEnumerator enumerator, ibz10ge wrap)
		{
			m_Enumerator = enumerator;
			Wrap = wrap;
		}

		/// <summary>
		/// Null elements are returned as null and never passed to the wrap delegate.
		/// </summary>
		protected object WrapHelper(object o)
		{
			return o == null ? null : Wrap.Invoke(o);
		}

		/// <summary>
		/// Returns the current AzureBlock.
		/// </summary>
		public AzureBlock Current { get { return (AzureBlock)WrapHelper(m_Enumerator.Current); } }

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
		/// Only drops the reference. Any use of the enumerator after Dispose throws
		/// NullReferenceException.
		/// </summary>
		public void Dispose() {
		    m_Enumerator = null;
		}
	}
}
