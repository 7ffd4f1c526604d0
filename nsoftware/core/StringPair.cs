using System;
using nsoftware.core;

namespace nsoftware.core
{
	/// <summary>
	/// Holds two strings in separate ibz10hq objects created by the constructor.
	/// </summary>
	internal class StringPair : object, ICloneable
	{
		private ibz10hq first;

		private ibz10hq second;

		public StringPair()
		{
			first = new ibz10hq();
			second = new ibz10hq();
		}

		public StringPair(string firstValue, string secondValue)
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
		/// The clone has its own ibz10hq objects, so setting a value on one leaves the other alone.
		/// </summary>
		public object Clone()
		{
			return new StringPair(GetFirst(), GetSecond());
		}
	}
}
