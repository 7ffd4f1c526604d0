/*
 * Pairs a name string with an ibz10i collection that is created once and handed out by reference,
 * so callers fill it in place.
 */
using nsoftware.core;
using nsoftware.core.j2cs;

namespace nsoftware.core
{
	internal class NamedList
	{
		private nsoftware.core.j2cs.ibz10i items;

		private ibz10hq name;

		public NamedList()
		{
			items = new nsoftware.core.j2cs.ibz10i();
			name = new ibz10hq();
		}

		public string GetName()
		{
			return name.b();
		}

		public void SetName(string value)
		{
			name.h(value);
		}

		public nsoftware.core.j2cs.ibz10i GetItems()
		{
			return items;
		}
	}
}
