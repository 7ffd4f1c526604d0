/*
 * Holds one XML namespace URI and prefix, both empty by default and changeable through the
 * setters.
 */
using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	internal class NamespaceDecl : ibz10fs
	{
		// the namespace uri
		private string uri;
		// the namespace prefix
		private string prefix;
		public NamespaceDecl() : this("", "")
		{
		}
		public NamespaceDecl(string uri, string prefix)
		{
			this.uri = uri;
			this.prefix = prefix;
		}
		public string GetUri()
		{
			return uri;
		}
		public string GetPrefix()
		{
			return prefix;
		}
		public void SetUri(string value)
		{
			uri = value;
		}
		public void SetPrefix(string value)
		{
			prefix = value;
		}
		public override bool Equals(object o)
		{
			string other;
			bool notString = !(o is string);
			if (!notString)
			{
				other = (string) o;
				// A string counts as prefixed when ':' appears after its first character. With
				// prefix "a" and uri "u", both "a:u" and "u" match, while ":u" is tested against
				// the uri alone.
				bool noPrefix = other.IndexOf(":") <= 0;
				if (!noPrefix)
				{
					return other.Equals(prefix + ":" + uri) || other.Equals(uri);
				}
				return other.Equals(uri);
			}
			else
			{
				return base.Equals(o);
			}
		}
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
		public override string ToString()
		{
			j2cs.ibz10c text = new j2cs.ibz10c();
			text.a("xmlns");
			// Prefix "xmlns" gives a default declaration, xmlns="u", while prefix "a" gives
			// xmlns:a="u".
			if (!prefix.Equals("xmlns"))
			{
				text.a(":" + prefix);
			}
			text.a("=\"" + uri + "\"");
			return text.a();
		}
		public override object Clone()
		{
			return MemberwiseClone();
		}
	}
}
