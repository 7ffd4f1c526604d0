/*
 * Holds three strings in separate ibz10hq objects that the default constructor creates, so a
 * getter never meets a null holder. The three-string constructor fills all of them at once, and
 * Clone rebuilds through it.
 */
using System;
using nsoftware.core;

namespace nsoftware.core
{
	internal class StringTriple : object, ICloneable
	{
		private ibz10hq first;

		private ibz10hq second;

		private ibz10hq third;

		public StringTriple()
		{
			first = new ibz10hq();
			second = new ibz10hq();
			third = new ibz10hq();
		}

		/// <summary>
		/// Chains to the default constructor first, so the holders exist before h is called on
		/// them.
		/// </summary>
		public StringTriple(string firstValue, string secondValue, string thirdValue)
			: this()
		{
			first.h(firstValue);
			second.h(secondValue);
			third.h(thirdValue);
		}

		public string GetFirst()
		{
			return first.b();
		}

		public string GetSecond()
		{
			return second.b();
		}

		public string GetThird()
		{
			return third.b();
		}

		public void SetFirst(string value)
		{
			first.h(value);
		}

		public void SetSecond(string value)
		{
			second.h(value);
		}

		public void SetThird(string value)
		{
			third.h(value);
		}

		/// <summary>
		/// The clone has its own three ibz10hq objects, so a setter on either changes only that one.
		/// </summary>
		public object Clone()
		{
			return new StringTriple(GetFirst(), GetSecond(), GetThird());
		}
	}
}
