/*
 * Holds six string values, each in its own ibz10hq, plus one int number that stays 0 until set.
 * Each getter and setter touches one field. Clone builds a fresh record through the seven-argument
 * constructor, so the copy shares no holder with the original.
 */
using System;
using nsoftware.core;

namespace nsoftware.core
{
	internal class SevenFieldRecord : object, ICloneable
	{
		private int number;

		private ibz10hq value1;

		private ibz10hq value2;

		private ibz10hq value3;

		private ibz10hq value4;

		private ibz10hq value5;

		private ibz10hq value6;

		public SevenFieldRecord()
		{
			value1 = new ibz10hq();
			value2 = new ibz10hq();
			value3 = new ibz10hq();
			value4 = new ibz10hq();
			value5 = new ibz10hq();
			value6 = new ibz10hq();
		}

		/// <summary>
		/// Argument order differs from field order: numberValue comes sixth and the last string
		/// goes to value6. For this reason the Clone call passes number before GetValue6().
		/// Swapping them there would be a compile error only for the int, so keep the string order
		/// matched by hand.
		/// </summary>
		public SevenFieldRecord(string first, string second, string third, string fourth, string fifth, int numberValue, string sixth)
			: this()
		{
			number = numberValue;
			value3.h(third);
			value1.h(first);
			value2.h(second);
			value4.h(fourth);
			value6.h(sixth);
			value5.h(fifth);
		}

		public string GetValue1()
		{
			return value1.b();
		}

		public string GetValue2()
		{
			return value2.b();
		}

		public string GetValue3()
		{
			return value3.b();
		}

		public string GetValue4()
		{
			return value4.b();
		}

		public string GetValue5()
		{
			return value5.b();
		}

		public int GetNumber()
		{
			return number;
		}

		public string GetValue6()
		{
			return value6.b();
		}

		public void SetValue1(string value)
		{
			value1.h(value);
		}

		public void SetValue2(string value)
		{
			value2.h(value);
		}

		public void SetValue3(string value)
		{
			value3.h(value);
		}

		public void SetValue4(string value)
		{
			value4.h(value);
		}

		public void SetValue5(string value)
		{
			value5.h(value);
		}

		public void SetNumber(int value)
		{
			number = value;
		}

		public void SetValue6(string value)
		{
			value6.h(value);
		}

		/// <summary>
		/// The copy has its own six ibz10hq objects holding the same values, and the same number.
		/// </summary>
		public object Clone()
		{
			return new SevenFieldRecord(GetValue1(), GetValue2(), GetValue3(), GetValue4(), GetValue5(), number, GetValue6());
		}
	}
}
