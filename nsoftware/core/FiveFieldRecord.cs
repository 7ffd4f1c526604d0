/*
 * Stores five string fields, each in an ibz10hq object the constructor builds, so no getter meets
 * a null holder. Each getter and setter touches only its own field.
 */
using System;
using nsoftware.core;
using nsoftware.core.j2cs;

namespace nsoftware.core
{
	internal class FiveFieldRecord : object, ICloneable
	{
		private ibz10hq field1;

		private ibz10hq field2;

		private ibz10hq field3;

		private ibz10hq field4;

		private ibz10hq field5;

		public FiveFieldRecord()
		{
			field1 = new ibz10hq();
			field2 = new ibz10hq();
			field3 = new ibz10hq();
			field4 = new ibz10hq();
			field5 = new ibz10hq();
		}

		public string GetField4()
		{
			return field4.b();
		}

		public string GetField3()
		{
			return field3.b();
		}

		public string GetField2()
		{
			return field2.b();
		}

		public string GetField1()
		{
			return field1.b();
		}

		public string GetField5()
		{
			return field5.b();
		}

		public void SetField4(string value)
		{
			field4.h(value);
		}

		public void SetField3(string value)
		{
			field3.h(value);
		}

		public void SetField2(string value)
		{
			field2.h(value);
		}

		public void SetField1(string value)
		{
			field1.h(value);
		}

		public void SetField5(string value)
		{
			field5.h(value);
		}

		/// <summary>
		/// MemberwiseClone copies the five references, so a setter on the clone calls h on the same
		/// objects the original reads from.
		/// </summary>
		public object Clone()
		{
			return MemberwiseClone();
		}
	}
}
