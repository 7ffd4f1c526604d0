/*
 * Holds two strings, each in its own ibz10hq. The two-string constructor sets both at once, and
 * the setters change one at a time.
 */
using System;
using nsoftware.core;

namespace nsoftware.core
{
	internal class KeyValueEntry : object, ICloneable
	{
		private ibz10hq first;

		private ibz10hq second;

		public KeyValueEntry()
		{
			first = new ibz10hq();
			second = new ibz10hq();
		}

		public KeyValueEntry(string firstValue, string secondValue)
			: this()
		{
			first.h(firstValue);
			second.h(secondValue);
		}

		public string GetFirst()
		{
			return first.b();
		}

		public string GetSecond()
		{
			return second.b();
		}

		public void SetFirst(string value)
		{
			first.h(value);
		}

		public void SetSecond(string value)
		{
			second.h(value);
		}

		/// <summary>
		/// Shallow copy: the clone shares both ibz10hq objects with this entry.
		/// </summary>
		public object Clone()
		{
			return MemberwiseClone();
		}
	}
}
