/*
 * Holds one named item with an integer kind and a data payload, each string or byte value kept in
 * its own ibz10hq object. The constructors and the three SetData overloads all write to the same
 * data holder, so the last call wins; kind is 0 until set.
 */
using System;
using nsoftware.core;
using nsoftware.core.j2cs;

namespace nsoftware.core
{
	internal class DataItem : object, ICloneable
	{
		private int kind;

		private ibz10hq name;

		private ibz10hq data;

		public DataItem()
		{
			name = new ibz10hq();
			data = new ibz10hq();
		}

		/// <summary>
		/// Copies through the other item's getters into this item's own ibz10hq objects, so the new
		/// item shares no holder with other.
		/// </summary>
		public DataItem(DataItem other)
			: this()
		{
			name.h(other.GetName());
			kind = other.GetKind();
			data.b(other.GetData());
		}

		public DataItem(string itemName, int itemKind, byte[] itemData)
			: this()
		{
			name.h(itemName);
			kind = itemKind;
			data.b(itemData);
		}

		public DataItem(string itemName, int itemKind, string itemData)
			: this()
		{
			name.h(itemName);
			kind = itemKind;
			data.h(itemData);
		}

		public string GetName()
		{
			return name.b();
		}

		public int GetKind()
		{
			return kind;
		}

		public byte[] GetData()
		{
			return data.e();
		}

		public void SetName(string value)
		{
			name.h(value);
		}

		public void SetKind(int value)
		{
			kind = value;
		}

		public void SetData(string text, int encoding)
		{
			data.a(text, encoding);
		}

		public void SetData(byte[] value)
		{
			data.b(value);
		}

		public void SetData(byte[] buffer, int offset, int length)
		{
			data.b(ibz10cn.i(buffer, offset, length));
		}

		/// <summary>
		/// MemberwiseClone copies only the references, so the clone and this item call h and b on
		/// the very same name and data objects, unlike the copy constructor.
		/// </summary>
		public object Clone()
		{
			return MemberwiseClone();
		}
	}
}
