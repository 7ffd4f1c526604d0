/*
 * Holds a name and a value string; RestClient keeps these in its parameter list and applies each
 * one before every request.
 */
using System;
using nsoftware.core;

namespace nsoftware.core
{
	internal class NameValuePair : object, ICloneable
	{
		private ibz10hq name;

		private ibz10hq value;

		public NameValuePair()
		{
			name = new ibz10hq();
			value = new ibz10hq();
		}

		public string GetName()
		{
			return name.b();
		}

		public string GetValue()
		{
			return value.b();
		}

		public void SetName(string text)
		{
			name.h(text);
		}

		public void SetValue(string text)
		{
			value.h(text);
		}

		/// <summary>
		/// The clone shares both ibz10hq holders with the original, since MemberwiseClone does not
		/// copy them.
		/// </summary>
		public object Clone()
		{
			return MemberwiseClone();
		}
	}
}
