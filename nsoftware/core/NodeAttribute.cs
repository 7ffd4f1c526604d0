/*
 * Holds one attribute's local name, namespace URI, prefix and value, each an empty string when
 * built without arguments. Equals works two ways: against a string it matches by name through
 * MatchesName, and against another NodeAttribute it compares namespace URI and local name only,
 * ignoring prefix and value.
 */
using System;
using nsoftware.core.j2cs;
namespace nsoftware.core
{
	internal class NodeAttribute : ibz10fs
	{
		internal string name;
		internal string namespaceUri;
		internal string prefix;
		internal string value;
		public NodeAttribute(string name, string namespaceUri, string prefix, string value)
		{
			this.name = name;
			this.namespaceUri = namespaceUri;
			this.prefix = prefix;
			this.value = value;
		}
		public NodeAttribute()
		{
			name = "";
			namespaceUri = "";
			prefix = "";
			value = "";
		}
		public string GetName()
		{
			return name;
		}
		public string GetNamespaceUri()
		{
			return namespaceUri;
		}
		public string GetPrefix()
		{
			return prefix;
		}
		public string GetValue()
		{
			return value;
		}
		/// <summary>
		/// A colon after the first character marks qname as prefixed, so "x:id" must equal prefix
		/// plus ":" plus name; otherwise, including ":id", the whole string is compared with the
		/// local name.
		/// </summary>
		public bool MatchesName(string qname)
		{
			if (qname.IndexOf(":") > 0)
			{
				return qname.Equals(prefix + ":" + name);
			}
			return qname.Equals(name);
		}
		public override bool Equals(object o)
		{
			NodeAttribute other;
			bool notString = !(o is string);
			if (!notString)
			{
				return MatchesName((string) o);
			}
			else
			{
				bool notAttribute = !(o is NodeAttribute);
				if (!notAttribute)
				{
					other = (NodeAttribute) o;
					return namespaceUri.Equals(other.namespaceUri) && name.Equals(other.name);
				}
				else
				{
					return base.Equals(o);
				}
			}
		}
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
		public override string ToString()
		{
			j2cs.ibz10c text = new j2cs.ibz10c();
			if (prefix.Length > 0)
			{
				text.a(prefix + ":");
			}
			// Double quotes delimit the value unless it already holds one, so a value of a"b is
			// written as name='a"b'.
			string quote = value.IndexOf("\"") >= 0 ? "'" : "\"";
			text.a(name + "=" + quote + value + quote);
			return text.a();
		}
		public override object Clone()
		{
			return MemberwiseClone();
		}
	}
}
